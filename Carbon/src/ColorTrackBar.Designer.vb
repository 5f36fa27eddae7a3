Partial Class ColorTrackBar : Inherits PictureBox

#Region " Component Designer generated code "

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            _GradBrush.Dispose()
            _GradBrush = Nothing
            _BorderPen.Dispose()
            _BorderPen = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
