Namespace Bulb

    ''' <summary>
    ''' The preview of the bubble being made: a round bubble filled with Color, a darker shade
    ''' while On is False, with Image inside and TextString centred under it. Setting any of these
    ''' repaints the control.
    ''' </summary>
    Public Class LedBulb
        Inherits Control

        Private _color As Color = Color.AliceBlue
        Private _on As Boolean = True
        Private _image As Image = Nothing
        Private _imageIsMini As Boolean = False
        Private _textString As String = "..."

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or _
                     ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
                     ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
                Invalidate()
            End Set
        End Property

        Public Property [On] As Boolean
            Get
                Return _on
            End Get
            Set(ByVal value As Boolean)
                _on = value
                Invalidate()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                _image = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The mini icon is square (80 by 80); the normal one is 144 by 80.
        ''' </summary>
        Public Property ImageIsMini As Boolean
            Get
                Return _imageIsMini
            End Get
            Set(ByVal value As Boolean)
                _imageIsMini = value
                Invalidate()
            End Set
        End Property

        Public Property TextString As String
            Get
                Return _textString
            End Get
            Set(ByVal value As String)
                _textString = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The image is drawn at half its written size, 72 by 40 or 40 by 40, in the upper half of
        ''' the bubble, and the text in the band under it.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            Dim bubble As New Rectangle(0, 0, Width - 1, Height - 1)
            Using fill As New SolidBrush(If(_on, _color, ControlPaint.Dark(_color)))
                g.FillEllipse(fill, bubble)
            End Using
            g.DrawEllipse(Pens.Gray, bubble)

            Dim iconSize As Size = If(_imageIsMini, New Size(40, 40), New Size(72, 40))
            Dim iconBounds As New Rectangle((Width - iconSize.Width) \ 2, Height \ 2 - iconSize.Height, _
                                            iconSize.Width, iconSize.Height)
            If _image IsNot Nothing Then
                g.DrawImage(_image, iconBounds)
            End If

            Dim textBounds As New Rectangle(12, iconBounds.Bottom + 4, Width - 24, Height \ 4)
            TextRenderer.DrawText(g, _textString, Font, textBounds, ForeColor, _
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.WordBreak Or TextFormatFlags.EndEllipsis)
        End Sub
    End Class

End Namespace
