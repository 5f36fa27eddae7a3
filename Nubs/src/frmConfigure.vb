' Runs the settings dialog. Three pages (general, themes and nubs) sit over a panel painted by
' OnPaint, and the three header buttons switch between them. Load copies NubsSettings and a clone
' of the global ActiveTheme into the controls, reads the desktop wallpaper, and fills the
' owner-drawn theme list from the .nub files. The themes page paints a live preview whose nub
' bitmap is cached in _NubImage and rebuilt only when _RefreshNub is set. OK writes the controls
' back to NubsSettings, ThemeFont, ThemeFontColor and ActiveTheme, and closing disposes the
' dialog's own bitmaps, themes and fonts.
Imports Nubs.ThemeToolbox
Imports System.IO
Imports System.Runtime.InteropServices

Public Class frmConfigure

    ''' <summary>
    ''' Each value is a single bit, so several modifiers combine with Or into the fsModifiers
    ''' argument of RegisterHotKey.
    ''' </summary>
    Public Enum HotkeyModifiers As Integer
        MOD_ALT = &H1
        MOD_CONTROL = &H2
        MOD_SHIFT = &H4
        MOD_WIN = &H8
    End Enum

    Const CS_DROPSHADOW As Long = &H20000
    Dim _PanelLocation As Point
    Dim _PanelSize As Size
    ''' <summary>
    ''' When set, the next FormClosing is cancelled and the flag is cleared, so it blocks exactly
    ''' one close.
    ''' </summary>
    Dim _CancelClose As Boolean

    Private Declare Function RegisterHotKey Lib "user32" ( _
                    ByVal hwnd As Integer, _
                    ByVal id As Integer, _
                    ByVal fsModifiers As Integer, _
                    ByVal vk As Integer) As Integer

    Private Declare Function UnregisterHotKey Lib "user32" ( _
                    ByVal hwnd As Integer, _
                    ByVal id As Integer) As Integer


    Dim _WidgetDir As String
    Dim _GeneralIcon As Bitmap
    Dim _ThemesIcon As Bitmap
    Dim _NubsIcon As Bitmap
    Dim _DesktopIcon As Bitmap
    Dim _Wallpaper As Bitmap
    Dim _SampleIcon As Bitmap
    ''' <summary>
    ''' Preview strip on the themes page, in _PanelThemes coordinates; Load sizes it and
    ''' _PanelThemes_Paint draws the wallpaper and nub into it.
    ''' </summary>
    Dim _WallpaperRect As Rectangle
    ''' <summary>
    ''' Kept index-aligned with the items of _ListTheme (default theme at 0), because the paint,
    ''' DrawItem and MeasureItem handlers look themes up by list index.
    ''' </summary>
    Dim _Themes As New ArrayList
    Dim _ThemeListTitleFont, _ThemeListSmallFont As Font
    ''' <summary>
    ''' Starts as a clone of the global ActiveTheme, but the themes paint handler points it at the
    ''' selected entry of _Themes itself, which is why OK clones it again.
    ''' </summary>
    Dim _ActiveTheme As NubTheme
    Dim _Pen As Pen
    Dim _LanguageImages As Hashtable
    ''' <summary>
    ''' Set on close so the list's draw and measure handlers stop touching themes and fonts that
    ''' have been disposed.
    ''' </summary>
    Dim _Closed As Boolean
    Dim _NubImage As Bitmap
    ''' <summary>
    ''' Set by anything that changes the nub's look, and cleared at the end of the themes paint, so
    ''' other repaints reuse the cached _NubImage.
    ''' </summary>
    Dim _RefreshNub As Boolean

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        PaintBackground(e.Graphics, Nothing, Nothing)
        ' The pages are placed one pixel inside this rectangle: for a 500x400 client the panel is
        ' 477x303 at (11,55), and Load gives the pages 475x301 at (12,56).
        PaintPanel(e.Graphics, 11, 55, Me.ClientSize.Width - 15 - 8, Me.ClientSize.Height - 55 - 42)
        Dim p As Pen = New Pen(SystemColors.ControlDarkDark)
        e.Graphics.DrawLine(p, 0, 51, ClientSize.Width, 51)
        p.Dispose()
        p = Nothing

        Dim Text As String = "Nubs Version " & Application.ProductVersion

        ' The version text is drawn twice: a Control-coloured copy one pixel right and down, then
        ' GrayText on top, which gives an embossed look.
        Dim b As SolidBrush = New SolidBrush(SystemColors.Control)
        e.Graphics.DrawString(Text, Font, b, 21, cmdOk.Top + 5)
        b.Dispose()
        b = New SolidBrush(SystemColors.GrayText)
        e.Graphics.DrawString(Text, Font, b, 20, cmdOk.Top + 4)
        b.Dispose()
        b = Nothing
    End Sub

    Private Sub frmConfigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The pages fill the inside of the white panel that OnPaint draws.
        _PanelLocation = New Point(12, 56)
        _PanelSize = New Size(ClientSize.Width - 25, ClientSize.Height - 99)

        _PanelGeneral.Location = _PanelLocation
        _PanelGeneral.Size = _PanelSize

        _PanelGeneral.Visible = True

        _PanelThemes.Location = _PanelLocation
        _PanelThemes.Size = _PanelSize

        _PanelNubs.Location = _PanelLocation
        _PanelNubs.Size = _PanelSize
        _PanelNubs.Visible = False


        _GeneralButton.Text = "General"
        _ThemesButton.Text = "Themes"
        _NubsButton.Text = "Nubs"

        ' All five images come through _GeneralButton.GetResource, whichever button shows them.
        _GeneralIcon = _GeneralButton.GetResource("general.png")
        _ThemesIcon = _GeneralButton.GetResource("themes.png")
        _NubsIcon = _GeneralButton.GetResource("nubs.png")

        _DesktopIcon = _GeneralButton.GetResource("desktop.png")
        _SampleIcon = _GeneralButton.GetResource("sampleicon.png")

        _GeneralButton.Icon = _GeneralIcon
        _ThemesButton.Icon = _ThemesIcon
        _NubsButton.Icon = _NubsIcon

        ' Must run before LoadThemes, which reads _ActiveTheme.Name to choose the list entry to
        ' select.
        LoadInitialNubsSettings()

        ' The bottom check sits 4 px below the desktop icon, because the icon is drawn 4 px under
        ' _CheckTop and the offset here is icon height plus 8.
        _CheckBottom.Top = _CheckTop.Top + _CheckTop.Height + _DesktopIcon.Height + 8
        _CheckBottom.Left = (_PanelGeneral.Width - _CheckBottom.Width) / 2
        _CheckTop.Left = _CheckBottom.Left

        Dim ImagePos As Point
        ImagePos.X = (_PanelGeneral.Width - _DesktopIcon.Width) / 2
        ImagePos.Y = _CheckTop.Top + _CheckTop.Height + 4

        ' The right check keeps a 10 px gap from the icon, and the left check ends flush with the
        ' icon's left edge.
        _CheckRight.Left = ImagePos.X + _DesktopIcon.Width + 10
        _CheckLeft.Left = ImagePos.X - _CheckLeft.Width

        ' Centres the side checks on the icon: a 64 px icon and a 17 px check give 23.5, which VB
        ' rounds to 24 when it stores the Integer.
        Dim VTop As Integer = ImagePos.Y + (_DesktopIcon.Height - _CheckRight.Height) / 2

        _CheckRight.Top = VTop
        _CheckLeft.Top = VTop

        Dim WallpaperStream As FileStream
        Dim k As Microsoft.Win32.RegistryKey
        Dim WallpaperFile As String
        Dim ScaleFactor As Single

        k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Control Panel\Desktop", Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree, Security.AccessControl.RegistryRights.ExecuteKey)
        ' GetValue returns an Object. A missing value gives Nothing, and in VB Nothing compares
        ' equal to "", so it takes the plain colour branch.
        WallpaperFile = k.GetValue("Wallpaper")
        k.Close()

        ' A plain colour desktop has no wallpaper file, and a 210x80 fill in the desktop colour
        ' stands in for it.
        If WallpaperFile = "" Then
            _Wallpaper = New Bitmap(210, 80)
            Dim g As Graphics = Graphics.FromImage(_Wallpaper)
            g.FillRectangle(SystemBrushes.Desktop, 0, 0, 210, 80)
            g.Dispose()

            _WallpaperRect.Width = 210
            _WallpaperRect.Height = 80
        Else
            ' The file is only read, and the image is copied, since GDI+ reads the stream for as
            ' long as the image lives.
            WallpaperStream = New FileStream(WallpaperFile, FileMode.Open, FileAccess.Read)
            Dim StreamImage As Image = System.Drawing.Image.FromStream(WallpaperStream)
            _Wallpaper = New Bitmap(StreamImage)
            StreamImage.Dispose()

            WallpaperStream.Close()
            WallpaperStream = Nothing

            ' The scale would make the whole image 160 px tall, but only its top half is shown at
            ' 80 px. A 1920x1080 wallpaper becomes a 284x80 strip, matching the height of the
            ' 210x80 fallback.
            ScaleFactor = 160.0F / _Wallpaper.Height
            _WallpaperRect.Width = _Wallpaper.Width * ScaleFactor
            _WallpaperRect.Height = _Wallpaper.Height * ScaleFactor / 2
        End If

        ' The strip is centred horizontally and ends 14 px above the bottom of the themes page.
        _WallpaperRect.X = (_PanelThemes.Width - _WallpaperRect.Width) / 2
        _WallpaperRect.Y = _PanelThemes.Height - _WallpaperRect.Height - 14

        ' The label sits 10 px above the strip. The list is shortened so that the row of font and
        ' colour buttons fits with a 10 px gap above and below it.
        _LabelPreview.Top = _WallpaperRect.Y - 10 - _LabelPreview.Height
        _ListTheme.Height = _LabelPreview.Top - _ListTheme.Top - _ButtonFont.Height - 20

        _ButtonFont.Top = _ListTheme.Height + _ListTheme.Top + 10
        _ButtonColorize.Top = _ButtonFont.Top
        _ButtonFontColor.Top = _ButtonFont.Top
        _CheckColorize.Top = _ButtonFont.Top

        ' The button disposes the font it holds when another is chosen, so it gets its own copy.
        _ButtonFont.DialogFont = ThemeFont.Clone
        _ButtonFontColor.DialogColor = ThemeFontColor

        ' LoadThemes selects an entry, which fires SelectedIndexChanged and sets _RefreshNub, so
        ' the first themes paint builds the nub image.
        LoadThemes()
        ' This second call reapplies the settings after LoadThemes and disposes the clone from the
        ' first call, replacing it with a fresh one.
        LoadInitialNubsSettings()

        _ThemeListTitleFont = New Font(_ListTheme.Font, FontStyle.Bold)
        _ThemeListSmallFont = New Font(_ListTheme.Font.FontFamily, _ListTheme.Font.Size - 1, _ListTheme.Font.Style, _ListTheme.Font.Unit)

        _CheckColorize.Checked = NubsSettings.ColorizeNubs

        ' This has the same effect as the CheckedChanged handler: the colour button is usable only
        ' while colourizing is on.
        If NubsSettings.ColorizeNubs Then
            _ButtonColorize.Enabled = True
        Else
            _ButtonColorize.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Creates the theme folder if it is missing and loads each .nub file through LoadTheme,
    ''' skipping files that give Nothing. The themes are sorted by NubTheme's own IComparable
    ''' ordering, and the default theme is then put first in both _Themes and the list, so the
    ''' indexes stay aligned. When several names match the active theme the last one is selected,
    ''' and a match on the default name overrides them all.
    ''' </summary>
    Private Sub LoadThemes()
        Dim ThemeDirInfo As DirectoryInfo = New DirectoryInfo(ThemeToolbox.ThemeDir)

        If Not ThemeDirInfo.Exists Then
            ThemeDirInfo.Create()
        End If

        Dim DefaultTheme As NubTheme = LoadDefaultTheme()
        Dim finfo As FileInfo
        Dim ThemeFiles() As FileInfo = ThemeDirInfo.GetFiles
        Dim Theme, AddedTheme As NubTheme

        For Each finfo In ThemeFiles
            ' ToLower lets ".NUB" or ".Nub" files count as themes too.
            If finfo.Extension.ToLower = ".nub" Then
                Theme = LoadTheme(finfo)
                If Not Theme Is Nothing Then
                    _Themes.Add(Theme)
                End If
            End If
        Next

        _Themes.Sort()

        For Each AddedTheme In _Themes
            _ListTheme.Items.Add(AddedTheme.Name)

            If _ActiveTheme.Name.Equals(AddedTheme.Name) Then
                _ListTheme.SelectedIndex = _ListTheme.Items.Count - 1
            End If
        Next

        ' The insert comes after the sort, so the default theme stays first whatever its name.
        _Themes.Insert(0, DefaultTheme)
        _ListTheme.Items.Insert(0, DefaultTheme.Name)

        If _ActiveTheme.Name.Equals(DefaultTheme.Name) Then
            _ListTheme.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Copies each saved setting into its control. It also replaces _ActiveTheme with a new clone
    ''' of the global ActiveTheme and disposes the one it held before.
    ''' </summary>
    Private Sub LoadInitialNubsSettings()
        _CheckUpdates.Checked = NubsSettings.CheckForUpdates
        _ButtonColorize.DialogColor = NubsSettings.ColorizeColor
        _CheckColorize.Checked = NubsSettings.ColorizeNubs
        _CheckBottom.Checked = NubsSettings.EdgeBottom
        _CheckLeft.Checked = NubsSettings.EdgeLeft
        _CheckRight.Checked = NubsSettings.EdgeRight
        _CheckTop.Checked = NubsSettings.EdgeTop
        _CheckFade.Checked = NubsSettings.FadeWindows
        _CheckHide.Checked = NubsSettings.HideFromTaskbar
        _CheckStartup.Checked = NubsSettings.LoadOnStartup
        _CheckShowWin.Checked = NubsSettings.ShowWindowFocus
        _TextDistance.Text = NubsSettings.NubDistance
        If Not _ActiveTheme Is Nothing Then _ActiveTheme.Dispose()
        _ActiveTheme = ActiveTheme.Clone
    End Sub


    Private Sub frmConfigure_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The close is cancelled and the flag cleared, so the form stays open this once.
        If _CancelClose Then
            e.Cancel = True
            _CancelClose = False
        Else
            ' This is set first so that list redraws during teardown return early, before the
            ' themes and fonts below are disposed.
            _Closed = True

            If Not _NubImage Is Nothing Then
                GC.SuppressFinalize(_NubImage)

                _NubImage.Dispose()
                _NubImage = Nothing
            End If

            GC.SuppressFinalize(_GeneralIcon)

            _GeneralIcon.Dispose()
            _GeneralIcon = Nothing

            GC.SuppressFinalize(_NubsIcon)

            _NubsIcon.Dispose()
            _NubsIcon = Nothing

            GC.SuppressFinalize(_ThemesIcon)

            _ThemesIcon.Dispose()
            _ThemesIcon = Nothing

            GC.SuppressFinalize(_DesktopIcon)

            _DesktopIcon.Dispose()
            _DesktopIcon = Nothing

            GC.SuppressFinalize(_Wallpaper)

            _Wallpaper.Dispose()
            _Wallpaper = Nothing

            GC.SuppressFinalize(_SampleIcon)

            _SampleIcon.Dispose()
            _SampleIcon = Nothing

            Dim t As NubTheme

            For Each t In _Themes
                t.Dispose()
                t = Nothing
            Next

            _ThemeListTitleFont.Dispose()
            _ThemeListSmallFont.Dispose()

            ' Passing -1 for both sizes asks Windows to trim the process working set, releasing
            ' pages once the dialog's images are gone.
            SetProcessWorkingSetSize(Process.GetCurrentProcess.Handle, -1, -1)
        End If
    End Sub

    ''' <summary>
    ''' sender is an Object, so sender.Width is resolved late-bound at run time.
    ''' </summary>
    Private Sub _PanelGeneral_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _PanelGeneral.Paint
        e.Graphics.DrawLine(SystemPens.GrayText, _CheckUpdates.Left, _CheckUpdates.Top + _CheckUpdates.Height + 15, sender.Width - 18, _CheckUpdates.Top + _CheckUpdates.Height + 15)
        ' This position must match ImagePos in Load, or the four edge checks would no longer
        ' surround the icon.
        e.Graphics.DrawImage(_DesktopIcon, CInt((sender.width - _DesktopIcon.Width) / 2), _CheckTop.Top + _CheckTop.Height + 4, _DesktopIcon.Width, _DesktopIcon.Height)

    End Sub

    Private Sub _PanelThemes_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _PanelThemes.Paint
        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        ' The source rectangle is the top half of the wallpaper and the target height was halved
        ' in Load, so the aspect ratio is kept.
        e.Graphics.DrawImage(_Wallpaper, New Rectangle(_WallpaperRect.X, _WallpaperRect.Y, _WallpaperRect.Width, _WallpaperRect.Height), New Rectangle(0, 0, _Wallpaper.Width, _Wallpaper.Height / 2), GraphicsUnit.Pixel)
        e.Graphics.DrawRectangle(SystemPens.GrayText, _WallpaperRect)

        Dim VTop As Integer = _LabelPreview.Top + _LabelPreview.Height / 2
        e.Graphics.DrawLine(SystemPens.GrayText, 15, VTop, sender.Width - 18, VTop)

        ' With nothing selected only the backdrop is drawn, and _RefreshNub stays set for a later
        ' paint.
        If _ListTheme.SelectedItem Is Nothing Then
            Exit Sub
        End If

        _ActiveTheme = _Themes(_ListTheme.SelectedIndex)

        If _RefreshNub Then
            If Not _NubImage Is Nothing Then
                _NubImage.Dispose()
                _NubImage = Nothing
            End If

            ' Works on a copy so that greying and tinting never change the theme's own bitmap,
            ' which the list also draws.
            _NubImage = _ActiveTheme.NubBottom.Clone
        End If

        Dim s As New StringFormat

        Dim X As Integer
        Dim Y As Integer

        ' The nub sits on the strip's bottom edge, centred. With the strip at Y=200 and 80 high
        ' and a 100x40 nub, Y is 240 and X is (stripWidth-100)/2 plus the strip's X.
        Y = _WallpaperRect.Y + _WallpaperRect.Height - _NubImage.Height
        X = (_WallpaperRect.Width - _NubImage.Width) / 2 + _WallpaperRect.X

        ' The tint is applied only on a refresh, so repaints from other causes reuse the already
        ' tinted image instead of tinting it again.
        If (_CheckColorize.Checked And _RefreshNub) Then
            Cursor = Cursors.WaitCursor
            _NubImage = ImageGrayscale(_NubImage)
            _NubImage = ColorizeImage(_NubImage, _ButtonColorize.DialogColor)
            Cursor = Cursors.Arrow
        End If

        e.Graphics.DrawImage(_NubImage, X, Y, _NubImage.Width, _NubImage.Height)
        ' IconBottomPos and TextBottomRect are offsets from the nub's top-left corner, defined by
        ' the theme.
        e.Graphics.DrawImage(_SampleIcon, _ActiveTheme.IconBottomPos.X + X, _ActiveTheme.IconBottomPos.Y + Y, _SampleIcon.Width, _SampleIcon.Height)
        s.Trimming = StringTrimming.EllipsisCharacter
        s.FormatFlags = StringFormatFlags.FitBlackBox

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.TextContrast = 12

        Dim b As New SolidBrush(_ButtonFontColor.DialogColor)

        ' The text is clipped to the theme's rectangle, and an ellipsis marks where a long name is
        ' cut.
        e.Graphics.DrawString(_ActiveTheme.Name, _ButtonFont.DialogFont, b, New Rectangle(_ActiveTheme.TextBottomRect.X + X, _ActiveTheme.TextBottomRect.Y + Y, _ActiveTheme.TextBottomRect.Width, _ActiveTheme.TextBottomRect.Height), s)
        b.Dispose()
        b = Nothing
        s.Dispose()

        _RefreshNub = False
    End Sub


    ''' <summary>
    ''' Each page button shows its own panel and hides the other two, so only one page is visible at
    ''' a time.
    ''' </summary>
    Private Sub _NubsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _NubsButton.Click
        _PanelGeneral.Visible = False


        _PanelThemes.Visible = False
        _PanelNubs.Visible = True
    End Sub

    Private Sub _ThemesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ThemesButton.Click
        _PanelGeneral.Visible = False
        _PanelNubs.Visible = False
        _PanelThemes.Visible = True
    End Sub

    Private Sub _GeneralButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _GeneralButton.Click
        _PanelThemes.Visible = False
        _PanelNubs.Visible = False

        _PanelGeneral.Visible = True
    End Sub

    ''' <summary>
    ''' Owner-draws one row: the bold name with the version to its right, the nub thumbnail below,
    ''' and the author and optional date beside the thumbnail. The row's theme is found by e.Index
    ''' in _Themes.
    ''' </summary>
    Private Sub _ListTheme_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles _ListTheme.DrawItem
        If _Closed Then
            Exit Sub
        End If

        Dim Theme As NubTheme = CType(_Themes(e.Index), NubTheme)


        If Theme Is Nothing Then Exit Sub

        Dim b As SolidBrush = New SolidBrush(e.ForeColor)
        Dim NameSize As SizeF = e.Graphics.MeasureString(Theme.Name, _ThemeListTitleFont)
        ' The small-font height of the name is used only as the line step that puts the date under
        ' the author.
        Dim SmallSize As SizeF = e.Graphics.MeasureString(Theme.Name, _ThemeListSmallFont)

        e.DrawBackground()

        e.Graphics.DrawString(Theme.Name, _ThemeListTitleFont, b, e.Bounds.X + 4, e.Bounds.Y + 4)
        e.Graphics.DrawString("v " + Theme.Version, _ThemeListSmallFont, b, e.Bounds.X + 4 + NameSize.Width + 10, e.Bounds.Y + 4)
        e.Graphics.DrawString(Theme.Author, _ThemeListSmallFont, b, e.Bounds.X + 4 + Theme.NubBottom.Width + 10, e.Bounds.Y + 4 + NameSize.Height + 3)

        ' CDate(Nothing) is the default Date value, so themes with no date added get no date line.
        If Theme.DateAdded <> CDate(Nothing) Then
            e.Graphics.DrawString(Theme.DateAdded, _ThemeListSmallFont, b, e.Bounds.X + 4 + Theme.NubBottom.Width + 10, e.Bounds.Y + 4 + NameSize.Height + SmallSize.Height + 3)
        End If

        e.Graphics.DrawImage(Theme.NubBottom, e.Bounds.X + 4, e.Bounds.Y + 4 + NameSize.Height + 3, Theme.NubBottom.Width, Theme.NubBottom.Height)

        ' A focus rectangle is drawn only on a focused row that is not selected.
        If (e.State And DrawItemState.Selected) = 0 Then
            If (e.State And DrawItemState.Focus) <> 0 Then
                e.DrawFocusRectangle()
            End If
        End If
        b.Dispose()
        b = Nothing
    End Sub

    ''' <summary>
    ''' Row height is the name height in the list font plus 4, plus the nub height (30 when the
    ''' theme has none), plus 8. A 13 px name and a 40 px nub give 65.
    ''' </summary>
    Private Sub _ListTheme_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles _ListTheme.MeasureItem

        If _Closed Then
            Exit Sub
        End If

        Dim Theme As NubTheme = CType(_Themes(e.Index), NubTheme)

        If Theme Is Nothing Then Exit Sub

        Dim NameSize As SizeF = e.Graphics.MeasureString(Theme.Name, _ListTheme.Font)
        Dim Sizes As SizeF = SizeF.Empty

        If Theme.DateAdded <> CDate(Nothing) Then
            Sizes = e.Graphics.MeasureString(Theme.DateAdded.ToString, _ListTheme.Font)
        End If

        If Theme.NubBottom Is Nothing Then
            e.ItemHeight = NameSize.Height + 4 + 30 + 8
        Else
            e.ItemHeight = NameSize.Height + 4 + Theme.NubBottom.Height + 8
        End If

    End Sub

    ''' <summary>
    ''' A new selection means a different nub bitmap, so the cache is rebuilt on the next paint.
    ''' </summary>
    Private Sub _ListTheme_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ListTheme.SelectedIndexChanged
        _RefreshNub = True
        _PanelThemes.Invalidate()
    End Sub


    ''' <summary>
    ''' The tint is part of the cached image, so switching colourizing on or off needs a rebuild.
    ''' </summary>
    Private Sub _CheckColorize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _CheckColorize.CheckedChanged
        _ButtonColorize.Enabled = _CheckColorize.Checked
        _RefreshNub = True
        _PanelThemes.Invalidate()
    End Sub

    ''' <summary>
    ''' Vector fonts are excluded. A new font only needs a repaint, because the name text is drawn
    ''' fresh on each paint and is not part of the cached image.
    ''' </summary>
    Private Sub _ButtonFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonFont.Click
        Dim fd As New FontDialog()

        fd.Font = _ButtonFont.DialogFont
        fd.AllowVectorFonts = False
        fd.AllowScriptChange = True

        If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            _ButtonFont.DialogFont = fd.Font.Clone
            _PanelThemes.Invalidate()
        End If

        fd.Dispose()
        fd = Nothing
    End Sub

    ''' <summary>
    ''' The chosen colour is part of the cached nub image, so _RefreshNub must be set for the
    ''' preview to change.
    ''' </summary>
    Private Sub _ButtonColorize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonColorize.Click
        Dim cd As Carbon.CarbonColorDialog

        cd = New Carbon.CarbonColorDialog
        cd.Color = _ButtonColorize.DialogColor
        If cd.ShowDialog = DialogResult.OK Then
            _ButtonColorize.DialogColor = cd.Color
            _RefreshNub = True
            _PanelThemes.Invalidate()
        End If
        cd.Dispose()
        cd = Nothing
    End Sub


    ''' <summary>
    ''' The startup shortcut is touched only when the checkbox differs from the saved setting.
    ''' Unchecking deletes Nubs.lnk from the user's Startup folder if it exists, and checking writes
    ''' a shortcut to the running executable. Every setting is then written back, and the chosen
    ''' theme is cloned into the global ActiveTheme.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If _CheckStartup.Checked <> NubsSettings.LoadOnStartup Then
            Dim sp As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)

            If Not _CheckStartup.Checked Then
                Dim finfo As New FileInfo(sp + "\" + "Nubs.lnk")

                If finfo.Exists Then
                    finfo.Delete()
                End If

                finfo = Nothing
            Else
                Dim sl As New ShellLink.ShellShortcut(sp + "\" + "Nubs.lnk")

                sl.Path = Application.ExecutablePath
                sl.WorkingDirectory = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
                sl.Arguments = String.Empty
                sl.Description = "Nubs"
                sl.IconPath = Application.ExecutablePath
                sl.IconIndex = 0
                sl.WindowStyle = ProcessWindowStyle.Normal
                sl.Save()

                sl.Dispose()
                sl = Nothing

            End If
        End If

        NubsSettings.CheckForUpdates = _CheckUpdates.Checked
        NubsSettings.ColorizeColor = _ButtonColorize.DialogColor
        NubsSettings.ColorizeNubs = _CheckColorize.Checked
        NubsSettings.EdgeBottom = _CheckBottom.Checked
        NubsSettings.EdgeLeft = _CheckLeft.Checked
        NubsSettings.EdgeRight = _CheckRight.Checked
        NubsSettings.EdgeTop = _CheckTop.Checked
        NubsSettings.FadeWindows = _CheckFade.Checked
        NubsSettings.HideFromTaskbar = _CheckHide.Checked
        NubsSettings.LoadOnStartup = _CheckStartup.Checked
        NubsSettings.ShowWindowFocus = _CheckShowWin.Checked
        ' A non-numeric entry, such as pasted text, keeps the distance that was saved before.
        If IsNumeric(_TextDistance.Text) Then
            NubsSettings.NubDistance = _TextDistance.Text
        End If

        ThemeFont.Dispose()
        ' Builds a new Font instead of sharing the button's, so ThemeFont lives on after the
        ' dialog and its controls release theirs.
        ThemeFont = New Font(_ButtonFont.DialogFont, _ButtonFont.DialogFont.Style)

        ThemeFontColor = _ButtonFontColor.DialogColor

        If Not _ActiveTheme Is Nothing Then
            ' _ActiveTheme belongs to _Themes, which is disposed when the dialog closes, so the
            ' global gets its own clone.
            ActiveTheme.Dispose()
            ActiveTheme = Nothing

            ActiveTheme = _ActiveTheme.Clone

            If NubsSettings.ColorizeNubs Then
                Cursor = Cursors.WaitCursor

                ' All four edge images go through the same grey-then-tint steps as the preview,
                ' using the colour just saved.
                ActiveTheme.NubBottom = ImageGrayscale(ActiveTheme.NubBottom)
                ActiveTheme.NubBottom = ColorizeImage(ActiveTheme.NubBottom, NubsSettings.ColorizeColor)

                ActiveTheme.NubLeft = ImageGrayscale(ActiveTheme.NubLeft)
                ActiveTheme.NubLeft = ColorizeImage(ActiveTheme.NubLeft, NubsSettings.ColorizeColor)

                ActiveTheme.NubRight = ImageGrayscale(ActiveTheme.NubRight)
                ActiveTheme.NubRight = ColorizeImage(ActiveTheme.NubRight, NubsSettings.ColorizeColor)

                ActiveTheme.NubTop = ImageGrayscale(ActiveTheme.NubTop)
                ActiveTheme.NubTop = ColorizeImage(ActiveTheme.NubTop, NubsSettings.ColorizeColor)

                Cursor = Cursors.Arrow
            End If
        End If

        ' Setting DialogResult on a modal form closes it, which runs frmConfigure_Closing.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Nothing is written back. The closing handler still frees the dialog's local copies.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub _ButtonFontColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonFontColor.Click
        Dim cd As Carbon.CarbonColorDialog

        cd = New Carbon.CarbonColorDialog
        cd.Color = _ButtonFontColor.DialogColor
        If cd.ShowDialog = DialogResult.OK Then
            _ButtonFontColor.DialogColor = cd.Color
            _RefreshNub = True
            _PanelThemes.Invalidate()
        End If
        cd.Dispose()
        cd = Nothing
    End Sub

    ''' <summary>
    ''' Only digits and control keys such as Backspace get through. The second rule blocks typing
    ''' once there are two characters after a '.' and the caret is at or just before the end: for
    ''' "12.34" the dot is at 2, 2+3=5 is the length, and caret positions 4 and 5 are blocked.
    ''' </summary>
    Private Sub _TextDistance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _TextDistance.KeyPress
        Dim txt As TextBox = CType(sender, TextBox)

        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then e.Handled = True
        If ((txt.SelectionStart > (txt.Text.Length - 2)) And (txt.Text.IndexOf(".") >= 0) And (txt.Text.IndexOf(".") + 3 = txt.Text.Length)) Then e.Handled = True
    End Sub

    Private Sub _TextDistance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
