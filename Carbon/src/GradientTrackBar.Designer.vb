Partial Class GradientTrackBar : Inherits PictureBox

#Region " Component Designer generated code "

    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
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
