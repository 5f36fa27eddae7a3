' Panel that paints only during WM_PAINT into a double buffer and repaints fully whenever resized.
Imports System.Windows.Forms

Public Class NPanel : Inherits Panel

    Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

End Class
