<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class _Config
    Inherits Shellscape.Builder.ConfigDialog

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
		Me._PageThemes = New Nubs.NPanel
		Me._PanelButtons = New System.Windows.Forms.Panel
		Me._ButtonColorizeTheme = New Shellscape.Builder.ColorCommandLink
		Me._CheckColorize = New System.Windows.Forms.CheckBox
		Me._ButtonFontColor = New Shellscape.Builder.ColorCommandLink
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me._ButtonThemeFont = New Shellscape.Builder.FontCommandLink
		Me.Label1 = New System.Windows.Forms.Label
		Me._ListTheme = New Nubs.NubsListBox
		Me._LabelPreview = New System.Windows.Forms.Label
		Me._PageNubs = New Nubs.NPanel
		Me._CheckHideIcon = New System.Windows.Forms.CheckBox
		Me._TextDistance = New System.Windows.Forms.TextBox
		Me._CheckHide = New System.Windows.Forms.CheckBox
		Me.Label4 = New System.Windows.Forms.Label
		Me._CheckShowWin = New System.Windows.Forms.CheckBox
		Me._PageGeneral = New Nubs.NPanel
		Me._CheckLeft = New System.Windows.Forms.CheckBox
		Me._CheckRight = New System.Windows.Forms.CheckBox
		Me._CheckBottom = New System.Windows.Forms.CheckBox
		Me._CheckTop = New System.Windows.Forms.CheckBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me._CheckUpdates = New System.Windows.Forms.CheckBox
		Me._CheckStartup = New System.Windows.Forms.CheckBox
		Me._CheckFade = New System.Windows.Forms.CheckBox
		Me._PagePanel.SuspendLayout()
		Me._PageThemes.SuspendLayout()
		Me._PanelButtons.SuspendLayout()
		Me._PageNubs.SuspendLayout()
		Me._PageGeneral.SuspendLayout()
		Me.SuspendLayout()
		'
		'_PagePanel
		'
		Me._PagePanel.Controls.Add(Me._PageThemes)
		Me._PagePanel.Controls.Add(Me._PageNubs)
		Me._PagePanel.Controls.Add(Me._PageGeneral)
		Me._PagePanel.Size = New System.Drawing.Size(811, 806)
		'
		'_PageThemes
		'
		Me._PageThemes.Controls.Add(Me._PanelButtons)
		Me._PageThemes.Controls.Add(Me.Label1)
		Me._PageThemes.Controls.Add(Me._ListTheme)
		Me._PageThemes.Controls.Add(Me._LabelPreview)
		Me._PageThemes.Location = New System.Drawing.Point(3, 331)
		Me._PageThemes.Name = "_PageThemes"
		Me._PageThemes.Padding = New System.Windows.Forms.Padding(10)
		Me._PageThemes.Size = New System.Drawing.Size(386, 438)
		Me._PageThemes.TabIndex = 2
		Me._PageThemes.Visible = False
		'
		'_PanelButtons
		'
		Me._PanelButtons.Controls.Add(Me._ButtonColorizeTheme)
		Me._PanelButtons.Controls.Add(Me._CheckColorize)
		Me._PanelButtons.Controls.Add(Me._ButtonFontColor)
		Me._PanelButtons.Controls.Add(Me.Label5)
		Me._PanelButtons.Controls.Add(Me.Label6)
		Me._PanelButtons.Controls.Add(Me._ButtonThemeFont)
		Me._PanelButtons.Location = New System.Drawing.Point(13, 130)
		Me._PanelButtons.Name = "_PanelButtons"
		Me._PanelButtons.Size = New System.Drawing.Size(360, 179)
		Me._PanelButtons.TabIndex = 24
		'
		'_ButtonColorizeTheme
		'
		Me._ButtonColorizeTheme.AutoSize = True
		Me._ButtonColorizeTheme.BackColor = System.Drawing.SystemColors.Control
		Me._ButtonColorizeTheme.Color = System.Drawing.Color.Empty
		Me._ButtonColorizeTheme.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
		Me._ButtonColorizeTheme.Location = New System.Drawing.Point(0, 137)
		Me._ButtonColorizeTheme.Name = "_ButtonColorizeTheme"
		Me._ButtonColorizeTheme.Size = New System.Drawing.Size(357, 38)
		Me._ButtonColorizeTheme.TabIndex = 24
		'
		'_CheckColorize
		'
		Me._CheckColorize.AutoSize = True
		Me._CheckColorize.Location = New System.Drawing.Point(6, 118)
		Me._CheckColorize.Name = "_CheckColorize"
		Me._CheckColorize.Size = New System.Drawing.Size(99, 17)
		Me._CheckColorize.TabIndex = 16
		Me._CheckColorize.Text = "Colorize Theme"
		Me._CheckColorize.UseVisualStyleBackColor = True
		'
		'_ButtonFontColor
		'
		Me._ButtonFontColor.AutoSize = True
		Me._ButtonFontColor.BackColor = System.Drawing.SystemColors.Control
		Me._ButtonFontColor.Color = System.Drawing.Color.Empty
		Me._ButtonFontColor.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
		Me._ButtonFontColor.Location = New System.Drawing.Point(0, 76)
		Me._ButtonFontColor.Name = "_ButtonFontColor"
		Me._ButtonFontColor.Size = New System.Drawing.Size(357, 38)
		Me._ButtonFontColor.TabIndex = 22
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(3, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(64, 13)
		Me.Label5.TabIndex = 21
		Me.Label5.Text = "Theme Font"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(3, 60)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(92, 13)
		Me.Label6.TabIndex = 22
		Me.Label6.Text = "Theme Font Color"
		'
		'_ButtonThemeFont
		'
		Me._ButtonThemeFont.AutoSize = True
		Me._ButtonThemeFont.BackColor = System.Drawing.SystemColors.Control
		Me._ButtonThemeFont.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
		Me._ButtonThemeFont.Location = New System.Drawing.Point(0, 16)
		Me._ButtonThemeFont.Name = "_ButtonThemeFont"
		Me._ButtonThemeFont.SelectedFont = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
		Me._ButtonThemeFont.Size = New System.Drawing.Size(360, 38)
		Me._ButtonThemeFont.TabIndex = 20
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(13, 13)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(103, 13)
		Me.Label1.TabIndex = 14
		Me.Label1.Text = "Nub Theme Selector"
		'
		'_ListTheme
		'
		Me._ListTheme.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
		Me._ListTheme.ForeColor = System.Drawing.SystemColors.ControlDark
		Me._ListTheme.FormattingEnabled = True
		Me._ListTheme.Location = New System.Drawing.Point(13, 29)
		Me._ListTheme.Name = "_ListTheme"
		Me._ListTheme.Size = New System.Drawing.Size(360, 95)
		Me._ListTheme.TabIndex = 13
		'
		'_LabelPreview
		'
		Me._LabelPreview.AutoSize = True
		Me._LabelPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LabelPreview.Location = New System.Drawing.Point(10, 327)
		Me._LabelPreview.Name = "_LabelPreview"
		Me._LabelPreview.Size = New System.Drawing.Size(121, 13)
		Me._LabelPreview.TabIndex = 12
		Me._LabelPreview.Text = "Nub Theme Preview"
		'
		'_PageNubs
		'
		Me._PageNubs.Controls.Add(Me._CheckHideIcon)
		Me._PageNubs.Controls.Add(Me._TextDistance)
		Me._PageNubs.Controls.Add(Me._CheckHide)
		Me._PageNubs.Controls.Add(Me.Label4)
		Me._PageNubs.Controls.Add(Me._CheckShowWin)
		Me._PageNubs.Location = New System.Drawing.Point(395, 3)
		Me._PageNubs.Name = "_PageNubs"
		Me._PageNubs.Padding = New System.Windows.Forms.Padding(10)
		Me._PageNubs.Size = New System.Drawing.Size(386, 322)
		Me._PageNubs.TabIndex = 1
		Me._PageNubs.Visible = False
		'
		'_CheckHideIcon
		'
		Me._CheckHideIcon.AutoSize = True
		Me._CheckHideIcon.Location = New System.Drawing.Point(13, 59)
		Me._CheckHideIcon.Name = "_CheckHideIcon"
		Me._CheckHideIcon.Size = New System.Drawing.Size(93, 17)
		Me._CheckHideIcon.TabIndex = 18
		Me._CheckHideIcon.Text = "Hide Nub Icon"
		Me._CheckHideIcon.UseVisualStyleBackColor = True
		'
		'_TextDistance
		'
		Me._TextDistance.Location = New System.Drawing.Point(13, 102)
		Me._TextDistance.MaxLength = 4
		Me._TextDistance.Name = "_TextDistance"
		Me._TextDistance.Size = New System.Drawing.Size(48, 21)
		Me._TextDistance.TabIndex = 17
		Me._TextDistance.Text = "1"
		'
		'_CheckHide
		'
		Me._CheckHide.AutoSize = True
		Me._CheckHide.Location = New System.Drawing.Point(13, 36)
		Me._CheckHide.Name = "_CheckHide"
		Me._CheckHide.Size = New System.Drawing.Size(199, 17)
		Me._CheckHide.TabIndex = 16
		Me._CheckHide.Text = "Hide Nubbed Windows from Taskbar"
		Me._CheckHide.UseVisualStyleBackColor = True
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(10, 86)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(143, 13)
		Me.Label4.TabIndex = 15
		Me.Label4.Text = "'Nubbing' Distance (in pixels)"
		'
		'_CheckShowWin
		'
		Me._CheckShowWin.AutoSize = True
		Me._CheckShowWin.Location = New System.Drawing.Point(13, 13)
		Me._CheckShowWin.Name = "_CheckShowWin"
		Me._CheckShowWin.Size = New System.Drawing.Size(173, 17)
		Me._CheckShowWin.TabIndex = 14
		Me._CheckShowWin.Text = "Activate Window When Shown"
		Me._CheckShowWin.UseVisualStyleBackColor = True
		'
		'_PageGeneral
		'
		Me._PageGeneral.Controls.Add(Me._CheckLeft)
		Me._PageGeneral.Controls.Add(Me._CheckRight)
		Me._PageGeneral.Controls.Add(Me._CheckBottom)
		Me._PageGeneral.Controls.Add(Me._CheckTop)
		Me._PageGeneral.Controls.Add(Me.Label2)
		Me._PageGeneral.Controls.Add(Me.Label3)
		Me._PageGeneral.Controls.Add(Me._CheckUpdates)
		Me._PageGeneral.Controls.Add(Me._CheckStartup)
		Me._PageGeneral.Controls.Add(Me._CheckFade)
		Me._PageGeneral.Location = New System.Drawing.Point(3, 3)
		Me._PageGeneral.Name = "_PageGeneral"
		Me._PageGeneral.Padding = New System.Windows.Forms.Padding(10)
		Me._PageGeneral.Size = New System.Drawing.Size(386, 322)
		Me._PageGeneral.TabIndex = 0
		Me._PageGeneral.Visible = False
		'
		'_CheckLeft
		'
		Me._CheckLeft.AutoSize = True
		Me._CheckLeft.Location = New System.Drawing.Point(24, 231)
		Me._CheckLeft.Name = "_CheckLeft"
		Me._CheckLeft.Size = New System.Drawing.Size(45, 17)
		Me._CheckLeft.TabIndex = 17
		Me._CheckLeft.Text = "Left"
		Me._CheckLeft.UseVisualStyleBackColor = True
		'
		'_CheckRight
		'
		Me._CheckRight.AutoSize = True
		Me._CheckRight.Location = New System.Drawing.Point(223, 231)
		Me._CheckRight.Name = "_CheckRight"
		Me._CheckRight.Size = New System.Drawing.Size(51, 17)
		Me._CheckRight.TabIndex = 16
		Me._CheckRight.Text = "Right"
		Me._CheckRight.UseVisualStyleBackColor = True
		'
		'_CheckBottom
		'
		Me._CheckBottom.AutoSize = True
		Me._CheckBottom.Location = New System.Drawing.Point(118, 281)
		Me._CheckBottom.Name = "_CheckBottom"
		Me._CheckBottom.Size = New System.Drawing.Size(60, 17)
		Me._CheckBottom.TabIndex = 15
		Me._CheckBottom.Text = "Bottom"
		Me._CheckBottom.UseVisualStyleBackColor = True
		'
		'_CheckTop
		'
		Me._CheckTop.AutoSize = True
		Me._CheckTop.Location = New System.Drawing.Point(118, 173)
		Me._CheckTop.Name = "_CheckTop"
		Me._CheckTop.Size = New System.Drawing.Size(44, 17)
		Me._CheckTop.TabIndex = 14
		Me._CheckTop.Text = "Top"
		Me._CheckTop.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(22, 134)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(321, 27)
		Me.Label2.TabIndex = 13
		Me.Label2.Text = "Select the edges of your screen which Nubs will react to. If you have multiple mo" & _
			"nitors, these represent the far edges of your overall desktop area."
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(10, 121)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(131, 13)
		Me.Label3.TabIndex = 12
		Me.Label3.Text = "Active Window Edges"
		'
		'_CheckUpdates
		'
		Me._CheckUpdates.AutoSize = True
		Me._CheckUpdates.Enabled = False
		Me._CheckUpdates.Location = New System.Drawing.Point(13, 59)
		Me._CheckUpdates.Name = "_CheckUpdates"
		Me._CheckUpdates.Size = New System.Drawing.Size(117, 17)
		Me._CheckUpdates.TabIndex = 11
		Me._CheckUpdates.Text = "Check For Updates"
		Me._CheckUpdates.UseVisualStyleBackColor = True
		'
		'_CheckStartup
		'
		Me._CheckStartup.AutoSize = True
		Me._CheckStartup.Location = New System.Drawing.Point(13, 36)
		Me._CheckStartup.Name = "_CheckStartup"
		Me._CheckStartup.Size = New System.Drawing.Size(192, 17)
		Me._CheckStartup.TabIndex = 10
		Me._CheckStartup.Text = "Load Nubs When This User Logs In"
		Me._CheckStartup.UseVisualStyleBackColor = True
		'
		'_CheckFade
		'
		Me._CheckFade.AutoSize = True
		Me._CheckFade.Location = New System.Drawing.Point(13, 13)
		Me._CheckFade.Name = "_CheckFade"
		Me._CheckFade.Size = New System.Drawing.Size(117, 17)
		Me._CheckFade.TabIndex = 9
		Me._CheckFade.Text = "Enable Fade Effect"
		Me._CheckFade.UseVisualStyleBackColor = True
		'
		'_Config
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(1011, 846)
		Me.MinimumSize = New System.Drawing.Size(600, 520)
		Me.Name = "_Config"
		Me.Text = "Nubs Options"
		Me._PagePanel.ResumeLayout(False)
		Me._PageThemes.ResumeLayout(False)
		Me._PageThemes.PerformLayout()
		Me._PanelButtons.ResumeLayout(False)
		Me._PanelButtons.PerformLayout()
		Me._PageNubs.ResumeLayout(False)
		Me._PageNubs.PerformLayout()
		Me._PageGeneral.ResumeLayout(False)
		Me._PageGeneral.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents _PageGeneral As NPanel
	Friend WithEvents _PageNubs As NPanel
	Friend WithEvents _PageThemes As NPanel
	Friend WithEvents _CheckHideIcon As System.Windows.Forms.CheckBox
	Friend WithEvents _TextDistance As System.Windows.Forms.TextBox
	Friend WithEvents _CheckHide As System.Windows.Forms.CheckBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents _CheckShowWin As System.Windows.Forms.CheckBox
	Friend WithEvents _CheckColorize As System.Windows.Forms.CheckBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents _ListTheme As NubsListBox
	Friend WithEvents _LabelPreview As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents _CheckLeft As System.Windows.Forms.CheckBox
	Friend WithEvents _CheckRight As System.Windows.Forms.CheckBox
	Friend WithEvents _CheckBottom As System.Windows.Forms.CheckBox
	Friend WithEvents _CheckTop As System.Windows.Forms.CheckBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents _CheckUpdates As System.Windows.Forms.CheckBox
	Friend WithEvents _CheckStartup As System.Windows.Forms.CheckBox
	Friend WithEvents _CheckFade As System.Windows.Forms.CheckBox
	Friend WithEvents _PanelButtons As System.Windows.Forms.Panel
	Friend WithEvents _ButtonFontColor As Shellscape.Builder.ColorCommandLink
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents _ButtonThemeFont As Shellscape.Builder.FontCommandLink
	Friend WithEvents _ButtonColorizeTheme As Shellscape.Builder.ColorCommandLink

End Class
