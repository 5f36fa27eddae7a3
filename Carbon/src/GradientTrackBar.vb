''' <summary>
''' Fixed 103×7 strip that shows a two-color horizontal gradient from _StartColor to _EndColor. The
''' constructor builds the brush while both fields still hold their default values, so the gradient
''' shows the intended colors only after Reset supplies them.
''' </summary>
Public Class GradientTrackBar

    Private _GradBrush As Drawing2D.LinearGradientBrush
    Private _BorderPen As Pen
    Private _StartColor As Color
    Private _EndColor As Color

    Public Sub New()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        InitializeComponent()
        Me.Width = 103
        Me.Height = 7

        _BorderPen = New Pen(Color.Black)
        'Prepare brushes
        Dim r As Rectangle = New Rectangle(2, 2, 99, 4)
        _GradBrush = New Drawing2D.LinearGradientBrush(r, _
            _StartColor, _EndColor, 0.0F, False)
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

    ''' <summary>
    ''' The old brush is disposed before it is replaced, because the control otherwise holds it for
    ''' its whole lifetime. Invalidate then schedules a repaint with the new colors.
    ''' </summary>
    Public Sub Reset(ByVal StartColor As Color, ByVal EndColor As Color)
        _StartColor = StartColor
        _EndColor = EndColor
        Dim r As Rectangle = New Rectangle(2, 2, 99, 4)
        _GradBrush.Dispose()
        _GradBrush = New Drawing2D.LinearGradientBrush(r, _
            _StartColor, _EndColor, 0.0F, False)
        Me.Invalidate()
    End Sub

End Class
