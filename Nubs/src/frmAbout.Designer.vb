<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._AboutText = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        '_AboutText
        '
        Me._AboutText.BackColor = System.Drawing.SystemColors.Window
        Me._AboutText.ForeColor = System.Drawing.SystemColors.InactiveCaption
        Me._AboutText.Location = New System.Drawing.Point(14, 81)
        Me._AboutText.Multiline = True
        Me._AboutText.Name = "_AboutText"
        Me._AboutText.ReadOnly = True
        Me._AboutText.Size = New System.Drawing.Size(264, 50)
        Me._AboutText.TabIndex = 0
        Me._AboutText.Text = "Nubs v1.0 - Fancy tabs for arranging windows." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Copyright © 2006-2007 Jane Sample" & _
            ", Sample Software" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "http:/" & _
            "/software.example/nubs" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Build Februr" & _
            "ary 20, 2007"
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 154)
        Me.Controls.Add(Me._AboutText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _AboutText As System.Windows.Forms.TextBox
End Class
