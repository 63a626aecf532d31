' A small stand-in for the DotNetBar controls, written for this project from its callers:
' LabelX and ButtonX, a Label and a Button with the extra properties the designers set; they draw their own text.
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

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Caption.Draw(e.Graphics, Me, If(mTextAlignment = StringAlignment.Center, TextFormatFlags.HorizontalCenter,
                                            If(mTextAlignment = StringAlignment.Far, TextFormatFlags.Right, TextFormatFlags.Left)))
        End Sub
    End Class

    Public Class ButtonX
        Inherits Button

        ''' <summary>Colour set of the button; kept only.</summary>
        Public Property ColorTable As eButtonColor

        Private painting As Boolean

        ''' <summary>Empty while the Button draws its face, so that only OnPaint draws the text.</summary>
        Public Overrides Property Text As String
            Get
                Return If(painting, "", MyBase.Text)
            End Get
            Set(value As String)
                MyBase.Text = value
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            painting = True
            MyBase.OnPaint(e)
            painting = False
            Caption.Draw(e.Graphics, Me, TextFormatFlags.HorizontalCenter)
        End Sub
    End Class

    ''' <summary>
    ''' Draws the text of a LabelX or ButtonX on one line at its alignment, centred vertically and not
    ''' clipped: Mono's Label and Button draw none when the line, taller in the fallback font of Thai
    ''' text, exceeds the space they leave it.
    ''' </summary>
    Friend Module Caption
        Sub Draw(g As Graphics, c As Control, align As TextFormatFlags)
            Dim flags = align Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoClipping Or TextFormatFlags.NoPrefix
            If c.Enabled Then
                TextRenderer.DrawText(g, c.Text, c.Font, c.ClientRectangle, c.ForeColor, flags)
            Else
                ControlPaint.DrawStringDisabled(g, c.Text, c.Font, c.BackColor, c.ClientRectangle, flags)
            End If
        End Sub
    End Module

End Namespace
