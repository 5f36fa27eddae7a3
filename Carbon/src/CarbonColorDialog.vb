' Implements a color picker dialog. A color bar, three hue/saturation/value sliders with matching
' text boxes, and a hex text box all write into the actual-color panel, and that panel's BackColor
' is the dialog's result. Two families of Boolean flags stop the slider and text-box handlers from
' re-entering each other while one control updates the others. Load builds the button images for
' the system-dialog picture and seeds every control from the Color property, so that property must
' be set before the form loads. The uxtheme imports draw that picture's toolbar-style button
' frame.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class CarbonColorDialog

    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Theme class names passed to OpenThemeData; only the toolbar class is used when drawing.
    ''' </summary>
    Private Const UXTHEMEBUTTONCLASS As String = "Button"
    Private Const UXTHEMETOOLBARCLASS As String = "Toolbar"
    ''' <summary>
    ''' Toolbar button state ids passed as iStateId to DrawThemeBackground, together with TP_BUTTON
    ''' as the part id.
    ''' </summary>
    Private Const TS_NORMAL As Int32 = 1
    Private Const TS_HOT As Int32 = 2
    Private Const TS_PRESSED As Int32 = 3
    Private Const TS_DISABLED As Int32 = 4
    Private Const TP_BUTTON As Int32 = 1
    Private Const TS_HOTCHECKED As Int32 = 6

    <DllImport("gdi32")> _
    Private Shared Function SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function OpenThemeData(ByVal hWnd As IntPtr, ByVal pszClassList As String) As IntPtr
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function CloseThemeData(ByVal hTheme As IntPtr) As Int32
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function DrawThemeBackground(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, ByVal iPartId As Int32, ByVal iStateId As Int32, ByRef pRect As RECT, ByRef pClipRect As RECT) As Int32
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function DrawThemeParentBackground(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, ByRef prc As RECT) As Int32
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetThemeBackgroundContentRect(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, ByVal iPartId As Int32, ByVal iStateId As Int32, ByRef pBoundingRect As RECT, ByRef pContentRect As RECT) As Int32
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function DrawThemeText(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, ByVal iPartId As Int32, ByVal iStateId As Int32, ByVal pszText As String, ByVal iCharCount As Int32, ByVal dwTextFlag As Int32, ByVal dwTextFlags2 As Int32, ByRef pRect As RECT) As Int32
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function DrawThemeIcon(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, ByVal iPartId As Int32, ByVal iStateId As Int32, ByRef pRect As RECT, ByVal hIml As IntPtr, ByVal iImageIndex As Int32) As Int32
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetThemePartSize(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, ByVal iPartId As Int32, ByVal iStateId As Int32, ByRef pRect As RECT, ByVal iSize As Int32, ByRef pSz As SIZEAPI) As Int32
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetThemeTextExtent(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, ByVal iPartId As Int32, ByVal iStateId As Int32, ByVal pszText As String, ByVal iCharCount As Int32, ByVal dwTextFlags As Int32, ByRef pBoundingRect As RECT, ByRef pExtentRect As RECT) As Int32
    End Function
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function DrawThemeBackground(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, ByVal iPartId As Int32, ByVal iStateId As Int32, ByRef pDestRect As RECT, ByVal uEdge As Int32, ByVal uFlags As Int32, ByRef pContentRect As RECT) As Int32
    End Function

    ''' <summary>
    ''' The three picture-box images (hover, pressed, idle) are rebuilt in Load as full-size copies,
    ''' so the mouse handlers only swap references.
    ''' </summary>
    Private _SystemDialogImage As Image
    Private _SystemDialogImagePressed As Image
    Private _SystemDialogImageBW As Image
    ''' <summary>
    ''' While one of these is False, the matching slider handler leaves its text box alone, so a
    ''' value the user is typing is not rewritten.
    ''' </summary>
    Private _ChangeHText As Boolean = True, _ChangeSText As Boolean = True, _ChangeLText As Boolean = True
    ''' <summary>
    ''' While one of these is False, the matching slider handler updates only its text box and does
    ''' not rebuild the actual color from the slider position.
    ''' </summary>
    Private _ChangeH As Boolean, _ChangeS As Boolean, _ChangeL As Boolean
    Private _ttHtml As ToolTip

    ''' <summary>
    ''' Copied into DialogResult when the form closes; it stays OK unless Cancel was clicked.
    ''' </summary>
    Private _Result As DialogResult
    Private _SetColor As Color

    ''' <summary>
    ''' The order matters: handlers are attached and images built before ColorBar_ColorSelected and
    ''' ChangeActualColor push the starting color into every control.
    ''' </summary>
    Private Sub CarbonColorDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _Result = Windows.Forms.DialogResult.OK

        AddHandler cbColor.ColorSelected, AddressOf ColorBar_ColorSelected

        'Get Building the System Profile Pic:
        picSystemDialog.SizeMode = PictureBoxSizeMode.AutoSize

        _SystemDialogImageBW = GetResource("Icon.StructBW.png")
        _SystemDialogImage = GetResource("Icon.Struct.png")
        _SystemDialogImagePressed = GetResource("Icon.Struct.png")

        ' Each image is drawn into a buffer the size of the picture box, with the icon offset by
        ' 2,2 inside the 20x20 button frame, and then copied so the buffer and its Graphics can be
        ' disposed.
        Dim oBuf As New Bitmap(picSystemDialog.Width, picSystemDialog.Height)
        Dim g As Graphics = Graphics.FromImage(oBuf)
        ' Not pressed but hovered draws the hot state, so this image is shown on MouseEnter and
        ' MouseUp.
        DrawToolbarButton(g, False, True)
        g.DrawImage(_SystemDialogImage, 2, 2, _SystemDialogImage.Width, _SystemDialogImage.Height)
        picSystemDialog.Image = oBuf
        _SystemDialogImage.Dispose()
        _SystemDialogImage = Nothing
        _SystemDialogImage = New Bitmap(oBuf)
        oBuf.Dispose()
        oBuf = Nothing
        g.Dispose()
        g = Nothing

        oBuf = New Bitmap(picSystemDialog.Width, picSystemDialog.Height)
        g = Graphics.FromImage(oBuf)
        DrawToolbarButton(g, True, False)
        g.DrawImage(_SystemDialogImagePressed, 2, 2, _SystemDialogImagePressed.Width, _SystemDialogImagePressed.Height)
        picSystemDialog.Image = oBuf
        _SystemDialogImagePressed.Dispose()
        _SystemDialogImagePressed = Nothing
        _SystemDialogImagePressed = New Bitmap(oBuf)
        oBuf.Dispose()
        oBuf = Nothing
        g.Dispose()
        g = Nothing

        ' The idle image has no button frame, only the icon.
        oBuf = New Bitmap(picSystemDialog.Width, picSystemDialog.Height)
        g = Graphics.FromImage(oBuf)
        g.DrawImage(_SystemDialogImageBW, 2, 2, _SystemDialogImageBW.Width, _SystemDialogImageBW.Height)
        _SystemDialogImageBW.Dispose()
        _SystemDialogImageBW = Nothing
        _SystemDialogImageBW = New Bitmap(oBuf)
        oBuf.Dispose()
        oBuf = Nothing
        g.Dispose()
        g = Nothing
        picSystemDialog.Image = _SystemDialogImageBW


        ' Each tooltip is shown even while the form is inactive.
        Dim FG As New System.Windows.Forms.ToolTip
        FG.Active = True
        FG.ShowAlways = True
        FG.SetToolTip(Me.pnlActualColor, "Actual Color")

        Dim BG As New System.Windows.Forms.ToolTip
        BG.Active = True
        BG.ShowAlways = True
        BG.SetToolTip(Me.pnlBaseColor, "Base Color")

        _ttHtml = New ToolTip()
        _ttHtml.Active = True
        _ttHtml.ShowAlways = True
        ' Zero delays make the hex hint appear at once; it hides after five seconds.
        _ttHtml.AutomaticDelay = 0
        _ttHtml.AutoPopDelay = 5000
        _ttHtml.InitialDelay = 0
        _ttHtml.SetToolTip(Me.txtHTML, "Enter a valid Hex (HTML) Color and press Enter")

        _ChangeH = True
        _ChangeS = True
        _ChangeL = True

        ' The starting color comes from the Color property. Unset, _SetColor is Color.Empty, whose
        ' channels are 0, so the dialog opens on black. The base color is the same hue at full
        ' saturation and full value.
        Dim RGBC As New ColorConverter.RGB(_SetColor.R, _SetColor.G, _SetColor.B)
        Dim H As ColorConverter.HSV = ColorConverter.RGBtoHSV(RGBC)
        H.Saturation = 255
        H.Value = 255
        ColorBar_ColorSelected(_SetColor, ColorConverter.HSVtoColor(H), cbColor.GetBrightColor(_SetColor))
        ChangeActualColor(_SetColor)

    End Sub

#Region "Events"
    ''' <summary>
    ''' Pushes a color chosen on the color bar into the other controls. The actual color is set
    ''' directly, and the sliders are moved with the _Change flags off, so their handlers only
    ''' refresh the text boxes. Any exception ends the update without a message.
    ''' </summary>
    Private Sub ColorBar_ColorSelected(ByVal ActualColor As System.Drawing.Color, ByVal BaseColor As System.Drawing.Color, ByVal BrightColor As System.Drawing.Color) Handles ColorBar.ColorSelected
        Try
            'base color from click on color bar
            'Will generate the actual color and the bright color, then dispatch it
            'in the textboxes
            ChangeActualColor(ActualColor)

            pnlBaseColor.BackColor = BaseColor

            LBar.Reset(Color.Black, BaseColor)

            ' The HSV components are read as 0 to 255 and divided by 255 to get a 0 to 1 slider
            ' value. For example, a hue of 128 gives 0.502, which the hue text box then shows as
            ' CInt(0.502 * 360) = 181.
            Dim RGBC As New ColorConverter.RGB(ActualColor.R, ActualColor.G, ActualColor.B)
            Dim H As ColorConverter.HSV = ColorConverter.RGBtoHSV(RGBC)

            _ChangeH = False
            _ChangeS = False
            _ChangeL = False

            'Move the sliders
            HTrack.Value = H.Hue / 255
            STrack.Value = H.Saturation / 255
            LTrack.Value = H.Value / 255

            _ChangeH = True
            _ChangeS = True
            _ChangeL = True

            ' The saturation bar runs from the bright color to the same hue and value at full
            ' saturation.
            H.Saturation = 255

            SBar.Reset(BrightColor, ColorConverter.HSVtoColor(H))

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Value is a 0 to 1 fraction shown as degrees. The actual color is then rebuilt with the new
    ''' hue, keeping the current saturation and value.
    ''' </summary>
    Private Sub HTrack_ValueChanged(ByVal Value As Single) Handles HTrack.ValueChanged
        If _ChangeHText Then
            HText.Text = CInt(Value * 360)
        End If

        If Not _ChangeH Then Return

        Dim AC As Color = pnlActualColor.BackColor
        Dim RGBC As New ColorConverter.RGB(AC.R, AC.G, AC.B)
        Dim H As ColorConverter.HSV = ColorConverter.RGBtoHSV(RGBC)
        ' For example, a slider value of 0.25 gives CInt(0.25 * 255) = 64.
        H.Hue = CInt(HTrack.Value * 255)

        ChangeActualColor(ColorConverter.HSVtoColor(H))

        H.Saturation = 255

        ' _ChangeL is cleared around both bar resets so that, if a reset makes LTrack raise
        ' ValueChanged, the actual color is not recomputed from it.
        _ChangeL = False
        SBar.Reset(cbColor.GetBrightColor(pnlActualColor.BackColor), ColorConverter.HSVtoColor(H))
        _ChangeL = True

        ' Saturation is already 255 here, so with full value this is the pure hue used as the base
        ' color.
        H.Value = 255

        pnlBaseColor.BackColor = ColorConverter.HSVtoColor(H)

        _ChangeL = False
        LBar.Reset(Color.Black, pnlBaseColor.BackColor)
        _ChangeL = True
    End Sub
    ''' <summary>
    ''' The text box shows percent. The new saturation replaces the current one and keeps hue and
    ''' value, so SBar and LBar are not reset.
    ''' </summary>
    Private Sub STrack_ValueChanged(ByVal Value As Single) Handles STrack.ValueChanged
        If _ChangeSText Then
            SText.Text = CInt(Value * 100)
        End If

        If Not _ChangeS Then Return

        Dim AC As Color = pnlActualColor.BackColor
        Dim RGBC As New ColorConverter.RGB(AC.R, AC.G, AC.B)
        Dim H As ColorConverter.HSV = ColorConverter.RGBtoHSV(RGBC)
        H.Saturation = CInt(Value * 255)

        ChangeActualColor(ColorConverter.HSVtoColor(H))
    End Sub
    ''' <summary>
    ''' Same as the saturation handler, but for value (brightness). The bars keep their ends.
    ''' </summary>
    Private Sub LTrack_ValueChanged(ByVal Value As Single) Handles LTrack.ValueChanged
        If _ChangeLText Then
            LText.Text = CInt(Value * 100)
        End If

        If Not _ChangeL Then Return

        Dim AC As Color = pnlActualColor.BackColor
        Dim RGBC As New ColorConverter.RGB(AC.R, AC.G, AC.B)
        Dim H As ColorConverter.HSV = ColorConverter.RGBtoHSV(RGBC)
        H.Value = CInt(Value * 255)

        ChangeActualColor(ColorConverter.HSVtoColor(H))

    End Sub

    ''' <summary>
    ''' Empty or non-numeric text is replaced with "0". That assignment raises TextChanged again,
    ''' and the nested call applies 0.
    ''' </summary>
    Private Sub HText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HText.TextChanged
        If Not IsNumeric(HText.Text) Then HText.Text = "0"
        If HText.Text = "" Then Exit Sub

        ' Setting "360" re-enters this handler, which applies 360 / 360 = 1. The Exit Sub stops
        ' the outer call from applying it a second time.
        If CInt(HText.Text) > 360 Then HText.Text = "360" : Exit Sub

        Dim Val As Single = CSng(HText.Text) / 360

        ' With _ChangeHText off, if setting HTrack.Value raises its ValueChanged, the handler does
        ' not overwrite the text being typed, for example 90 becoming 90 / 360 = 0.25.
        _ChangeHText = False
        HTrack.Value = Val
        _ChangeHText = True

    End Sub

    Private Sub SText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SText.TextChanged
        If Not IsNumeric(SText.Text) Then SText.Text = "0"
        If SText.Text = "" Then Exit Sub


        ' Values over 100 are clamped by re-entering this handler with "100", in the same way as
        ' for hue.
        If CInt(SText.Text) > 100 Then SText.Text = "100" : Exit Sub

        Dim Val As Single = CSng(SText.Text) / 100

        _ChangeSText = False
        STrack.Value = Val
        _ChangeSText = True

    End Sub
    Private Sub LText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LText.TextChanged
        If Not IsNumeric(LText.Text) Then LText.Text = "0"
        If LText.Text = "" Then Exit Sub

        If CInt(LText.Text) > 100 Then LText.Text = "100" : Exit Sub

        Dim Val As Single = CSng(LText.Text) / 100

        _ChangeLText = False
        LTrack.Value = Val
        _ChangeLText = True

    End Sub

    ''' <summary>
    ''' Looks the name up with the "Carbon." prefix in the calling assembly's manifest resources, so
    ''' "Icon.Struct.png" becomes "Carbon.Icon.Struct.png". It returns Nothing when the stream is
    ''' missing or the bitmap cannot be built.
    ''' </summary>
    Public Function GetResource(ByVal FileName As String) As Image
        Try
            Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetCallingAssembly()
            Dim MyStream As Stream = MyAssembly.GetManifestResourceStream("Carbon." & FileName)
            If Not (MyStream Is Nothing) Then
                Dim input As New Bitmap(MyStream)
                Return input
            End If
        Catch exc As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The four mouse handlers only swap the prebuilt images. MouseUp returns to the hover image
    ''' because the pointer is still over the control.
    ''' </summary>
    Private Sub picSystemDialog_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSystemDialog.MouseLeave
        picSystemDialog.Image = _SystemDialogImageBW
    End Sub
    Private Sub picSystemDialog_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSystemDialog.MouseEnter
        picSystemDialog.Image = _SystemDialogImage
    End Sub
    Private Sub picSystemDialog_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picSystemDialog.MouseDown
        picSystemDialog.Image = _SystemDialogImagePressed
    End Sub
    Private Sub picSystemDialog_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picSystemDialog.MouseUp
        picSystemDialog.Image = _SystemDialogImage
    End Sub

    'Since I'm using Vista default styles, I had to create this sub, so
    'I can keep better control over drawing the buttons.  However, the whole
    'style should be improved, this was just something added at a whim.
    Public Sub DrawToolbarButton(ByRef g As Graphics, ByVal Pressed As Boolean, ByVal Hover As Boolean)
        ' When ShowShadow is True, the frame is drawn through the visual-style theme. Otherwise it
        ' is drawn with system-color lines that give a sunken or raised 3D edge.
        If ShowShadow() Then
            Dim hTheme As IntPtr = OpenThemeData(Me.Handle, UXTHEMETOOLBARCLASS)
            If Not hTheme.Equals(IntPtr.Zero) Then
                ' GDI+ calls on g are not allowed while its HDC is held. The handle is released
                ' before returning, because callers draw the icon on g right afterwards.
                Dim hDC As IntPtr = g.GetHdc()

                Dim rect2, rect As RECT
                ' The theme button fills the 20x20 area starting at 0,0; left and top stay at
                ' their default of 0.
                rect2.right = 20
                rect2.bottom = 20

                If Pressed Then
                    DrawThemeBackground(hTheme, hDC, TP_BUTTON, TS_PRESSED, rect2, rect2)
                ElseIf Hover Then
                    DrawThemeBackground(hTheme, hDC, TP_BUTTON, TS_HOT, rect2, rect2)
                Else
                    DrawThemeBackground(hTheme, hDC, TP_BUTTON, TS_NORMAL, rect2, rect2)
                End If

                GetThemeBackgroundContentRect(hTheme, hDC, TP_BUTTON, TS_NORMAL, rect2, rect)

                g.ReleaseHdc(hDC)
                CloseThemeData(hTheme)
            End If
        Else
            Dim DarkenPen As New Pen(SystemColors.ControlDark)
            Dim LightenPen As New Pen(SystemColors.ControlLightLight)
            Dim DarkPen As New Pen(SystemColors.ControlDarkDark)
            Dim Size As New Rectangle(0, 0, 19, 19)
            ' When pressed, the light lines are on the right and bottom edges, which looks sunken.
            ' When not pressed, they are on the top and left edges, which looks raised.
            If Pressed Then
                g.DrawRectangle(DarkenPen, Size)
                g.DrawLine(LightenPen, 18, 1, 18, 18)
                g.DrawLine(LightenPen, 2, 18, 18, 18)
            Else
                g.DrawRectangle(DarkenPen, Size)
                g.DrawLine(LightenPen, 1, 1, 1, 18)
                g.DrawLine(LightenPen, 1, 1, 18, 1)
            End If
            DarkenPen.Dispose()
            LightenPen.Dispose()
            DarkPen.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Opens the standard color dialog seeded with the shared custom colors. The colors are written
    ''' back even when the dialog is cancelled, so edits made there are kept.
    ''' </summary>
    Private Sub picSystemDialog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSystemDialog.Click
        Dim CS As New ColorDialog
        CS.CustomColors = CarbonGlobal.CustomColors
        If CS.ShowDialog = DialogResult.OK Then
            ColorChanged(CS.Color)
        End If
        CarbonGlobal.CustomColors = CS.CustomColors
    End Sub
    ''' <summary>
    ''' The sliders move here with the _Change flags left True, so each slider handler rebuilds the
    ''' actual color through a rounded HSV round trip. ChangeActualColor(c) must stay last so the
    ''' exact chosen color wins.
    ''' </summary>
    Private Sub ColorChanged(ByVal c As Color)
        Try
            With Me
                Dim RGBC As New ColorConverter.RGB(c.R, c.G, c.B)
                Dim H As ColorConverter.HSV = ColorConverter.RGBtoHSV(RGBC)

                'Move the sliders
                .HTrack.Value = H.Hue / 255
                .STrack.Value = H.Saturation / 255
                .LTrack.Value = H.Value / 255

                H.Saturation = 255
                .SBar.Reset(.cbColor.GetBrightColor(c), ColorConverter.HSVtoColor(H))

                H.Saturation = 255
                H.Value = 255
                .pnlBaseColor.BackColor = ColorConverter.HSVtoColor(H)
                .LBar.Reset(Color.Black, .pnlBaseColor.BackColor)

                ChangeActualColor(c)

            End With

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The panel's BackColor is the value the Color property returns, so this is the only place the
    ''' result changes. The hex box is refreshed with it.
    ''' </summary>
    Public Sub ChangeActualColor(ByVal ActualColor As System.Drawing.Color)
        pnlActualColor.BackColor = ActualColor
        SetHtmlText(ActualColor)
    End Sub

    ''' <summary>
    ''' Only Enter commits the hex text. FromHtml also accepts named colors. On a parse failure, a
    ''' message is shown and the box is reset to the current color.
    ''' </summary>
    Private Sub txtHTML_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHTML.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Dim c As Color = System.Drawing.ColorTranslator.FromHtml(txtHTML.Text)
                ColorChanged(c)
            Catch ex As Exception
                MsgBox("Invalid HTML color value!", MsgBoxStyle.Exclamation, "Invalid Color")
                SetHtmlText(Me.pnlActualColor.BackColor)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' ToHtml returns a name for named colors, for example "Red" for Color.Red. In that case the
    ''' string is rebuilt as #RRGGBB, giving "#FF0000".
    ''' </summary>
    Public Sub SetHtmlText(ByVal c As Color)
        Dim strHTML As String = System.Drawing.ColorTranslator.ToHtml(c)
        If strHTML.StartsWith("#") = False Then
            'Replace with an html string:
            Dim sb As New System.Text.StringBuilder
            sb.Append("#")
            sb.Append(ToHex(c.R))
            sb.Append(ToHex(c.G))
            sb.Append(ToHex(c.B))
            strHTML = sb.ToString
        End If

        'Else use the direct one we have

        txtHTML.Text = strHTML
    End Sub
    ''' <summary>
    ''' Pads an odd-length hex string with a leading zero, so 5 becomes "05" and 255 stays "FF".
    ''' </summary>
    Public Function ToHex(ByVal Num As Integer) As String
        Dim rVal As String = Hex(Num)
        If Len(rVal) Mod 2 = 1 Then rVal = "0" & rVal
        Return rVal
    End Function

#End Region

#Region "Properties"
    ''' <summary>
    ''' The setter only stores the start color, which is read once in Load. Setting it after the
    ''' form has loaded changes nothing. The getter returns the color currently chosen.
    ''' </summary>
    Public Property Color() As System.Drawing.Color
        Get
            Return pnlActualColor.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _SetColor = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Every close is reported with _Result, so closing by the title bar or by any button other
    ''' than Cancel reports OK.
    ''' </summary>
    Private Sub CarbonColorDialog_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.DialogResult = _Result
    End Sub

    ''' <summary>
    ''' Returns False only on the NT platform at version 5.0, which selects the hand-drawn button
    ''' frame. Every other platform and version gets the themed frame.
    ''' </summary>
    Friend Function ShowShadow() As Boolean
        Dim osInfo As System.OperatingSystem = System.Environment.OSVersion

        With osInfo
            Select Case .Platform
                Case System.PlatformID.Win32NT
                    Select Case .Version.Major
                        Case 5
                            If .Version.Minor = 0 Then
                                Return False
                            End If
                    End Select
            End Select
        End With
        Return True
    End Function

#Region "Structures"
    ''' <summary>
    ''' Passed ByRef to uxtheme, so the field order must match the native SIZE layout.
    ''' </summary>
    Private Structure SIZEAPI
        Public cx As Int32
        Public cy As Int32
        Public Overrides Function ToString() As String
            Return String.Format("{0} x {1}", Me.cx, Me.cy)
        End Function
    End Structure

    ''' <summary>
    ''' Laid out in the native RECT field order: left, top, right, bottom. It is passed ByRef to the
    ''' uxtheme calls.
    ''' </summary>
    Private Structure RECT
        Public left As Int32
        Public top As Int32
        Public right As Int32
        Public bottom As Int32

        Public Overrides Function ToString() As String
            Return String.Format("({0},{1})-({2},{3})", Me.left, Me.top, Me.right, Me.bottom)
        End Function
    End Structure
#End Region

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        _Result = Windows.Forms.DialogResult.Cancel
        ' Mono closes a modal form as soon as the button sets DialogResult, before this handler runs,
        ' so the result is set again here.
        Me.DialogResult = _Result
    End Sub
End Class
