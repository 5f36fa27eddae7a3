''' <summary>
''' Fixed 103×7 strip that shows the whole hue spectrum as a multi-stop gradient. The brush and
''' blend are built once in the constructor and reused on every paint. Each paint draws a 3D border,
''' the gradient and a one-pixel black frame at hard-coded coordinates that do not follow the
''' control's actual size.
''' </summary>
Public Class ColorTrackBar

    Private _GradBrush As Drawing2D.LinearGradientBrush
    Private _BorderPen As Pen
    Private _ColorBlend As New System.Drawing.Drawing2D.ColorBlend

    Public Sub New()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        InitializeComponent()
        Me.Width = 103
        Me.Height = 7

        Dim r As Rectangle = New Rectangle(0, 0, 99, 4)
        _GradBrush = New Drawing2D.LinearGradientBrush(r, Color.Blue, Color.Red, 0.0F, False)

        ' Red sits at both ends so the strip wraps like the hue circle. Positions must pair
        ' one-to-one with colors and run from 0 to 1, or assigning InterpolationColors throws.
        Dim colors() As Color = New Color() { _
            Color.Red, _
            Color.Yellow, _
            Color.FromArgb(0, 255, 0), _
            Color.Cyan, _
            Color.Blue, _
            Color.Magenta, _
            Color.Red _
        }

        Dim positions() As Single = New Single() { _
            0.0F, _
            0.1667F, _
            0.3372F, _
            0.502F, _
            0.6686F, _
            0.8313F, _
            1.0F _
        }

        _ColorBlend = New Drawing2D.ColorBlend
        _ColorBlend.Colors = colors
        _ColorBlend.Positions = positions
        ' Assigning InterpolationColors replaces the Blue/Red pair that was given to the brush
        ' constructor.
        _GradBrush.InterpolationColors = _ColorBlend
        _BorderPen = New Pen(Color.Black)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = New Rectangle(0, 0, 103, 7)
        ControlPaint.DrawBorder3D(g, r)
        r = New Rectangle(2, 2, 99, 4)
        e.Graphics.FillRectangle(_GradBrush, r)
        r = Nothing
        r = New Rectangle(1, 1, 100, 5)
        e.Graphics.DrawRectangle(_BorderPen, r)
    End Sub

End Class
