' A small stand-in for the DotNetBar controls, written for this project from its callers:
' LabelX and ButtonX, a Label and a Button with the extra properties the designers set.
Namespace DevComponents.DotNetBar

    Public Class LabelX
        Inherits Label

        Private mTextAlignment As StringAlignment = StringAlignment.Near

        Public Sub New()
            TextAlign = ContentAlignment.MiddleLeft
        End Sub

        ''' <summary>Horizontal place of the text; the text is always centred vertically.</summary>
        Public Property TextAlignment As StringAlignment
            Get
                Return mTextAlignment
            End Get
            Set(value As StringAlignment)
                mTextAlignment = value
                Select Case value
                    Case StringAlignment.Center : TextAlign = ContentAlignment.MiddleCenter
                    Case StringAlignment.Far : TextAlign = ContentAlignment.MiddleRight
                    Case Else : TextAlign = ContentAlignment.MiddleLeft
                End Select
            End Set
        End Property
    End Class

    Public Class ButtonX
        Inherits Button

        ''' <summary>Colour set of the button; kept only.</summary>
        Public Property ColorTable As eButtonColor
    End Class

End Namespace
