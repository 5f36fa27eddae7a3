<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigure
    Inherits Carbon.DialogBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me._PanelNubs = New Nubs.NPanel
        Me._TextDistance = New System.Windows.Forms.TextBox
        Me._CheckHide = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me._CheckShowWin = New System.Windows.Forms.CheckBox
        Me._PanelGeneral = New Nubs.NPanel
        Me._CheckLeft = New System.Windows.Forms.CheckBox
        Me._CheckRight = New System.Windows.Forms.CheckBox
        Me._CheckBottom = New System.Windows.Forms.CheckBox
        Me._CheckTop = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._CheckUpdates = New System.Windows.Forms.CheckBox
        Me._CheckStartup = New System.Windows.Forms.CheckBox
        Me._CheckFade = New System.Windows.Forms.CheckBox
        Me._PanelThemes = New Nubs.NPanel
        Me._ButtonFontColor = New Carbon.ColorButton
        Me._ButtonColorize = New Carbon.ColorButton
        Me._CheckColorize = New System.Windows.Forms.CheckBox
        Me._ButtonFont = New Carbon.FontButton
        Me.Label3 = New System.Windows.Forms.Label
        Me._ListTheme = New System.Windows.Forms.ListBox
        Me._LabelPreview = New System.Windows.Forms.Label
        Me._ThemesButton = New Nubs.NPicture
        Me._GeneralButton = New Nubs.NPicture
        Me._NubsButton = New Nubs.NPicture
        Me._PanelNubs.SuspendLayout()
        Me._PanelGeneral.SuspendLayout()
        Me._PanelThemes.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(307, 400)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.Location = New System.Drawing.Point(226, 400)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 23)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "&OK"
        '
        '_PanelNubs
        '
        Me._PanelNubs.AutoScroll = True
        Me._PanelNubs.BackColor = System.Drawing.SystemColors.Window
        Me._PanelNubs.Controls.Add(Me._TextDistance)
        Me._PanelNubs.Controls.Add(Me._CheckHide)
        Me._PanelNubs.Controls.Add(Me.Label4)
        Me._PanelNubs.Controls.Add(Me._CheckShowWin)
        Me._PanelNubs.Location = New System.Drawing.Point(31, 35)
        Me._PanelNubs.Name = "_PanelNubs"
        Me._PanelNubs.Size = New System.Drawing.Size(366, 320)
        Me._PanelNubs.TabIndex = 10
        Me._PanelNubs.Visible = False
        '
        '_TextDistance
        '
        Me._TextDistance.Location = New System.Drawing.Point(18, 85)
        Me._TextDistance.MaxLength = 4
        Me._TextDistance.Name = "_TextDistance"
        Me._TextDistance.Size = New System.Drawing.Size(48, 20)
        Me._TextDistance.TabIndex = 12
        Me._TextDistance.Text = "1"
        '
        '_CheckHide
        '
        Me._CheckHide.AutoSize = True
        Me._CheckHide.Location = New System.Drawing.Point(18, 37)
        Me._CheckHide.Name = "_CheckHide"
        Me._CheckHide.Size = New System.Drawing.Size(201, 17)
        Me._CheckHide.TabIndex = 10
        Me._CheckHide.Text = "Hide Nubbed Windows from Taskbar"
        Me._CheckHide.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(142, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "'Nubbing' Distance (in pixels)"
        '
        '_CheckShowWin
        '
        Me._CheckShowWin.AutoSize = True
        Me._CheckShowWin.Location = New System.Drawing.Point(18, 14)
        Me._CheckShowWin.Name = "_CheckShowWin"
        Me._CheckShowWin.Size = New System.Drawing.Size(175, 17)
        Me._CheckShowWin.TabIndex = 0
        Me._CheckShowWin.Text = "Activate Window When Shown"
        Me._CheckShowWin.UseVisualStyleBackColor = True
        '
        '_PanelGeneral
        '
        Me._PanelGeneral.AutoScroll = True
        Me._PanelGeneral.BackColor = System.Drawing.SystemColors.Window
        Me._PanelGeneral.Controls.Add(Me._CheckLeft)
        Me._PanelGeneral.Controls.Add(Me._CheckRight)
        Me._PanelGeneral.Controls.Add(Me._CheckBottom)
        Me._PanelGeneral.Controls.Add(Me._CheckTop)
        Me._PanelGeneral.Controls.Add(Me.Label2)
        Me._PanelGeneral.Controls.Add(Me.Label1)
        Me._PanelGeneral.Controls.Add(Me._CheckUpdates)
        Me._PanelGeneral.Controls.Add(Me._CheckStartup)
        Me._PanelGeneral.Controls.Add(Me._CheckFade)
        Me._PanelGeneral.Location = New System.Drawing.Point(49, 21)
        Me._PanelGeneral.Name = "_PanelGeneral"
        Me._PanelGeneral.Size = New System.Drawing.Size(366, 320)
        Me._PanelGeneral.TabIndex = 4
        Me._PanelGeneral.Visible = False
        '
        '_CheckLeft
        '
        Me._CheckLeft.AutoSize = True
        Me._CheckLeft.Location = New System.Drawing.Point(29, 232)
        Me._CheckLeft.Name = "_CheckLeft"
        Me._CheckLeft.Size = New System.Drawing.Size(44, 17)
        Me._CheckLeft.TabIndex = 8
        Me._CheckLeft.Text = "Left"
        Me._CheckLeft.UseVisualStyleBackColor = True
        '
        '_CheckRight
        '
        Me._CheckRight.AutoSize = True
        Me._CheckRight.Location = New System.Drawing.Point(228, 232)
        Me._CheckRight.Name = "_CheckRight"
        Me._CheckRight.Size = New System.Drawing.Size(51, 17)
        Me._CheckRight.TabIndex = 7
        Me._CheckRight.Text = "Right"
        Me._CheckRight.UseVisualStyleBackColor = True
        '
        '_CheckBottom
        '
        Me._CheckBottom.AutoSize = True
        Me._CheckBottom.Location = New System.Drawing.Point(123, 282)
        Me._CheckBottom.Name = "_CheckBottom"
        Me._CheckBottom.Size = New System.Drawing.Size(59, 17)
        Me._CheckBottom.TabIndex = 6
        Me._CheckBottom.Text = "Bottom"
        Me._CheckBottom.UseVisualStyleBackColor = True
        '
        '_CheckTop
        '
        Me._CheckTop.AutoSize = True
        Me._CheckTop.Location = New System.Drawing.Point(123, 174)
        Me._CheckTop.Name = "_CheckTop"
        Me._CheckTop.Size = New System.Drawing.Size(45, 17)
        Me._CheckTop.TabIndex = 5
        Me._CheckTop.Text = "Top"
        Me._CheckTop.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(27, 135)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(321, 27)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Select the edges of your screen which Nubs will react to. If you have multiple mo" & _
            "nitors, these represent the far edges of your overall desktop area."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 122)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(131, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Active Window Edges"
        '
        '_CheckUpdates
        '
        Me._CheckUpdates.AutoSize = True
        Me._CheckUpdates.Enabled = False
        Me._CheckUpdates.Location = New System.Drawing.Point(18, 60)
        Me._CheckUpdates.Name = "_CheckUpdates"
        Me._CheckUpdates.Size = New System.Drawing.Size(118, 17)
        Me._CheckUpdates.TabIndex = 2
        Me._CheckUpdates.Text = "Check For Updates"
        Me._CheckUpdates.UseVisualStyleBackColor = True
        '
        '_CheckStartup
        '
        Me._CheckStartup.AutoSize = True
        Me._CheckStartup.Location = New System.Drawing.Point(18, 37)
        Me._CheckStartup.Name = "_CheckStartup"
        Me._CheckStartup.Size = New System.Drawing.Size(196, 17)
        Me._CheckStartup.TabIndex = 1
        Me._CheckStartup.Text = "Load Nubs When This User Logs In"
        Me._CheckStartup.UseVisualStyleBackColor = True
        '
        '_CheckFade
        '
        Me._CheckFade.AutoSize = True
        Me._CheckFade.Location = New System.Drawing.Point(18, 14)
        Me._CheckFade.Name = "_CheckFade"
        Me._CheckFade.Size = New System.Drawing.Size(117, 17)
        Me._CheckFade.TabIndex = 0
        Me._CheckFade.Text = "Enable Fade Effect"
        Me._CheckFade.UseVisualStyleBackColor = True
        '
        '_PanelThemes
        '
        Me._PanelThemes.AutoScroll = True
        Me._PanelThemes.BackColor = System.Drawing.SystemColors.Window
        Me._PanelThemes.Controls.Add(Me._ButtonFontColor)
        Me._PanelThemes.Controls.Add(Me._ButtonColorize)
        Me._PanelThemes.Controls.Add(Me._CheckColorize)
        Me._PanelThemes.Controls.Add(Me._ButtonFont)
        Me._PanelThemes.Controls.Add(Me.Label3)
        Me._PanelThemes.Controls.Add(Me._ListTheme)
        Me._PanelThemes.Controls.Add(Me._LabelPreview)
        Me._PanelThemes.Location = New System.Drawing.Point(16, 414)
        Me._PanelThemes.Name = "_PanelThemes"
        Me._PanelThemes.Size = New System.Drawing.Size(366, 320)
        Me._PanelThemes.TabIndex = 9
        Me._PanelThemes.Visible = False
        '
        '_ButtonFontColor
        '
        Me._ButtonFontColor.DialogColor = System.Drawing.Color.Black
        Me._ButtonFontColor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._ButtonFontColor.Location = New System.Drawing.Point(98, 130)
        Me._ButtonFontColor.Name = "_ButtonFontColor"
        Me._ButtonFontColor.Size = New System.Drawing.Size(84, 23)
        Me._ButtonFontColor.TabIndex = 11
        Me._ButtonFontColor.Text = "Font Color "
        Me._ButtonFontColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._ButtonFontColor.UseVisualStyleBackColor = True
        '
        '_ButtonColorize
        '
        Me._ButtonColorize.DialogColor = System.Drawing.Color.Black
        Me._ButtonColorize.Enabled = False
        Me._ButtonColorize.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._ButtonColorize.Location = New System.Drawing.Point(242, 130)
        Me._ButtonColorize.Name = "_ButtonColorize"
        Me._ButtonColorize.Size = New System.Drawing.Size(106, 23)
        Me._ButtonColorize.TabIndex = 10
        Me._ButtonColorize.Text = "Colorize Theme "
        Me._ButtonColorize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._ButtonColorize.UseVisualStyleBackColor = True
        '
        '_CheckColorize
        '
        Me._CheckColorize.AutoSize = True
        Me._CheckColorize.Location = New System.Drawing.Point(221, 130)
        Me._CheckColorize.Name = "_CheckColorize"
        Me._CheckColorize.Size = New System.Drawing.Size(15, 14)
        Me._CheckColorize.TabIndex = 9
        Me._CheckColorize.UseVisualStyleBackColor = True
        '
        '_ButtonFont
        '
        Me._ButtonFont.DialogFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ButtonFont.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._ButtonFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me._ButtonFont.Location = New System.Drawing.Point(18, 130)
        Me._ButtonFont.Name = "_ButtonFont"
        Me._ButtonFont.Size = New System.Drawing.Size(75, 23)
        Me._ButtonFont.TabIndex = 8
        Me._ButtonFont.Text = "Theme Font"
        Me._ButtonFont.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Nub Theme Selector"
        '
        '_ListTheme
        '
        Me._ListTheme.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me._ListTheme.ForeColor = System.Drawing.SystemColors.ControlDark
        Me._ListTheme.FormattingEnabled = True
        Me._ListTheme.Location = New System.Drawing.Point(18, 24)
        Me._ListTheme.Name = "_ListTheme"
        Me._ListTheme.Size = New System.Drawing.Size(330, 95)
        Me._ListTheme.TabIndex = 6
        '
        '_LabelPreview
        '
        Me._LabelPreview.AutoSize = True
        Me._LabelPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._LabelPreview.Location = New System.Drawing.Point(15, 252)
        Me._LabelPreview.Name = "_LabelPreview"
        Me._LabelPreview.Size = New System.Drawing.Size(121, 13)
        Me._LabelPreview.TabIndex = 5
        Me._LabelPreview.Text = "Nub Theme Preview"
        '
        '_ThemesButton
        '
        Me._ThemesButton.BackColor = System.Drawing.Color.Transparent
        Me._ThemesButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me._ThemesButton.Icon = Nothing
        Me._ThemesButton.Location = New System.Drawing.Point(116, 0)
        Me._ThemesButton.Name = "_ThemesButton"
        Me._ThemesButton.Size = New System.Drawing.Size(50, 50)
        Me._ThemesButton.TabIndex = 6
        '
        '_GeneralButton
        '
        Me._GeneralButton.BackColor = System.Drawing.Color.Transparent
        Me._GeneralButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me._GeneralButton.Icon = Nothing
        Me._GeneralButton.Location = New System.Drawing.Point(13, 0)
        Me._GeneralButton.Name = "_GeneralButton"
        Me._GeneralButton.Size = New System.Drawing.Size(50, 50)
        Me._GeneralButton.TabIndex = 5
        '
        '_NubsButton
        '
        Me._NubsButton.BackColor = System.Drawing.Color.Transparent
        Me._NubsButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me._NubsButton.Icon = Nothing
        Me._NubsButton.Location = New System.Drawing.Point(66, 0)
        Me._NubsButton.Name = "_NubsButton"
        Me._NubsButton.Size = New System.Drawing.Size(50, 50)
        Me._NubsButton.TabIndex = 11
        '
        'frmConfigure
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(394, 435)
        Me.Controls.Add(Me._PanelNubs)
        Me.Controls.Add(Me._PanelGeneral)
        Me.Controls.Add(Me._PanelThemes)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me._ThemesButton)
        Me.Controls.Add(Me._GeneralButton)
        Me.Controls.Add(Me._NubsButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 370)
        Me.Name = "frmConfigure"
        Me.Text = "Nubs Configuration"
        Me._PanelNubs.ResumeLayout(False)
        Me._PanelNubs.PerformLayout()
        Me._PanelGeneral.ResumeLayout(False)
        Me._PanelGeneral.PerformLayout()
        Me._PanelThemes.ResumeLayout(False)
        Me._PanelThemes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents _PanelGeneral As Nubs.NPanel
    Friend WithEvents _GeneralButton As Nubs.NPicture
    Friend WithEvents _CheckFade As System.Windows.Forms.CheckBox
    Friend WithEvents _CheckUpdates As System.Windows.Forms.CheckBox
    Friend WithEvents _CheckStartup As System.Windows.Forms.CheckBox
    Friend WithEvents _ThemesButton As Nubs.NPicture
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _CheckTop As System.Windows.Forms.CheckBox
    Friend WithEvents _CheckBottom As System.Windows.Forms.CheckBox
    Friend WithEvents _CheckLeft As System.Windows.Forms.CheckBox
    Friend WithEvents _CheckRight As System.Windows.Forms.CheckBox
    Friend WithEvents _PanelThemes As Nubs.NPanel
    Friend WithEvents _LabelPreview As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents _ListTheme As System.Windows.Forms.ListBox
    Friend WithEvents _ButtonFont As Carbon.FontButton
    Friend WithEvents _CheckColorize As System.Windows.Forms.CheckBox
    Friend WithEvents _ButtonColorize As Carbon.ColorButton
    Friend WithEvents _ButtonFontColor As Carbon.ColorButton
    Friend WithEvents _PanelNubs As Nubs.NPanel
    Friend WithEvents _CheckShowWin As System.Windows.Forms.CheckBox
    Friend WithEvents _NubsButton As Nubs.NPicture
    Friend WithEvents _CheckHide As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents _TextDistance As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
End Class
