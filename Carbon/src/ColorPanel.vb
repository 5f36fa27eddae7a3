''' <summary>
''' Panel that paints a 3D border around its full Width by Height, double-buffered and redrawn on
''' every resize.
''' </summary>
Public Class ColorPanel

    Public Sub New()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
        ControlPaint.DrawBorder3D(g, r)
    End Sub

End Class
