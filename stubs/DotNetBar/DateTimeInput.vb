' A small stand-in for the DotNetBar controls, written for this project from its callers:
' DateTimeInput is a DateTimePicker (short date) whose look settings are only kept.
Namespace DevComponents.Editors.DateTimeAdv

    Public Class DateTimeInput
        Inherits DateTimePicker
        Implements ISupportInitialize

        Public Sub New()
            Format = DateTimePickerFormat.Short
        End Sub

        Public ReadOnly Property BackgroundStyle As New DotNetBar.ElementStyle
        Public ReadOnly Property ButtonDropDown As New InputButtonSettings
        Public ReadOnly Property MonthCalendar As New MonthCalendarSettings

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Settings of the drop-down button; kept only (the picker always has one).</summary>
    Public Class InputButtonSettings
        Public Property Visible As Boolean
    End Class

    ''' <summary>Settings of the drop-down calendar; kept only.</summary>
    Public Class MonthCalendarSettings
        Public Property AnnuallyMarkedDates As Date() = New Date() {}
        Public Property MarkedDates As Date() = New Date() {}
        Public Property MonthlyMarkedDates As Date() = New Date() {}
        Public Property DisplayMonth As Date
        Public Property FirstDayOfWeek As DayOfWeek
        Public Property ClearButtonVisible As Boolean
        Public Property TodayButtonVisible As Boolean
        Public ReadOnly Property BackgroundStyle As New DotNetBar.ElementStyle
        Public ReadOnly Property CommandsBackgroundStyle As New DotNetBar.ElementStyle
        Public ReadOnly Property NavigationBackgroundStyle As New DotNetBar.ElementStyle
    End Class

End Namespace
