Namespace Pelvera.Windows.Application.Usage

    ''' <summary>
    ''' Represents a custom windows form control which creates a DataUsageIndicator object.
    ''' </summary>
    Partial Public Class DataUsageIndicator

        ''' <summary>
        ''' DataUsageIndicator private fields. 
        ''' </summary>
        Private min As Double = 0
        Private max As Double = 100
        Private val As Double = 0
        Private BarColor As Color = Color.Blue
        Private message As String = String.Empty
        Private m_isLimitExceeded As Boolean = False
        Private m_font As Font = Nothing

        ''' <summary>
        ''' Creates and initializes a new DataUsageIndicator object.
        ''' </summary>
        Public Sub New()
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' Redraws DataUsageIndicator object when the user defined control is being resized
        ''' </summary>
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            ' The fill width scales with the client width, so a resize has to repaint the whole
            ' control and not just a strip.
            MyBase.OnResize(e)
            Invalidate()
        End Sub

        ''' <summary>
        ''' OnPaint event, draws DataUsageIndicator user-defined control
        ''' </summary>
        ''' <param name="e">__PaintEventArgs Parameters__
        ''' <br> • Paint Document event arguments.</br> 
        ''' </param>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim sb As New SolidBrush(BarColor)
            ' Fill fraction of the range. For example, min 0, max 100 and val 25 give 0.25, so a
            ' 200-pixel-wide control fills 50 pixels.
            Dim percent As Single = If(max > min, CSng(val - min) / CSng(max - min), 0.0F)
            Dim rect As Rectangle = ClientRectangle
            rect.Width = CInt(rect.Width * percent)

            g.FillRectangle(sb, rect)

            ' The message is drawn after the fill so it sits on top of the bar. The border is
            ' drawn last so neither covers it. MessageFont must be set before IsLimitExceeded is
            ' turned on, since DrawText reads the font's Height.
            If (m_isLimitExceeded) Then
                DrawText(g, m_font)
            End If
            Draw3DBorder(g)

            sb.Dispose()
        End Sub

        ''' <summary>
        ''' DataUsageIndicator Minimum property
        ''' </summary>
        Public Property Minimum() As Double
            Get
                Return min
            End Get
            Set(ByVal value As Double)
                If value < 0 Then
                    min = 0
                ElseIf value > max Then
                    max = value : min = value
                Else
                    min = value
                End If
                ' Keeps the value inside the range after the lower bound moves up.
                If val < min Then
                    val = min
                End If
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' DataUsageIndicator Maximum property
        ''' </summary>
        Public Property Maximum() As Double
            Get
                Return max
            End Get
            Set(ByVal value As Double)
                ' Lowering the maximum below the minimum drags the minimum down with it, so min <=
                ' max still holds.
                If value < min Then
                    min = value
                End If
                max = value
                ' Clamps the value to the new maximum so the fill never goes past the right edge.
                If val > max Then
                    val = max
                End If

                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' DataUsageIndicator Value property
        ''' </summary>
        Public Property Value() As Double
            Get
                Return val
            End Get
            Set(ByVal value As Double)
                Dim oldValue As Double = val
                ' Out-of-range values are clamped to the range, never rejected.
                If value < min Then
                    val = min
                ElseIf value > max Then
                    val = max
                Else
                    val = value
                End If

                Dim newRect, oldRect As Rectangle
                newRect = Me.ClientRectangle
                oldRect = Me.ClientRectangle

                ' Bar widths for the new and old values, so only the band between them is
                ' repainted. For example, width 200, range 0..100, old value 25 and new value 40
                ' give widths of 50 and 80.
                Dim percent As Single = If(max > min, CSng(val - min) / CSng(max - min), 0.0F)
                newRect.Width = CInt(newRect.Width * percent)
                percent = If(max > min, CSng(oldValue - min) / CSng(max - min), 0.0F)
                oldRect.Width = CInt(oldRect.Width * percent)

                Dim updateRect As New Rectangle
                ' The band always starts at the shorter bar's right edge, so growing and shrinking
                ' both repaint only the changed strip. In the example above, X is 50 and Width is
                ' 30.
                If newRect.Width > oldRect.Width Then
                    updateRect.X = oldRect.Size.Width
                    updateRect.Width = newRect.Width - oldRect.Width
                Else
                    updateRect.X = newRect.Size.Width
                    updateRect.Width = oldRect.Width - newRect.Width
                End If

                ' Y stays 0, so the strip covers the full height of the control.
                updateRect.Height = Height
                Invalidate(updateRect)
            End Set
        End Property

        ''' <summary>
        ''' DataUsageIndicator IsLimitExceeded property
        ''' </summary>
        Public Property IsLimitExceeded() As Boolean
            Get
                Return m_isLimitExceeded
            End Get
            Set(ByVal value As Boolean)

                m_isLimitExceeded = value
                Invalidate()

            End Set
        End Property

        ''' <summary>
        ''' DataUsageIndicator Message Font property
        ''' </summary>
        Public Property MessageFont() As Font
            Get
                Return m_font
            End Get
            Set(ByVal value As Font)

                m_font = value
                Invalidate()

            End Set
        End Property

        ''' <summary>
        ''' DataUsageIndicator ProgressBarColor property
        ''' </summary>
        Public Property ProgressBarColor() As Color
            Get
                Return BarColor
            End Get
            Set(ByVal value As Color)
                BarColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Draws borders.
        ''' </summary>
        ''' <param name="g">__Graphics__
        ''' <br> • Specify the System.Drawing.Graphics to draw 3Dborder for the user-defined control.</br>
        ''' </param>
        Private Sub Draw3DBorder(ByVal g As System.Drawing.Graphics)
            ' The default pen width is 1, so the right and bottom lines land on the last pixel
            ' column and row inside the client area. Dark top and left lines with white bottom and
            ' right lines give a sunken look.
            Dim thickness As Integer = CInt(Pens.White.Width)
            g.DrawLine(Pens.DarkGray, New Point(Me.ClientRectangle.Left, Me.ClientRectangle.Top), New Point(Me.ClientRectangle.Width - thickness, Me.ClientRectangle.Top))
            g.DrawLine(Pens.DarkGray, New Point(Me.ClientRectangle.Left, Me.ClientRectangle.Top), New Point(Me.ClientRectangle.Left, Me.ClientRectangle.Height - thickness))

            g.DrawLine(Pens.White, New Point(Me.ClientRectangle.Left, Me.ClientRectangle.Height - thickness), New Point(Me.ClientRectangle.Width - thickness, Me.ClientRectangle.Height - thickness))
            g.DrawLine(Pens.White, New Point(Me.ClientRectangle.Width - thickness, Me.ClientRectangle.Top), New Point(Me.ClientRectangle.Width - thickness, Me.ClientRectangle.Height - thickness))

        End Sub

        ''' <summary>
        ''' Draws string.
        ''' </summary>
        ''' <param name="g">__Graphics__
        ''' <br> • Specify the System.Drawing.Graphics to draw string for the user-defined control.</br>
        ''' </param>
        ''' <param name="font">__Font__
        ''' <br> • Specify the System.Drawing.Font of the string to be drawn.</br>
        ''' </param>
        Private Sub DrawText(ByVal g As Graphics, ByVal font As Font)
            Dim brush As New SolidBrush(Color.Black)
            Dim format As New StringFormat()

            ' With centre alignment, the text is centred on this x position. For example, a height
            ' of 20 and a font height of 12 give a top of 4, which centres the line vertically.
            Dim center As Double = ClientRectangle.Width / 2
            Dim vcenter As Double = ClientRectangle.Height / 2 - font.Height / 2

            format.Alignment = StringAlignment.Center

            g.DrawString(My.Labels.DataLimitExceeded(), font, brush, New PointF(CSng(center), CSng(vcenter)), format)
            brush.Dispose()
            format.Dispose()
        End Sub

    End Class

End Namespace
