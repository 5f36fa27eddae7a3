''' <summary>
''' A picture button: its Icon drawn above its Text.
''' </summary>
Public Class NPicture : Inherits Control

    Private _Icon As Bitmap

    Sub New()
        MyBase.New()
        ' The designer gives it a transparent background.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    Public Property Icon() As Bitmap
        Get
            Return _Icon
        End Get
        Set(ByVal value As Bitmap)
            _Icon = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The embedded picture "Nubs." + FileName.
    ''' </summary>
    Public Function GetResource(ByVal FileName As String) As Bitmap
        Return frmNub.GetResource(FileName)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim y As Integer = 2
        If _Icon IsNot Nothing Then
            e.Graphics.DrawImage(_Icon, CInt((Width - _Icon.Width) / 2), y, _Icon.Width, _Icon.Height)
            y += _Icon.Height
        End If
        TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(0, y, Width, Height - y), ForeColor, _
            TextFormatFlags.HorizontalCenter Or TextFormatFlags.Top)
    End Sub

End Class
