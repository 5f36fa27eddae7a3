Imports Nubs

''' <summary>
''' The Options dialog (_Config) and the other version's options screen (frmConfigure).
''' </summary>
Public Class OptionsTests

    ''' <summary>
    ''' The control of the given text anywhere on a form, as a user finds it.
    ''' </summary>
    Private Shared Function Find(ByVal Parent As Control, ByVal Text As String) As Control
        For Each Child As Control In Parent.Controls
            If Child.Text = Text Then Return Child
            Dim Found As Control = Find(Child, Text)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The colour of the theme preview's nub near its right end, which lies on the wallpaper's
    ''' bottom edge: the placeholder wallpaper (320x240) is drawn 213x80.
    ''' </summary>
    Private Shared Function PreviewNubColor(ByVal Page As Control, ByVal WallpaperTop As Integer) As Color
        Using Shot As New Bitmap(Page.Width, Page.Height)
            Page.DrawToBitmap(Shot, New Rectangle(0, 0, Page.Width, Page.Height))
            Dim y As Integer = WallpaperTop + 80 - 26
            Dim x As Integer = Page.Width - 1
            While Shot.GetPixel(x, y) = Shot.GetPixel(0, y)
                x -= 1
            End While
            Return Shot.GetPixel(x - 5, y)
        End Using
    End Function

    <Fact>
    Public Sub OptionsShowTheSettingsAndOkKeepsThem()
        Desktop.Prepare()
        ThemeTests.WriteTheme("Slate")
        NubsSettings.EdgeLeft = True
        NubsSettings.NubDistance = 20

        Dim Options As New _Config
        Options.Show()
        Assert.True(Options._PageGeneral.Visible)
        Assert.False(Options._PageThemes.Visible)
        Assert.True(Options._CheckLeft.Checked)
        Assert.False(Options._CheckTop.Checked)
        Assert.Equal("20", Options._TextDistance.Text)

        CType(Find(Options, "Nub Themes"), Button).PerformClick()
        Assert.True(Options._PageThemes.Visible)
        Assert.False(Options._PageGeneral.Visible)
        Assert.Equal(New Object() {"Default", "Slate"}, Options._ListTheme.Items.Cast(Of Object).ToArray())
        Assert.Equal(0, Options._ListTheme.SelectedIndex)

        ' Colorize tints the preview.
        Assert.InRange(PreviewNubColor(Options._PageThemes, Options._LabelPreview.Bottom + 4).GetHue(), 200, 230)
        Options._ButtonColorizeTheme.Color = Color.Red
        Options._CheckColorize.Checked = True
        Assert.InRange(PreviewNubColor(Options._PageThemes, Options._LabelPreview.Bottom + 4).GetHue(), 0, 2)

        ' The preview draws the chosen theme, which OK keeps.
        Options._ListTheme.SelectedIndex = 1
        Options._PageThemes.Refresh()
        Options._CheckTop.Checked = True
        Options._TextDistance.Text = "35"
        Options._CheckStartup.Checked = True
        Options._ButtonFontColor.Color = Color.Navy
        Options.DialogResult = DialogResult.OK
        Options.Close()

        Assert.True(NubsSettings.EdgeTop)
        Assert.Equal(35, NubsSettings.NubDistance)
        Assert.True(NubsSettings.ColorizeNubs)
        Assert.Equal(Color.Red, NubsSettings.ColorizeColor)
        Assert.Equal(Color.Navy, ThemeFontColor)
        Assert.Equal("Slate", ActiveTheme.Name)
        ' Mono's Startup folder is "", so the link lands beside the program as "\Nubs.lnk".
        Assert.True(File.Exists(Path.Combine(ApplicationPath, "\Nubs.lnk")))

        ' An emptied distance box keeps the distance.
        Options = New _Config
        Options.Show()
        Options._CheckStartup.Checked = False
        Options._TextDistance.Text = ""
        Options.DialogResult = DialogResult.OK
        Options.Close()
        Assert.False(File.Exists(Path.Combine(ApplicationPath, "\Nubs.lnk")))
        Assert.Equal(35, NubsSettings.NubDistance)
    End Sub

    <Fact>
    Public Sub CancelChangesNothing()
        Desktop.Prepare()
        Dim Options As New _Config
        Options.Show()
        Options._CheckRight.Checked = True
        Options._ButtonFontColor.Color = Color.Red
        Options.DialogResult = DialogResult.Cancel
        Options.Close()
        Assert.False(NubsSettings.EdgeRight)
        Assert.Equal(Color.Black, ThemeFontColor)
    End Sub

    <Fact>
    Public Sub AboutNubsShowsTheAboutBoxAndAClickClosesIt()
        Desktop.Prepare()
        Dim Options As New _Config
        Options.Show()
        Dim About As frmAbout = Global.Nubs.My.MyProject.Forms.frmAbout
        Dim Seen As Size
        AddHandler About.Shown, Sub()
                                    Seen = About.Size
                                    CarbonTests.Raise(About, "OnClick", EventArgs.Empty)
                                End Sub
        Dim Link As LinkLabel = CType(Find(Options, "About Nubs"), LinkLabel)
        CarbonTests.Raise(Link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Link.Links(0)))
        ' The box takes the size of its picture; the click closed it, or the call would not return.
        Assert.Equal(Global.Nubs.My.Resources.about.Size, Seen)
        Assert.False(About.Visible)
        Options.Close()
    End Sub

    <Fact>
    Public Sub TheDistanceBoxTakesDigitsOnly()
        Desktop.Prepare()
        Dim Options As New _Config
        For Each Key As Char In "7a.-" & ChrW(8)
            Dim e As New KeyPressEventArgs(Key)
            CarbonTests.Raise(Options._TextDistance, "OnKeyPress", e)
            Assert.Equal(Not (Char.IsDigit(Key) Or Char.IsControl(Key)), e.Handled)
        Next
    End Sub

    <Fact>
    Public Sub TheOtherOptionsScreenShowsItsPagesAndOkKeepsTheSettings()
        Desktop.Prepare()
        ThemeTests.WriteTheme("Slate")
        NubsSettings.EdgeBottom = True

        Dim Options As New frmConfigure
        Options.Show()
        Assert.True(Options._PanelGeneral.Visible)
        Assert.True(Options._CheckBottom.Checked)
        ' The edge boxes frame the desktop picture.
        Using Shot As New Bitmap(Options._PanelGeneral.Width, Options._PanelGeneral.Height)
            Options._PanelGeneral.DrawToBitmap(Shot, New Rectangle(Point.Empty, Shot.Size))
            Assert.Equal(Global.Nubs.My.Resources.desktop.GetPixel(72, 40), Shot.GetPixel(Options._CheckBottom.Left + Options._CheckBottom.Width \ 2, Options._CheckTop.Bottom + 44))
        End Using
        Assert.Equal(New Object() {"Default", "Slate"}, Options._ListTheme.Items.Cast(Of Object).ToArray())

        CarbonTests.Raise(Options._ThemesButton, "OnClick", EventArgs.Empty)
        Assert.True(Options._PanelThemes.Visible)
        Assert.False(Options._PanelGeneral.Visible)
        Assert.InRange(PreviewNubColor(Options._PanelThemes, Options._LabelPreview.Bottom + 10).GetHue(), 200, 230)

        ' The preview draws the chosen theme, which OK keeps.
        Options._ListTheme.SelectedIndex = 1
        Options._PanelThemes.Refresh()
        Options._CheckBottom.Checked = False
        Options._TextDistance.Text = "12"
        Options.cmdOk.PerformClick()
        Options.Close()
        Assert.False(NubsSettings.EdgeBottom)
        Assert.Equal(12, NubsSettings.NubDistance)
        Assert.Equal("Slate", ActiveTheme.Name)

        ' A plain colour desktop has no wallpaper; a font chosen and then cancelled leaves the
        ' nubs' font usable.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Control Panel\Desktop").SetValue("Wallpaper", "")
        Options = New frmConfigure
        Options.Show()
        Options._ButtonFont.DialogFont = New Font("Tahoma", 9.0!)
        Options.cmdCancel.PerformClick()
        Options.Close()
        Assert.True(ThemeFont.Height > 0)
    End Sub

End Class
