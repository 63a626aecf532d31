' A small stand-in for the DotNetBar controls, written for this project from its callers:
' the style enums and the style object that the designer files set. They hold values;
' GroupPanel draws with some of them, the rest are only kept.
Namespace DevComponents.DotNetBar

    Public Enum eStyleBorderType
        None
        Solid
        [Single]
    End Enum

    Public Enum eColorSchemePart
        None
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        ItemText
        BarBackground
        BarBackground2
        BarDockedBorder
    End Enum

    Public Enum eStyleTextAlignment
        Near
        Center
    End Enum

    Public Enum eDotNetBarStyle
        Office2007
    End Enum

    Public Enum eCornerType
        Square
        Rounded
    End Enum

    Public Enum eButtonColor
        BlueWithBackground
        OrangeWithBackground
        BlueOrb
        Orange
    End Enum

    ''' <summary>Look of a panel, a border or a calendar part, as the designers set it.</summary>
    Public Class ElementStyle
        Public Property [Class] As String = ""
        Public Property BackColor As Color
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property BorderTopColorSchemePart As eColorSchemePart
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTopWidth As Integer
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property CornerType As eCornerType
        Public Property CornerDiameter As Integer
        Public Property TextColorSchemePart As eColorSchemePart
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextLineAlignment As eStyleTextAlignment

        ''' <summary>A fixed light-blue colour for each scheme part.</summary>
        Friend Shared Function SchemeColor(part As eColorSchemePart) As Color
            Select Case part
                Case eColorSchemePart.PanelBackground : Return Color.FromArgb(227, 239, 255)
                Case eColorSchemePart.PanelBackground2, eColorSchemePart.BarBackground2 : Return Color.FromArgb(199, 221, 247)
                Case eColorSchemePart.PanelBorder, eColorSchemePart.BarDockedBorder : Return Color.FromArgb(101, 147, 207)
                Case eColorSchemePart.PanelText, eColorSchemePart.ItemText : Return Color.FromArgb(21, 66, 139)
                Case Else : Return SystemColors.Control
            End Select
        End Function
    End Class

End Namespace
