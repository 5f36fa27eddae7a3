' Shows an about box as a per-pixel alpha layered window. Load reads an embedded PNG, sizes the
' form to it and allocates a 32-bit ARGB buffer. UpdateWindow then draws the background and a
' snapshot of _AboutText into that buffer and hands it to UpdateLayeredWindow. Mouse-down,
' left-drag, wheel and invalidation events on _AboutText call UpdateWindow again, so scrolling and
' selection appear in the composite. Clicking the form closes it, and a left-drag moves it.
' FormClosed disposes both bitmaps, and UpdateWindow checks for that before drawing.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.IO

Public Class frmAbout

    ''' <summary>
    ''' Mirrors the native SIZE: the width, then the height.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure ST_SIZE
        Public cx As Integer
        Public cy As Integer
    End Structure

    ''' <summary>
    ''' Mirrors the native POINT. It is used both for the window's screen position and for the
    ''' source origin passed to UpdateLayeredWindow.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure POINTAPI
        Public X As Integer
        Public Y As Integer
    End Structure

    ''' <summary>
    ''' Four bytes in the order the native BLENDFUNCTION expects. UpdateWindow fills it with
    ''' source-over blending, full constant alpha and per-pixel alpha.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure BLENDFUNCTION
        Public BlendOp As Byte
        Public BlendFlags As Byte
        Public SourceConstantAlpha As Byte
        Public AlphaFormat As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure RECT
        Public Left As Long
        Public Top As Long
        Public Right As Long
        Public Bottom As Long
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure WINDOWPOS
        Public hwnd As Integer
        Public hWndInsertAfter As Integer
        Public x As Integer
        Public y As Integer
        Public cx As Integer
        Public cy As Integer
        Public flags As Integer
    End Structure

    Private _IEHandle As IntPtr

#Region "Windows API"

    '
    ' Windows API definitions.
    '


    Const ULW_ALPHA As Integer = &H2
    Const GWL_EXSTYLE As Integer = (-20)
    Const GWL_STYLE As Integer = (-16)
    Const WS_CHILD As Integer = &H40000000
    Const HWND_BOTTOM As Integer = 1
    Const HWND_TOPMOST As Integer = -1
    Const HWND_NOTOPMOST As Integer = -2
    Const WS_EX_TRANSPARENT As Long = &H20
    Const WS_EX_LAYERED As Integer = &H80000
    Const WS_EX_TOOLWINDOW As Long = &H80
    Const WS_POPUP As Integer = &H80000000
    Const HWND_TOP As Integer = 0
    Const SWP_NOACTIVATE As Integer = &H10
    Const SWP_NOMOVE As Integer = &H2
    Const SWP_NOSIZE As Integer = &H1
    Const SWP_NOZORDER As Integer = &H4
    Const SWP_NOSENDCHANGING As Integer = &H400
    Const AC_SRC_OVER As Byte = &H0
    Const AC_SRC_ALPHA As Byte = &H1
    Const CS_DROPSHADOW As Long = &H20000
    Const WM_DISPLAYCHANGE As Integer = &H7E
    Const WM_WINDOWPOSCHANGED As Integer = &H47
    Const WM_WINDOWPOSCHANGING As Integer = &H46
    Const WM_USER As Integer = &H400
    Const WM_HOTKEY As Integer = &H312
    Const WM_NCLBUTTONDOWN As Integer = &HA1
    Const WM_NCPAINT As Integer = &H85
    Const WM_LBUTTONDBLCLK As Integer = &H203
    Const WM_MBUTTONDBLCLK As Integer = &H209
    Const WM_RBUTTONDBLCLK As Integer = &H206
    Const WM_CTLCOLOREDIT As Integer = &H133
    ''' <summary>
    ''' Hit-test value sent with WM_NCLBUTTONDOWN in MouseMove, so that Windows treats the drag as
    ''' one on a title bar.
    ''' </summary>
    Const HTCAPTION As Integer = 2
    Const SND_FILENAME As Integer = &H20000

    Const GW_CHILD As Integer = 5
    Const GW_HWNDNEXT As Integer = 2

    Const WM_GETTEXT As Integer = &HD
    Const WM_GETTEXTLENGTH As Integer = &HE

    Private Declare Function GetDC Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
    Private Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As IntPtr) As IntPtr
    Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Int32, ByRef lpRect As RECT) As Integer
    Private Declare Function SelectObject Lib "gdi32" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As IntPtr
    Private Declare Function ReleaseDC Lib "user32" (ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As IntPtr
    Private Declare Function SaveDC Lib "gdi32" (ByVal hdc As IntPtr) As IntPtr
    Private Declare Function RestoreDC Lib "gdi32" (ByVal hdc As IntPtr, ByVal nSavedDC As IntPtr) As IntPtr
    Private Declare Function DeleteDC Lib "gdi32" (ByVal hdc As IntPtr) As IntPtr
    Private Declare Function UpdateLayeredWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal hdcDst As IntPtr, ByRef pptDst As POINTAPI, ByRef psize As ST_SIZE, ByVal hdcSrc As IntPtr, ByRef pptSrc As POINTAPI, ByVal crKey As IntPtr, ByRef pblend As BLENDFUNCTION, ByVal dwFlags As Integer) As IntPtr
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Int32, ByVal hWndInsertAfter As Int32, ByVal x As Int32, ByVal y As Int32, ByVal cx As Int32, ByVal cy As Int32, ByVal wFlags As Int32) As Int32
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Int32, ByVal nIndex As Int32, ByVal dwNewLong As Int32) As Int32
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Int32, ByVal nIndex As Int32) As Int32
    Private Declare Function SetParent Lib "user32.dll" Alias "SetParent" (ByVal hWndChild As Int32, ByVal hWndNewParent As Int32) As Int32
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    Private Declare Function PlaySound Lib "winmm.dll" Alias "PlaySoundA" (ByVal lpszName As String, ByVal hModule As Int32, ByVal dwFlags As Int32) As Int32
    Private Declare Function RegisterHotKey Lib "user32" Alias "RegisterHotKey" (ByVal hwnd As Int32, ByVal id As Int32, ByVal fsModifiers As Int32, ByVal vk As Int32) As Int32
    Private Declare Function ReleaseCapture Lib "user32.dll" () As Int32
    Private Declare Function GetWindow Lib "user32.dll" Alias "GetWindow" (ByVal hwnd As Int32, ByVal wCmd As Int32) As Int32
    Private Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Int32
    Private Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" (ByVal hWnd1 As Int32, ByVal hWnd2 As Int32, ByVal lpsz1 As String, ByVal lpsz2 As String) As Int32
#End Region

    ''' <summary>
    ''' Composite buffer, the same size as the form. It is Nothing before Load and after FormClosed,
    ''' and UpdateWindow uses that as its guard.
    ''' </summary>
    Private _MemoryBitmap As Bitmap
    ''' <summary>
    ''' The embedded about image. Its pixel size decides the form's size.
    ''' </summary>
    Private _BackgroundBitmap As Bitmap

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' ExStyle is replaced rather than OR-ed, so WS_EX_LAYERED is the only extended style
            ' left. The window must be layered before UpdateLayeredWindow will accept it.
            Dim Params As CreateParams = MyBase.CreateParams
            Params.ExStyle = WS_EX_LAYERED
            Return Params
        End Get
    End Property

    ''' <summary>
    ''' Repaints the whole composite and pushes it to the screen. A window updated this way gets no
    ''' normal painting of its child controls, so the text box is shown only through the snapshot
    ''' taken here. Does nothing before Load or after closing.
    ''' </summary>
    Public Overridable Sub UpdateWindow()
        If _MemoryBitmap Is Nothing Then
            Exit Sub
        End If

        ' A memory DC compatible with the screen (the null argument) holds the composed bitmap as
        ' the source for UpdateLayeredWindow.
        Dim ScreenDC As IntPtr = CreateCompatibleDC(IntPtr.Zero)
        Dim oldBmp As IntPtr
        Dim newBmp As IntPtr
        Dim g As Graphics
        Dim src As POINTAPI
        Dim wLoc As POINTAPI
        Dim wSize As ST_SIZE
        Dim blend As BLENDFUNCTION

        ' The destination is the form's current bounds, so the layered image lands where WinForms
        ' places the window.
        wLoc.X = Left
        wLoc.Y = Top
        wSize.cy = Height
        wSize.cx = Width
        ' Constant alpha 255 with AC_SRC_ALPHA leaves transparency to each pixel's own alpha. For
        ' example, a pixel with alpha 128 in about.png shows about half of what lies behind the
        ' window.
        blend.BlendOp = AC_SRC_OVER
        blend.BlendFlags = 0
        blend.SourceConstantAlpha = 255
        blend.AlphaFormat = AC_SRC_ALPHA

        src.X = 0
        src.Y = 0

        ' The order matters: clear to transparent, then draw the background, then the snapshot at
        ' the control's own offset so it sits on top. Without the clear, alpha drawn over leftover
        ' pixels from the last call would build up.
        g = Graphics.FromImage(_MemoryBitmap)
        ' A fresh snapshot is taken on every call, so changes in _AboutText show only when
        ' UpdateWindow runs again.
        Dim TabBM As Bitmap = CreateScreenshot(_AboutText)
        g.Clear(Color.Transparent)
        g.DrawImage(_BackgroundBitmap, 0, 0, _BackgroundBitmap.Width, _BackgroundBitmap.Height)
        g.DrawImage(TabBM, _AboutText.Left, _AboutText.Top, TabBM.Width, TabBM.Height)
        g.Dispose()
        TabBM.Dispose()
        TabBM = Nothing

        newBmp = IntPtr.Zero
        ' Using ARGB 0 as the background keeps the alpha channel in the GDI bitmap. This handle is
        ' owned here, which is why DeleteObject follows.
        newBmp = _MemoryBitmap.GetHbitmap(Color.FromArgb(0))
        oldBmp = IntPtr.Zero
        oldBmp = SelectObject(ScreenDC, newBmp)

        ' ULW_ALPHA applies the blend. crKey is ignored because no color-key flag is passed.
        UpdateLayeredWindow(Handle, IntPtr.Zero, wLoc, wSize, ScreenDC, src, IntPtr.Zero, blend, ULW_ALPHA)

        ' The earlier bitmap is selected back in first, because a GDI bitmap still selected into a
        ' DC cannot be deleted.
        SelectObject(ScreenDC, oldBmp)
        DeleteObject(newBmp)
        DeleteObject(oldBmp)
        ReleaseDC(IntPtr.Zero, ScreenDC)
        DeleteDC(ScreenDC)

        'just make sure the memory is trashed quickly
        ScreenDC = Nothing
        oldBmp = Nothing
        newBmp = Nothing
        blend = Nothing
        src = Nothing
        wLoc = Nothing
        wSize = Nothing
    End Sub

    ''' <summary>
    ''' A click anywhere on the form, outside _AboutText, closes the box.
    ''' </summary>
    Private Sub frmAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If the resource is missing, GetResource returns Nothing and the next line throws on its
        ' Width.
        _BackgroundBitmap = GetResource("about.png")

        ' The form takes the image's size, so the size later passed to UpdateLayeredWindow matches
        ' the bitmap. For example, a 400x300 PNG gives a 400x300 window and buffer.
        Me.Size = New Size(_BackgroundBitmap.Width, _BackgroundBitmap.Height)
        ' A format with an alpha channel is needed for per-pixel transparency. A layered window
        ' updated this way shows nothing until this first push.
        _MemoryBitmap = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppArgb)

        UpdateWindow()
    End Sub

    ''' <summary>
    ''' Load makes both bitmaps anew each time the box is shown, so closing releases them.
    ''' </summary>
    Private Sub frmAbout_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Once these are Nothing, late events from _AboutText reach UpdateWindow and it returns at
        ' once.
        _MemoryBitmap.Dispose()
        _MemoryBitmap = Nothing
        _BackgroundBitmap.Dispose()
        _BackgroundBitmap = Nothing
    End Sub

    Private Sub frmAbout_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Releasing the capture WinForms took on button-down, then posting a caption click,
            ' makes Windows run its own move loop as if the title bar were dragged.
            ReleaseCapture()
            SendMessage(Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub

    Private Function CreateScreenshot(ByVal Control As Control) As Bitmap
        ' The bitmap is sized to the control and rendered the way the control paints itself. The
        ' caller disposes it.
        Dim Target As Bitmap = New Bitmap(Control.Width, Control.Height)
        Control.DrawToBitmap(Target, New Rectangle(0, 0, Control.Width, Control.Height))
        Return Target
    End Function

    ''' <summary>
    ''' Invalidation means the control's look changed, for example by scrolling, so the composite is
    ''' rebuilt.
    ''' </summary>
    Private Sub _AboutText_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles _AboutText.Invalidated
        UpdateWindow()
    End Sub

    Private Sub _AboutText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _AboutText.KeyPress
        ' Every typed character is discarded, so the text cannot be edited.
        e.Handled = True
    End Sub

    Private Sub _AboutText_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _AboutText.MouseDown
        UpdateWindow()
    End Sub

    Private Sub _AboutText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _AboutText.MouseMove
        ' Only a left-button drag, such as selecting text, redraws. Plain hovering does not.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            UpdateWindow()
        End If
    End Sub

    Private Sub _AboutText_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _AboutText.MouseWheel
        UpdateWindow()
    End Sub

    Function GetResource(ByVal FileName As String) As Image

        Try
            Dim ThisAsm As Assembly = Assembly.GetCallingAssembly()

            ' The name is "Nubs." plus the file name, so "about.png" is looked up as
            ' "Nubs.about.png".
            Dim str As Stream = ThisAsm.GetManifestResourceStream("Nubs." & FileName)

            ' A missing resource gives a Nothing stream, and any exception is swallowed. Both
            ' cases end at Return Nothing.
            If Not (str Is Nothing) Then

                Dim img As New Bitmap(str)
                Return img

            End If

        Catch ex As Exception


        End Try

        Return Nothing

    End Function

End Class
