' Runs the options dialog. The constructor registers three pages (General, Nubs, Nub Themes) with
' the dialog base. Load fills the controls from the shared NubsSettings and a clone of the current
' theme. The themes page paints a live preview of the selected theme's bottom nub over the top
' half of the user's wallpaper. Every preview change sets _RefreshNub and invalidates the page, so
' the cached nub image is rebuilt once per change. On OK, ResultOk writes the controls back before
' FormClosing disposes the bitmaps, fonts and loaded themes. _Closed then keeps the paint and
' list-drawing handlers away from those released objects.
Option Explicit On

Imports System.IO
Imports Microsoft.Win32
Imports Shellscape.Builder
Imports Nubs.ShellLink

''' <summary>
''' This Form is used to display the Nubs options screen.
''' </summary>
''' <remarks></remarks>
Partial Public Class _Config
	
#Region "Variable Declaration"

#Region "Types"
	''' <summary>
	''' Bit flags that can be combined with Or; for example MOD_CONTROL Or MOD_SHIFT gives 6.
	''' </summary>
	Enum HotkeyModifiers
		MOD_ALT = 1
		MOD_CONTROL = 2
		MOD_SHIFT = 4
		MOD_WIN = 8
	End Enum

#End Region

#Region "Winapi Functions"
	''' <summary>
	''' Win32 hotkey calls that take the window handle as an Integer; a nonzero return means
	''' success.
	''' </summary>
	Private Declare Function RegisterHotKey Lib "user32" ( _
	ByVal hWnd As Integer, _
	ByVal id As Integer, _
	ByVal fsModifiers As Integer, _
	ByVal vk As Integer) _
	As Integer

	Private Declare Function UnregisterHotKey Lib "user32" ( _
	ByVal hWnd As Integer, _
	ByVal id As Integer) _
	As Integer

#End Region
	
	'Misc screenwide variables
	Dim _ActiveTheme As NubTheme
	''' <summary>
	''' Desktop picture drawn between the four edge check boxes on the General page.
	''' </summary>
	Dim _DesktopIcon As Bitmap
	''' <summary>
	''' Private copy of the desktop wallpaper, or a plain 210x80 fill when no wallpaper is set.
	''' </summary>
	Dim _Wallpaper As Bitmap
	Dim _SampleIcon As Bitmap
	''' <summary>
	''' Cached preview nub. It is rebuilt only when _RefreshNub is set, and stays Nothing until the
	''' themes page first paints with a refresh pending.
	''' </summary>
	Dim _NubImage As Bitmap
	''' <summary>
	''' Destination frame for the wallpaper preview. Its Y is recomputed at every paint.
	''' </summary>
	Dim _WallpaperRect As Rectangle
	''' <summary>
	''' Loaded themes kept parallel to _ListTheme.Items, so list index i maps to _Themes(i), with
	''' the default theme at index 0.
	''' </summary>
	Dim _Themes As New ArrayList
	Dim _ThemeListTitleFont As Font
	Dim _ThemeListSmallFont As Font

	'Main screen variables
	Dim _RefreshNub As Boolean
	''' <summary>
	''' Set as the first step of closing, so handlers that run after the disposals draw nothing.
	''' </summary>
	Dim _Closed As Boolean

#End Region	

	Public Sub New()
		'Initialize Form
		InitializeComponent()

		Me.Icon = My.Resources.NubsTray

		AddTrayLabel("About Nubs", "aboutnubs")

		' Each page pairs a title and an icon with the panel that holds its controls.
		Dim General As New ConfigDialog.ConfigPage("General", My.Resources.NubsGeneral, _PageGeneral)
		Dim Nubs As New ConfigDialog.ConfigPage("Nubs", My.Resources.NubsTray.ToBitmap, _PageNubs)
		Dim Themes As New ConfigDialog.ConfigPage("Nub Themes", My.Resources.NubsThemes.ToBitmap, _PageThemes)

		AddPage(General)
		AddPage(Nubs)
		AddPage(Themes)

		' The colour and font buttons take the themes page background so they blend into it.
		_ButtonFontColor.BackColor = _PageThemes.BackColor
		_ButtonThemeFont.BackColor = _PageThemes.BackColor
		_ButtonColorizeTheme.BackColor = _PageThemes.BackColor
	End Sub

#Region "Main form events"
	Private Sub _Config_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Set before anything is disposed, so a repaint triggered during the rest of closing sees
		' it.
		_Closed = True

		' Edits are saved only when the dialog closes with OK; any other close discards them.
		If DialogResult = Windows.Forms.DialogResult.OK Then
			ResultOk()
		End If

		' _NubImage is the only bitmap that may never have been created, so it alone is
		' null-checked.
		If (_NubImage IsNot Nothing) Then
			GC.SuppressFinalize(_NubImage)
			_NubImage.Dispose()
			_NubImage = Nothing
		End If

		GC.SuppressFinalize(_DesktopIcon)
		_DesktopIcon.Dispose()
		_DesktopIcon = Nothing

		GC.SuppressFinalize(_Wallpaper)
		_Wallpaper.Dispose()
		_Wallpaper = Nothing

		GC.SuppressFinalize(_SampleIcon)
		_SampleIcon.Dispose()
		_SampleIcon = Nothing

		' Disposes every loaded theme, including the default theme at index 0.
		For Each Th As NubTheme In _Themes
			Th.Dispose()
			Th = Nothing
		Next

		_ThemeListTitleFont.Dispose()
		_ThemeListSmallFont.Dispose()

		' Passing -1 for both sizes is the Win32 request to trim the process working set, giving
		' back memory freed by the disposals above.
		SetProcessWorkingSetSize(Process.GetCurrentProcess.Handle, -1, -1)
	End Sub

	Private Sub _Config_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
		_ButtonFontColor.Text = "Font Color"
		_ButtonColorizeTheme.Text = "Tint Color"

		' Also clones the global theme into _ActiveTheme, which LoadThemes needs to pick the
		' initial selection.
		LoadInitialNubsSettings()

		_DesktopIcon = My.Resources.desktop
		_SampleIcon = My.Resources.sampleicon

		' The top and bottom boxes sit above and below the desktop picture, and the left and right
		' boxes sit beside it, centred vertically. For example, a 60 px picture and a 17 px box
		' give c = p.Y + 21.5, which CInt rounds to p.Y + 22.
		_CheckBottom.Top = _CheckTop.Top + _CheckTop.Height + _DesktopIcon.Height + 8
		_CheckBottom.Left = CInt((_PageGeneral.Width - _CheckBottom.Width) / 2)
		_CheckTop.Left = _CheckBottom.Left

		Dim p As Point
		Dim c As Integer

		With p
			.X = CInt((_PageGeneral.Width - _DesktopIcon.Width) / 2)
			.Y = _CheckTop.Top + _CheckTop.Height + 4

			_CheckRight.Left = p.X + _DesktopIcon.Width + 10
			_CheckLeft.Left = p.X - _CheckLeft.Width
			c = CInt(p.Y + (_DesktopIcon.Height - _CheckRight.Height) / 2)
			_CheckRight.Top = c
			_CheckLeft.Top = c
		End With

		' The Wallpaper value under this key holds the path of the current desktop wallpaper; the
		' key is opened read-only.
		Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop", _
		RegistryKeyPermissionCheck.ReadSubTree, Security.AccessControl.RegistryRights.ExecuteKey)

		Dim sWallpaper As String = CStr(Reg.GetValue("Wallpaper"))
		Reg.Close()

		' With no wallpaper set, the preview frame is filled with the system desktop colour at the
		' fallback size.
		If (sWallpaper Is Nothing) OrElse (sWallpaper.Equals(String.Empty)) Then
			_Wallpaper = New Bitmap(210, 80)
			With Graphics.FromImage(_Wallpaper)
				.FillRectangle(SystemBrushes.Desktop, (New RectangleF(0, 0, 210, 80)))
				.Dispose()
			End With

			_WallpaperRect.Width = 210
			_WallpaperRect.Height = 80
		Else
			Dim fs As New FileStream(sWallpaper, FileMode.Open, FileAccess.Read)
			' GDI+ reads the stream for as long as the image lives, so a copy is kept instead.
			Dim img As Image = Image.FromStream(fs)
			_Wallpaper = New Bitmap(img)
			img.Dispose()
			fs.Close()
			fs = Nothing

			' Scale to 160 px high, then halve, because only the top half of the wallpaper is
			' drawn in _PanelThemes_Paint. For example, 1920x1080 gives a factor of about 0.148 and a 284x80
			' frame, the same height as the 210x80 fallback.
			Dim dblScaleFactor As Single = 160 / CSng(_Wallpaper.Height)
			_WallpaperRect.Width = CInt(_Wallpaper.Width * dblScaleFactor)
			_WallpaperRect.Height = CInt(_Wallpaper.Height * dblScaleFactor / 2)
		End If

		' Centres the frame horizontally. The Y set here is replaced in the paint handler by a
		' position under _LabelPreview.
		_WallpaperRect.X = CInt((_PageThemes.Width - _WallpaperRect.Width) / 2)
		_WallpaperRect.Y = _PageThemes.Height - _WallpaperRect.Height - 14

		' The font and font-colour buttons start from the saved theme font and colour.
		_ButtonThemeFont.SelectedFont = ThemeFont
		_ButtonFontColor.Color = ThemeFontColor

		LoadThemes()


		' Reloads the controls and re-clones the global theme, disposing the clone taken earlier.
		LoadInitialNubsSettings()
		' Bold font for theme titles and a one-unit-smaller font for the version, author and date
		' rows of the owner-drawn list.
		_ThemeListTitleFont = New Font(_ListTheme.Font, FontStyle.Bold)
		_ThemeListSmallFont = New Font(_ListTheme.Font.FontFamily, _ListTheme.Font.Size - 1, _ListTheme.Font.Style, _ListTheme.Font.Unit)

		_CheckColorize.Checked = NubsSettings.ColorizeNubs
		If NubsSettings.ColorizeNubs Then
			_ButtonColorizeTheme.Enabled = True
		Else
			_ButtonColorizeTheme.Enabled = False
		End If
	End Sub

	''' <summary>
	''' ID is the key given to AddTrayLabel; "aboutnubs" opens the about box modally.
	''' </summary>
	Private Sub _Config_TrayLabelClick(ByVal ID As String) Handles Me.TrayLabelClick
		Select Case ID
			Case "aboutnubs" : frmAbout.ShowDialog()
			Case "checkforupdates"
		End Select
	End Sub

	''' <summary>
	''' Copies each saved setting into its control. The theme is cloned so preview changes do not
	''' touch the global theme until OK; the previous clone is disposed first.
	''' </summary>
	Private Sub LoadInitialNubsSettings()
		_CheckUpdates.Checked = NubsSettings.CheckForUpdates
		_ButtonColorizeTheme.Color = NubsSettings.ColorizeColor
		_CheckColorize.Checked = NubsSettings.ColorizeNubs
		_CheckBottom.Checked = NubsSettings.EdgeBottom
		_CheckLeft.Checked = NubsSettings.EdgeLeft
		_CheckRight.Checked = NubsSettings.EdgeRight
		_CheckTop.Checked = NubsSettings.EdgeTop
		_CheckFade.Checked = NubsSettings.FadeWindows
		_CheckHide.Checked = NubsSettings.HideFromTaskbar
		_CheckStartup.Checked = NubsSettings.LoadOnStartup
		_CheckShowWin.Checked = NubsSettings.ShowWindowFocus
		_CheckHideIcon.Checked = NubsSettings.HideNubIcon
		_TextDistance.Text = CStr(NubsSettings.NubDistance)

		If (_ActiveTheme IsNot Nothing) Then _ActiveTheme.Dispose()
		_ActiveTheme = ActiveTheme.Clone()
	End Sub

	''' <summary>
	''' Creates the theme folder if it is missing, then loads every file whose extension matches
	''' ".nub" in any letter case. Files for which LoadTheme returns Nothing are skipped.
	''' ArrayList.Sort orders the rest through NubTheme's own comparison.
	''' </summary>
	Private Sub LoadThemes()
		Dim ThemeDir As New DirectoryInfo(ThemeToolbox.ThemeDir)
		If ThemeDir.Exists = False Then ThemeDir.Create()

		Dim DefaultTheme As NubTheme = ThemeToolbox.LoadDefaultTheme()
		Dim Th As NubTheme

		For Each ThemeFile In ThemeDir.GetFiles
			If (ThemeFile.Extension.ToLower = ".nub") Then
				Th = ThemeToolbox.LoadTheme(ThemeFile)
				If Th IsNot Nothing Then _Themes.Add(Th)
			End If
		Next
		_Themes.Sort()

		For Each Th In _Themes
			_ListTheme.Items.Add(Th.Name)
			' The item whose name matches the working theme is selected, which raises
			' SelectedIndexChanged and flags a preview rebuild.
			If (_ActiveTheme.Name.Equals(Th.Name)) Then _ListTheme.SelectedIndex = _ListTheme.Items.Count - 1
		Next

		' The default theme goes in after sorting so it stays first. It is inserted into both
		' collections so the indices stay aligned.
		_Themes.Insert(0, DefaultTheme)
		_ListTheme.Items.Insert(0, DefaultTheme.Name)
		If _ActiveTheme.Name.Equals(DefaultTheme.Name) Then _ListTheme.SelectedIndex = 0
	End Sub

	Private Sub _PanelGeneral_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _PageGeneral.Paint
		If _Closed Then Exit Sub

		' Separator 15 px below the updates check box, ending 18 px from the page's right edge.
		e.Graphics.DrawLine(SystemPens.GrayText, _
	 _CheckUpdates.Left, (_CheckUpdates.Top + _CheckUpdates.Height + 15), _
	 sender.Width - 18, (_CheckUpdates.Top + _CheckUpdates.Height + 15))

		' Drawn at the same spot that Load computed when it laid out the edge check boxes around
		' the picture.
		e.Graphics.DrawImage(_DesktopIcon, (_CheckLeft.Left + _CheckLeft.Width), (_CheckTop.Top + _CheckTop.Height + 4), _DesktopIcon.Width, _DesktopIcon.Height)
	End Sub

	Private Sub _PanelThemes_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _PageThemes.Paint
		Dim y As Integer
		' Recomputed at every paint so the frame follows _LabelPreview after the page is resized.
		_WallpaperRect.Y = _LabelPreview.Bottom + 4

		e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
		e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

		' The source rectangle is the top half of the wallpaper, scaled into the frame sized in
		' Load.
		e.Graphics.DrawImage(
	  _Wallpaper, _
	  (New Rectangle(_WallpaperRect.X, _WallpaperRect.Y, _WallpaperRect.Width, _WallpaperRect.Height)), _
	  (New Rectangle(0, 0, _Wallpaper.Width, CInt(_Wallpaper.Height / 2))), _
	  GraphicsUnit.Pixel _
	  )
		e.Graphics.DrawRectangle(SystemPens.GrayText, _WallpaperRect)

		y = CInt(_LabelPreview.Top + (_LabelPreview.Height / 2))
		e.Graphics.DrawLine(SystemPens.GrayText, 15, y, sender.Width - 18, y)

		If (_ListTheme.SelectedItem Is Nothing) Then Exit Sub
		' The working theme becomes the selected entry of _Themes; ResultOk clones it on OK.
		_ActiveTheme = CType(_Themes(_ListTheme.SelectedIndex), NubTheme)

		' Only a flagged paint replaces the cached image; plain repaints reuse it and skip the
		' grayscale and tint work.
		If _RefreshNub Then
			If (_NubImage IsNot Nothing) Then
				_NubImage.Dispose()
				_NubImage = Nothing
			End If
			_NubImage = CType(_ActiveTheme.NubBottom.Clone, Bitmap)
		End If

		Dim strf As New StringFormat
		Dim x As Integer
		' The nub is bottom-aligned in the frame and centred across it. For example, a frame at X
		' 50 that is 284 wide and a 100 px nub give x = 92 + 50 = 142.
		y = _WallpaperRect.Y + _WallpaperRect.Height - _NubImage.Height
		x = CInt((_WallpaperRect.Width - _NubImage.Width) / 2) + _WallpaperRect.X

		' The tint is applied only to a freshly cloned image, so the cached image is never tinted
		' twice.
		If _CheckColorize.Checked And _RefreshNub Then
			Me.Cursor = Cursors.WaitCursor
			_NubImage = CType(ImageGrayscale(_NubImage), Bitmap)
			_NubImage = ColorizeImage(_NubImage, _ButtonColorizeTheme.Color)
			Me.Cursor = Cursors.Arrow
		End If

		e.Graphics.DrawImage(
			_NubImage, _
			x, y, _NubImage.Width, _NubImage.Height)

		' The sample icon and the theme name are placed with the theme's own offsets, measured
		' from the nub's top-left corner.
		e.Graphics.DrawImage(
			_SampleIcon, _
			_ActiveTheme.IconBottomPos.X + x, _ActiveTheme.IconBottomPos.Y + y, _SampleIcon.Width, _SampleIcon.Height)

		' Names too long for the theme's text rectangle are cut with an ellipsis.
		strf.Trimming = StringTrimming.EllipsisCharacter
		strf.FormatFlags = StringFormatFlags.FitBlackBox

		e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
		e.Graphics.TextContrast = 12

		Dim sb As New SolidBrush(_ButtonFontColor.Color)
		e.Graphics.DrawString(
			_ActiveTheme.Name, _ButtonThemeFont.SelectedFont, sb, _
			(New Rectangle(_ActiveTheme.TextBottomRect.X + x, _ActiveTheme.TextBottomRect.Y + y, _ActiveTheme.TextBottomRect.Width, _ActiveTheme.TextBottomRect.Height)), _
			strf)

		sb.Dispose()
		sb = Nothing
		strf.Dispose()

		' Cleared so later repaints reuse the image until another change sets the flag.
		_RefreshNub = False
	End Sub

	Private Sub _PageThemes_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _PageThemes.Resize
		' The list takes the height left after the buttons, the preview label, a 6 px gap and 100
		' px reserved for the preview. The buttons and label are stacked below it with 6 px gaps.
		_ListTheme.Height = _PageThemes.Height - _ListTheme.Top - _PanelButtons.Height - 6 - _LabelPreview.Height - 100
		_PanelButtons.Top = _ListTheme.Bottom + 6
		_LabelPreview.Top = _PanelButtons.Bottom + 6
	End Sub

	Private Sub _ListTheme_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ListTheme.SelectedIndexChanged
		_RefreshNub = True
		_PageThemes.Invalidate()
	End Sub

	Private Sub _TextDistance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _TextDistance.KeyPress
		With CType(sender, TextBox)
			' Only digits and control keys such as Backspace reach the box.
			If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then e.Handled = True
			If (.SelectionStart > .Text.Length - 2) And (.Text.IndexOf(".") >= 0) And (.Text.IndexOf(".") + 3 = .Text.Length) Then
				e.Handled = True
			End If
		End With
	End Sub

#End Region

	''' <summary>
	''' The startup shortcut is touched only when the startup choice changed. Unchecking deletes
	''' Nubs.lnk from the user's Startup folder if it is present. Checking writes a shortcut to this
	''' executable with its folder as the working directory and its first icon.
	''' </summary>
	Private Sub ResultOk()
		If _CheckStartup.Checked <> NubsSettings.LoadOnStartup Then
			Dim StartupPath As String
			StartupPath = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
			If Not _CheckStartup.Checked Then
				With New FileInfo(StartupPath & "\Nubs.lnk")
					If .Exists = True Then .Delete()
				End With
			Else
				With New ShellShortcut(StartupPath & "\Nubs.lnk")
					.Path = Application.ExecutablePath
					.WorkingDirectory = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
					.Arguments = String.Empty
					.Description = "Nubs"
					.IconPath = Application.ExecutablePath
					.IconIndex = 0
					.WindowStyle = ProcessWindowStyle.Normal
					.Save()
					.Dispose()
				End With
			End If
		End If

		NubsSettings.CheckForUpdates = _CheckUpdates.Checked
		NubsSettings.ColorizeColor = _ButtonColorizeTheme.Color
		NubsSettings.ColorizeNubs = _CheckColorize.Checked
		NubsSettings.EdgeBottom = _CheckBottom.Checked
		NubsSettings.EdgeLeft = _CheckLeft.Checked
		NubsSettings.EdgeRight = _CheckRight.Checked
		NubsSettings.EdgeTop = _CheckTop.Checked
		NubsSettings.FadeWindows = _CheckFade.Checked
		NubsSettings.HideFromTaskbar = _CheckHide.Checked
		NubsSettings.LoadOnStartup = _CheckStartup.Checked
		NubsSettings.ShowWindowFocus = _CheckShowWin.Checked
		NubsSettings.HideNubIcon = _CheckHideIcon.Checked
		' An emptied box leaves the previous distance in place.
		If IsNumeric(_TextDistance.Text) Then NubsSettings.NubDistance = CInt(_TextDistance.Text)
		' The setting gets its own Font instead of the button's instance. The old font is released
		' only after that, since the button may still hold it.
		Dim OldFont As Font = ThemeFont
		ThemeFont = New Font(_ButtonThemeFont.SelectedFont, _ButtonThemeFont.SelectedFont.Style)
		OldFont.Dispose()
		ThemeFontColor = _ButtonFontColor.Color

		' The global theme gets its own clone, because the list entry _ActiveTheme refers to is
		' disposed with _Themes right after ResultOk in FormClosing.
		If (_ActiveTheme IsNot Nothing) Then
			ActiveTheme.Dispose()
			ActiveTheme = Nothing
			ActiveTheme = _ActiveTheme.Clone()

			' Each edge is converted to grayscale and then tinted, the same two steps the preview
			' uses in _PanelThemes_Paint, so the saved nubs match what was shown.
			If NubsSettings.ColorizeNubs Then
				Me.Cursor = Cursors.WaitCursor

				ActiveTheme.NubBottom = CType(ImageGrayscale(ActiveTheme.NubBottom), Bitmap)
				ActiveTheme.NubBottom = ColorizeImage(ActiveTheme.NubBottom, NubsSettings.ColorizeColor)

				ActiveTheme.NubLeft = CType(ImageGrayscale(ActiveTheme.NubLeft), Bitmap)
				ActiveTheme.NubLeft = ColorizeImage(ActiveTheme.NubLeft, NubsSettings.ColorizeColor)

				ActiveTheme.NubRight = CType(ImageGrayscale(ActiveTheme.NubRight), Bitmap)
				ActiveTheme.NubRight = ColorizeImage(ActiveTheme.NubRight, NubsSettings.ColorizeColor)

				ActiveTheme.NubTop = CType(ImageGrayscale(ActiveTheme.NubTop), Bitmap)
				ActiveTheme.NubTop = ColorizeImage(ActiveTheme.NubTop, NubsSettings.ColorizeColor)

				Me.Cursor = Cursors.Arrow
			End If
		End If
	End Sub

	Private Sub _CheckColorize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _CheckColorize.CheckedChanged
		' The tint button follows the check box. A rebuild is forced because tinting happens only
		' while the cached image is being rebuilt.
		_ButtonColorizeTheme.Enabled = _CheckColorize.Checked
		_RefreshNub = True
		_PageThemes.Invalidate()
	End Sub

	Private Sub _ListTheme_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles _ListTheme.DrawItem
		If _Closed Then Exit Sub

		' e.Index is used directly on _Themes, which relies on the list items and _Themes staying
		' in the same order.
		Dim Th As NubTheme = CType(_Themes(e.Index), NubTheme)

		If (Th Is Nothing) Then Exit Sub

		Dim sb As New SolidBrush(e.ForeColor)
		Dim sizTitle As SizeF = e.Graphics.MeasureString(Th.Name, _ThemeListTitleFont)
		' Only the height of this measurement is used, as the row height that puts the date under
		' the author line.
		Dim sizDate As SizeF = e.Graphics.MeasureString(Th.Name, _ThemeListSmallFont)

		e.DrawBackground()

		e.Graphics.DrawString(Th.Name, _ThemeListTitleFont, sb, e.Bounds.X + 4, e.Bounds.Y + 4)
		e.Graphics.DrawString("v " & Th.Version, _ThemeListSmallFont, sb, e.Bounds.X + 4 + sizTitle.Width + 10, e.Bounds.Y + 4)
		' The author and date sit to the right of the nub thumbnail, which is drawn under the
		' title below.
		e.Graphics.DrawString(Th.Author, _ThemeListSmallFont, sb, e.Bounds.X + 4 + Th.NubBottom.Width + 10, e.Bounds.Y + 4 + sizTitle.Height + 3)

		' Comparing with Nothing tests against the date type's default, so a theme without a date
		' gets no date row.
		If Th.DateAdded <> Nothing Then
			e.Graphics.DrawString(CStr(Th.DateAdded), _ThemeListSmallFont, sb, e.Bounds.X + 4 + Th.NubBottom.Width + 10, e.Bounds.Y + 4 + sizTitle.Height + sizDate.Height + 3)
		End If

		e.Graphics.DrawImage(Th.NubBottom, e.Bounds.X + 4, e.Bounds.Y + 4 + sizTitle.Height + 3, Th.NubBottom.Width, Th.NubBottom.Height)

		' A focus rectangle is drawn only for an item that has focus but is not selected.
		If ((e.State And DrawItemState.Selected) = 0) AndAlso ((e.State And DrawItemState.Focus) <> 0) Then e.DrawFocusRectangle()

		sb.Dispose()
		sb = Nothing
	End Sub

	''' <summary>
	''' The item height is the title height plus a 4 px top margin, the thumbnail height and 8 px.
	''' For example, a 15 px title and a 40 px nub give 67. A 30 px thumbnail height is assumed when
	''' the theme has no bottom nub.
	''' </summary>
	Private Sub _ListTheme_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles _ListTheme.MeasureItem
		If _Closed Then Exit Sub

		Dim Th As NubTheme = CType(_Themes(e.Index), NubTheme)

		If (Th Is Nothing) Then Exit Sub

		Dim sizTitle As SizeF = e.Graphics.MeasureString(Th.Name, _ListTheme.Font)
		Dim sizDate As SizeF = SizeF.Empty
		If Th.DateAdded <> Nothing Then sizDate = e.Graphics.MeasureString(Th.DateAdded.ToString, _ListTheme.Font)

		If (Th.NubBottom Is Nothing) Then
			e.ItemHeight = CInt(sizTitle.Height + 4 + 30 + 8)
		Else
			e.ItemHeight = CInt(sizTitle.Height + 4 + Th.NubBottom.Height + 8)
		End If
	End Sub

	Private Sub _ButtonFontColor_ColorChanged(ByVal sender As Object) Handles _ButtonFontColor.ColorChanged
		' A font colour change forces the preview to be rebuilt and repainted.
		_RefreshNub = True
		_PageThemes.Invalidate()
	End Sub

	Private Sub _ButtonColorizeTheme_ColorChanged(ByVal sender As Object) Handles _ButtonColorizeTheme.ColorChanged
		' A new tint colour takes effect only on a rebuilt image, so a rebuild is flagged.
		_RefreshNub = True
		_PageThemes.Invalidate()
	End Sub

	Private Sub _ButtonThemeFont_FontChanged(ByVal sender As Object) Handles _ButtonThemeFont.FontChanged
		' A font change flags a rebuild and repaints the preview.
		_RefreshNub = True
		_PageThemes.Invalidate()
	End Sub
End Class
