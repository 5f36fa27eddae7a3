<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNub
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    _NubDisposed = True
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
    Me.components = New System.ComponentModel.Container()
    Me._TabMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me._ItemShow = New System.Windows.Forms.ToolStripMenuItem()
    Me._ItemHide = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
    Me._ItemCloseTab = New System.Windows.Forms.ToolStripMenuItem()
    Me._NubTooltip = New System.Windows.Forms.ToolTip(Me.components)
    Me._TabMenu.SuspendLayout()
    Me.SuspendLayout()
    '
    '_TabMenu
    '
    Me._TabMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._ItemShow, Me._ItemHide, Me.ToolStripMenuItem2, Me._ItemCloseTab})
    Me._TabMenu.Name = "ContextMenuStrip1"
    Me._TabMenu.Size = New System.Drawing.Size(153, 98)
    '
    '_ItemShow
    '
    Me._ItemShow.Name = "_ItemShow"
    Me._ItemShow.Size = New System.Drawing.Size(152, 22)
    Me._ItemShow.Text = "Show Window"
    '
    '_ItemHide
    '
    Me._ItemHide.Name = "_ItemHide"
    Me._ItemHide.Size = New System.Drawing.Size(152, 22)
    Me._ItemHide.Text = "Hide Window"
    Me._ItemHide.Visible = False
    '
    'ToolStripMenuItem2
    '
    Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
    Me.ToolStripMenuItem2.Size = New System.Drawing.Size(149, 6)
    '
    '_ItemCloseTab
    '
    Me._ItemCloseTab.Name = "_ItemCloseTab"
    Me._ItemCloseTab.Size = New System.Drawing.Size(152, 22)
    Me._ItemCloseTab.Text = "Close Nub"
    '
    '_NubTooltip
    '
    Me._NubTooltip.ShowAlways = True
    Me._NubTooltip.ToolTipTitle = "Nubs! Tab"
    '
    'frmNub
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(292, 29)
    Me.ControlBox = False
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmNub"
    Me.ShowInTaskbar = False
    Me.Text = "frmNub"
    Me._TabMenu.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents _TabMenu As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents _ItemShow As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents _ItemHide As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents _ItemCloseTab As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents _NubTooltip As System.Windows.Forms.ToolTip

End Class
