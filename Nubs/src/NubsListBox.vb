' Double-buffered ListBox that paints only in WM_PAINT; ResizeRedraw is off, so resizing forces no
' full repaint.
Imports System.Windows.Forms

Public Class NubsListBox : Inherits ListBox
    
    Sub New()
        MyBase.New()

        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, False)
    End Sub

End Class
