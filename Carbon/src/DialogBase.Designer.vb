Partial Class DialogBase : Inherits Form

    'Form overrides dispose to release the panel brush and pen made in Load.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (_PanelBrush Is Nothing) Then
            _PanelBrush.Dispose()
            _PanelPen.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form Designer generated code"
    Private Sub InitializeComponent()
        '
        'DialogBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Name = "DialogBase"

    End Sub
#End Region

End Class
