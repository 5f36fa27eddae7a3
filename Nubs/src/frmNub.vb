' Docks another application's window to a screen edge as a small layered tab that shows the
' window's title and icon, and hides or restores that window when the tab is clicked. Load calls
' CalcMode to pick the edge from how far WindowRect overshoots the virtual screen. LoadNubGraphics
' then cuts the theme strip into slices, UpdateWindow renders them through UpdateLayeredWindow,
' and PositionNub places the tab along the edge. A 100 ms timer re-reads the title and re-renders
' on the UI thread, while WndProc keeps the tab pinned to its edge during drags. Hiding and
' showing run on worker threads and share _WindowVisible, _LayeredWindow, _PreviouslyFaded and
' _BlockLastPosChange with the UI side.
Imports System.Threading
Imports System.Timers
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Reflection
Imports System.IO
Imports Microsoft.Win32

Public Class frmNub

  ''' <summary>
  ''' Win32 message, style, show-command and flag values passed straight to the user32 and gdi32
  ''' calls below, so each must match the platform headers.
  ''' </summary>
  Public Const WM_MOVING As Integer = &H216
  Private Const WM_SIZING As Integer = &H214
  Private Const ULW_ALPHA As Integer = &H2
  Private Const GWL_EXSTYLE As Integer = (-20)
  Private Const GWL_STYLE As Integer = (-16)
  Private Const WS_CHILD As Integer = 1073741824
  Private Const HWND_BOTTOM As Integer = 1
  Private Const HWND_TOPMOST As Integer = -1
  Private Const HWND_NOTOPMOST As Integer = -2
  Private Const WS_EX_TRANSPARENT As Long = 32&
  Private Const WS_EX_LAYERED As Integer = &H80000
  Private Const WS_EX_TOOLWINDOW As Long = 128&
  Private Const WS_POPUP As Integer = &H80000000
  Private Const HWND_TOP As Integer = 0
  Private Const SWP_NOACTIVATE As Integer = &H10
  Private Const SWP_NOMOVE As Integer = &H2
  Private Const SWP_NOSIZE As Integer = &H1
  Private Const SWP_NOZORDER As Integer = &H4
  Private Const SWP_NOSENDCHANGING As Integer = &H400
  Private Const AC_SRC_OVER As Byte = &H0
  Private Const AC_SRC_ALPHA As Byte = &H1
  Private Const CS_DROPSHADOW As Long = &H20000
  Private Const WM_DISPLAYCHANGE As Integer = &H7E
  Private Const WM_WINDOWPOSCHANGED As Integer = &H47
  Private Const WM_WINDOWPOSCHANGING As Integer = &H46
  Private Const WM_USER As Integer = &H400
  Private Const WM_HOTKEY As Integer = &H312
  Private Const WM_NCLBUTTONDOWN As Integer = &HA1
  Private Const WM_NCPAINT As Integer = &H85
  Private Const WM_LBUTTONDBLCLK As Integer = &H203
  Private Const WM_MBUTTONDBLCLK As Integer = &H209
  Private Const WM_RBUTTONDBLCLK As Integer = &H206
  Private Const WM_CTLCOLOREDIT As Integer = &H133
  Private Const WPF_RESTORETOMAXIMIZED As Integer = &H2
  Private Const HTCAPTION As Integer = &H2
  Private Const SND_FILENAME As Integer = &H20000
  Private Const SW_SHOW As Integer = 5
  Private Const SW_HIDE As Integer = 0
  Private Const SW_MINIMIZE As Integer = 6
  Private Const RDW_UPDATENOW As Integer = &H100
  Private Const LWA_ALPHA As Integer = 2
  Private Const GW_CHILD As Integer = 5
  Private Const GW_HWNDNEXT As Integer = 2
  Private Const WM_GETTEXT As Integer = &HD
  Private Const WM_GETTEXTLENGTH As Integer = &HE
  Private Const AW_BLEND As Integer = &H80000 ' Uses a fade effect. This flag can be used only if hwnd is a top-level window.
  Private Const AW_HOR_NEGATIVE As Integer = &H2  ' Animates the window from right to left. This flag can be used with roll or slide animation.
  Private Const AW_VER_POSITIVE As Integer = &H4 ' Animates the window from top to bottom. This flag can be used with roll or slide animation.

  ''' <summary>
  ''' Off-screen 32-bit ARGB surface that every render draws into; it is created once in Load at the
  ''' size of the full theme strip.
  ''' </summary>
  Private _MemoryBitmap As Bitmap
  ''' <summary>
  ''' Holds the most recently started show or hide worker; it is reassigned on each toggle and
  ''' earlier threads are not joined.
  ''' </summary>
  Private _ShowHideThread As Thread
  Private _WindowHandle As IntPtr
  Private _WindowText As String
  Private _WindowIcon As Bitmap
  Private _WindowRect As Rectangle
  Private _WindowLastPos As Point
  ''' <summary>
  ''' True while the target is on screen. HideWindow and ShowWindow return early when it already
  ''' holds the state they would set, so a repeated request does nothing.
  ''' </summary>
  Private _WindowVisible As Boolean = True
  Private _NubMode As NUB_MODE = NUB_MODE.Left
  ''' <summary>
  ''' Bounds of the virtual screen spanning all monitors, set in New, Load and on WM_DISPLAYCHANGE;
  ''' every edge clamp in this form reads it.
  ''' </summary>
  Private _RectScreen As Rectangle
  ''' <summary>
  ''' True only while Load sets the tab up; WM_SIZING leaves the size alone then, and HideWindow
  ''' skips its trimming tail.
  ''' </summary>
  Private _Loading As Boolean
  Private _AllowTool As Boolean = True
  ''' <summary>
  ''' Set by the constructor; such a tab hides itself in Load and never loads graphics or starts the
  ''' timer.
  ''' </summary>
  Private _RecoverMode As Boolean
  Private _Active As Boolean
  ''' <summary>
  ''' Set when CalcMode rejects the window; Load stops right after CalcMode, and FormClosed then
  ''' skips restoring the target.
  ''' </summary>
  Private _PreloadClose As Boolean
  ''' <summary>
  ''' Records that HideWindow added WS_EX_LAYERED to the target, so ResetExStyle removes it even if
  ''' fading was switched off meanwhile.
  ''' </summary>
  Private _PreviouslyFaded As Boolean
  ''' <summary>
  ''' Set by a click activation in WndProc; the next left-button mouse move turns it into a
  ''' show/hide toggle unless a WM_MOVING clears it first.
  ''' </summary>
  Private _TriggerMouseSequence As Boolean
  ''' <summary>
  ''' Fires on a thread-pool thread, not the UI thread; UpdateTimer_Elapsed marshals the render
  ''' back.
  ''' </summary>
  Private _UpdateTimer As System.Timers.Timer

#Region "PInvoke Declaration"
  ''' <summary>
  ''' Passed to UpdateLayeredWindow; with AC_SRC_ALPHA and constant alpha 255, each pixel's own
  ''' alpha decides how transparent it is.
  ''' </summary>
  Private Structure BLENDFUNCTION
    Dim BlendOp As Byte
    Dim BlendFlags As Byte
    Dim SourceConstantAlpha As Byte
    Dim AlphaFormat As Byte
  End Structure

  Private Structure POINTAPI
    Dim X As Integer
    Dim Y As Integer
  End Structure

  ''' <summary>
  ''' Same layout as the Win32 RECT, holding right and bottom edges rather than width and height.
  ''' </summary>
  Friend Structure RECT
    Dim Left As Integer
    Dim Top As Integer
    Dim Right As Integer
    Dim Bottom As Integer
  End Structure

  Private Structure ST_SIZE
    Dim cx As Integer
    Dim cy As Integer
  End Structure

  Private Structure WINDOWPOS
    Dim hwnd As Integer
    Dim hWndInsertAfter As Integer
    Dim x As Integer
    Dim y As Integer
    Dim cx As Integer
    Dim cy As Integer
    Dim flags As Integer
  End Structure

  ' WM_MOVING Structure
  Private Structure WM_MOVINGRECT
    Dim Left As Integer
    Dim Top As Integer
    Dim Right As Integer
    Dim Bottom As Integer
  End Structure

  ''' <summary>
  ''' Filled by GetWindowPlacement in ShowWindow, which reads only flags from it.
  ''' </summary>
  Private Structure WINDOWPLACEMENT
    Dim Length As Integer
    Dim flags As Integer
    Dim showCmd As Integer
    Dim ptMinPosition As POINTAPI
    Dim ptMaxPosition As POINTAPI
    Dim rcNormalPosition As RECT
  End Structure

  Enum AnimateStyles
    Slide = &H40000
    Activate = &H20000
    Blend = &H80000
    Hide = &H10000
    Center = &H10
    HOR_Positive = &H1
    HOR_Negative = &H2
    VER_Positive = &H4
    VER_Negative = &H8
  End Enum

  Private Const WM_ACTIVATE As Integer = &H6
  Private Const WA_CLICKACTIVE As Integer = &H2

#End Region

  ''' <summary>
  ''' Where the target is put back when it is shown or minimized in place.
  ''' </summary>
  Public Property WindowLastPos() As Point
    Get
      Return _WindowLastPos
    End Get
    Set(ByVal value As Point)

      ' Points outside the virtual screen are ignored. With a screen spanning 0..1920, X = -400 is
      ' dropped and the old value stays.
      If value.X < _RectScreen.Left Or value.X > _RectScreen.Right Or value.Y < _RectScreen.Top Or value.Y > _RectScreen.Bottom Then
        Exit Property
      End If

      ' While HideWindow has the block set, one assignment is swallowed and the flag is cleared
      ' instead of storing the value.
      If _BlockLastPosChange Then
        _BlockLastPosChange = False
      Else
        _WindowLastPos = value
      End If

    End Set
  End Property
  ''' <summary>
  ''' Rectangle of the target as supplied by the owner; CalcMode and PositionNub read it and nothing
  ''' in this form updates it.
  ''' </summary>
  Public Property WindowRect() As Rectangle
    Get
      Return _WindowRect
    End Get
    Set(ByVal value As Rectangle)
      _WindowRect = value
    End Set
  End Property
  Public Property WindowHandle() As IntPtr
    Get
      Return _WindowHandle
    End Get
    Set(ByVal value As IntPtr)
      _WindowHandle = value
    End Set
  End Property
  Public Property WindowVisible() As Boolean
    Get
      Return _WindowVisible
    End Get
    Set(ByVal value As Boolean)
      _WindowVisible = value
    End Set
  End Property

  ''' <summary>
  ''' Raised by HideWindow around its own move-and-minimize sequence, so a WindowLastPos assignment
  ''' arriving during that sequence is dropped.
  ''' </summary>
  Private _BlockLastPosChange As Boolean
  ''' <summary>
  ''' Two end caps and a stretchable middle, cut from the theme strip by LoadNubGraphics and
  ''' released by FormClosed and RefreshTheme.
  ''' </summary>
  Private _NubLeft As Bitmap, _NubRight As Bitmap, _NubFill As Bitmap
  ''' <summary>
  ''' True when the target already had WS_EX_LAYERED before hiding; ResetExStyle then leaves its
  ''' style untouched so the target keeps its own layering.
  ''' </summary>
  Private _LayeredWindow As Boolean
  Private _NubDisposed As Boolean
  Private Const SW_RESTORE As Integer = 9
  Private Const SW_MAXIMIZE As Integer = 3
  Private Const RDW_INVALIDATE As Integer = &H1
  Private Const RDW_ERASE As Integer = &H4
  Private Const RDW_ALLCHILDREN As Integer = &H80

  <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="GetDC")> _
  Private Shared Function GetDC(ByVal hwnd As IntPtr) As IntPtr
  End Function
  <DllImport("gdi32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="CreateCompatibleDC")> _
  Private Shared Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
  End Function
  <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="GetWindowRect")> _
  Private Shared Function GetWindowRect(ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
  End Function
  <DllImport("gdi32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="SelectObject")> _
  Private Shared Function SelectObject(ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
  End Function
  <DllImport("gdi32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="DeleteObject")> _
  Private Shared Function DeleteObject(ByVal hObject As IntPtr) As IntPtr
  End Function
  <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="ReleaseDC")> _
  Private Shared Function ReleaseDC(ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As IntPtr
  End Function
  <DllImport("gdi32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="SaveDC")> _
  Private Shared Function SaveDC(ByVal hdc As IntPtr) As IntPtr
  End Function
  <DllImport("gdi32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="RestoreDC")> _
  Private Shared Function RestoreDC(ByVal hdc As IntPtr, ByVal nSavedDC As IntPtr) As IntPtr
  End Function
  <DllImport("gdi32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="DeleteDC")> _
  Private Shared Function DeleteDC(ByVal hdc As IntPtr) As IntPtr
  End Function
  <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="UpdateLayeredWindow")> _
  Private Shared Function UpdateLayeredWindow(ByVal hwnd As IntPtr, ByVal hdcDst As IntPtr, ByRef pptDst As POINTAPI, ByRef psize As ST_SIZE, ByVal hdcSrc As IntPtr, ByRef pptSrc As POINTAPI, ByVal crKey As IntPtr, ByRef pblend As BLENDFUNCTION, ByVal dwFlags As Integer) As IntPtr
  End Function
  <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="SetWindowPos")> _
  Private Shared Function SetWindowPos(ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
  End Function
  ''' <summary>
  ''' Handles for the Integer-typed declarations are passed as CInt of the IntPtr handle.
  ''' </summary>
  <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="SetWindowLongA")> _
  Private Shared Function SetWindowLong(ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
  End Function
  <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="GetWindowLongA")> _
  Private Shared Function GetWindowLong(ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="SetParent")> _
  Private Shared Function SetParent(ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
  End Function
  <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="SendMessageA")> _
  Private Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
  End Function
  <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="PlaySoundA")> _
  Private Shared Function PlaySound(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer
  End Function
  <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="RegisterHotKey")> _
  Private Shared Function RegisterHotKey(ByVal hwnd As Integer, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="ReleaseCapture")> _
  Private Shared Function ReleaseCapture() As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="GetWindow")> _
  Private Shared Function GetWindow(ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="FindWindowA")> _
  Private Shared Function FindWindow(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpClassName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpWindowName As String) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="FindWindowExA")> _
  Private Shared Function FindWindowEx(ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpsz1 As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpsz2 As String) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="ShowWindow")> _
  Private Shared Function ShowWindow(ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="RedrawWindow")> _
  Private Shared Function RedrawWindow(ByVal hwnd As Integer, ByRef lprcUpdate As RECT, ByVal hrgnUpdate As Integer, ByVal fuRedraw As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="SetLayeredWindowAttributes")> _
  Private Shared Function SetLayeredWindowAttributes(ByVal hwnd As Integer, ByVal crKey As Integer, ByVal bAlpha As Byte, ByVal dwFlags As Integer) As Integer
  End Function
  <DllImport("user32", SetLastError:=True, EntryPoint:="GetWindowText", CharSet:=CharSet.Auto)> _
  Private Shared Function GetWindowText(ByVal hwnd As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String, ByVal cch As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="GetWindowTextLengthA")> _
  Private Shared Function GetWindowTextLength(ByVal hwnd As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="IsWindow")> _
  Private Shared Function IsWindow(ByVal hwnd As Integer) As Integer
  End Function
  <DllImport("user32.dll", SetLastError:=True, EntryPoint:="GetWindowThreadProcessId")> _
  Private Shared Function GetWindowThreadProcessId(ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="AnimateWindow")> _
  Private Shared Function AnimateWindow(ByVal hwnd As Integer, ByVal dwTime As Integer, ByVal dwFlags As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="GetWindowPlacement")> _
  Private Shared Function GetWindowPlacement(ByVal hwnd As Integer, ByRef lpwndpl As WINDOWPLACEMENT) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="SetActiveWindow")> _
   Private Shared Function SetActiveWindow(ByVal hwnd As Integer) As Integer
  End Function
  <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="SetForegroundWindow")> _
  Private Shared Function SetForegroundWindow(ByVal hwnd As Integer) As Integer
  End Function

  ''' <summary>
  ''' Lets the timer thread run UpdateWindow on the UI thread through Invoke.
  ''' </summary>
  Private Delegate Sub UpdateWindowDelegate()

#Region "Nub Form"

  Private Sub frmNub_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    _Active = True
  End Sub

  ''' <summary>
  ''' Unless CalcMode closed the form before setting anything up, the target is brought back on a
  ''' worker thread and the slices are released.
  ''' </summary>
  Private Sub frmNub_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    If _PreloadClose = False Then
      _ShowHideThread = New Thread(AddressOf Me.ShowWindow)
      _ShowHideThread.Start()
      ' A recover-mode tab never loaded its graphics.
      If _NubLeft IsNot Nothing Then _NubLeft.Dispose()
      _NubLeft = Nothing
      If _NubRight IsNot Nothing Then _NubRight.Dispose()
      _NubRight = Nothing
      If _NubFill IsNot Nothing Then _NubFill.Dispose()
      _NubFill = Nothing
    End If

  End Sub
  ''' <summary>
  ''' Shadows Form.Close so the timer stops before the form goes; FormClosing stops it again for
  ''' closes that bypass this method.
  ''' </summary>
  Public Shadows Sub Close()
    If _UpdateTimer IsNot Nothing Then _UpdateTimer.Stop()
    MyBase.Close()

  End Sub
  Private Sub frmNub_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If _UpdateTimer IsNot Nothing Then _UpdateTimer.Stop()
  End Sub

  Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

  ''' <summary>
  ''' The screen rectangle is captured here too, because a recover-mode tab leaves Load before Load
  ''' would read it.
  ''' </summary>
  Sub New(ByVal RecoverMode As Boolean)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    _RecoverMode = RecoverMode
    _RectScreen = SystemInformation.VirtualScreen

    ' Add any initialization after the InitializeComponent() call.

  End Sub

  ''' <summary>
  ''' Order matters here. CalcMode must run before LoadNubGraphics because the mode picks the strip,
  ''' and LoadNubGraphics sets the form size that the edge pinning and the memory bitmap rely on.
  ''' </summary>
  Private Sub frmNub_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    If _RecoverMode Then
      Me.Visible = False
      Exit Sub
    End If

    _RectScreen = SystemInformation.VirtualScreen
    ' Calculate initial Nub mode based on current Window position
    CalcMode()
    ' CalcMode may have called Close already; nothing else is set up in that case.
    If _PreloadClose Then Exit Sub

    _Loading = True

    ' HWND_TOPMOST with SWP_NOMOVE and SWP_NOSIZE changes only the z-order.
    If NubsSettings.NubsOnTop Then SetWindowPos(Me.Handle.ToInt32, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)

    ' Load Nub images
    LoadNubGraphics()

    ' Set initial window position
    Select Case _NubMode
      ' Only the axis across the chosen edge is pinned here; PositionNub sets the position along
      ' the edge afterwards.
      Case NUB_MODE.Bottom
        Me.Top = _RectScreen.Bottom - Me.Height
      Case NUB_MODE.Top
        Me.Top = _RectScreen.Top
      Case NUB_MODE.Left
        Me.Left = _RectScreen.Left
      Case NUB_MODE.Right
        Me.Left = _RectScreen.Right - Me.Width
    End Select

    ' Create memory bitmap
    _MemoryBitmap = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppArgb)

    ' GetWindowTextLength excludes the terminator, so the buffer holds that many characters and
    ' length + 1 is passed to let GetWindowText write the null. A return of 0 gives an empty
    ' title.
    Dim strLngth As Integer
    Dim strWinText As String
    Dim Ret As Integer
    strLngth = GetWindowTextLength(_WindowHandle)
    strWinText = New String(Chr(0), strLngth)
    Ret = GetWindowText(_WindowHandle, strWinText, strLngth + 1)
    If Ret > 0 Then
      _WindowText = strWinText
    Else
      _WindowText = String.Empty
    End If

    ' Get the default icon of the window's executable
    _WindowIcon = FileIcon.GetDefaultIcon(GetExePathFromHandle(_WindowHandle), False, FileIcon.IconSize.SmallIcon, "").ToBitmap

    ' Hide original Window
    _ShowHideThread = New Thread(AddressOf Me.HideWindow)
    ' Hiding runs on a worker thread so the fade's sleeps do not block the UI.
    _ShowHideThread.Start()

    ' Render Nub for initial display
    UpdateWindow()

    ' Move Nub to initial position
    PositionNub()
    _Loading = False

    ' Create update timer
    _UpdateTimer = New Timers.Timer(100)
    ' Elapsed runs on the thread pool every 100 ms until Close, FormClosing or RefreshTheme stops
    ' the timer.
    AddHandler _UpdateTimer.Elapsed, AddressOf UpdateTimer_Elapsed

    _UpdateTimer.Start()
    ' Passing -1 for both sizes asks Windows to trim this process's working set.
    SetProcessWorkingSetSize(Process.GetCurrentProcess.Handle, -1, -1)

  End Sub

  ''' <summary>
  ''' Re-reads the title on the timer thread, so a renamed target shows within about one tick.
  ''' Invoke then runs UpdateWindow on the UI thread and waits for it; any exception from Invoke,
  ''' for example once the handle is gone, is swallowed.
  ''' </summary>
  Private Sub UpdateTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
    Dim strLngth As Integer
    Dim strWinText As String
    Dim Ret As Integer
    strLngth = GetWindowTextLength(_WindowHandle)
    strWinText = New String(ChrW(0), strLngth)
    Ret = GetWindowText(_WindowHandle, strWinText, strLngth + 1)
    If Ret > 0 Then
      _WindowText = strWinText
    Else
      _WindowText = String.Empty
    End If


    If Me.Disposing OrElse _NubDisposed Then Exit Sub

    Dim d As New UpdateWindowDelegate(AddressOf UpdateWindow)
    Try
      Me.Invoke(d)
    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' A right click opens the tab menu at the cursor. A left click toggles the target and sets the
  ''' Show/Hide menu items to match the state after the toggle.
  ''' </summary>
  Private Sub frmNub_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
    If e.Button = Windows.Forms.MouseButtons.Right Then
      _AllowTool = False
      _TabMenu.Show(Me, e.Location)
    End If

    If e.Button = Windows.Forms.MouseButtons.Left Then
      If _WindowVisible Then
        _ItemShow.Visible = True
        _ItemHide.Visible = False
        _ShowHideThread = New Thread(AddressOf Me.HideWindow)
        _ShowHideThread.Start()
      Else
        _ItemShow.Visible = False
        _ItemHide.Visible = True
        _ShowHideThread = New Thread(AddressOf Me.ShowWindow)
        _ShowHideThread.Start()
      End If
    End If

  End Sub

  ''' <summary>
  ''' Holding the left button hands the drag to Windows. After capture is released, WM_NCLBUTTONDOWN
  ''' with HTCAPTION starts the system move loop as if the title bar were dragged. SendMessage
  ''' returns when the drag ends, and WndProc constrains each step through WM_MOVING.
  ''' </summary>
  Private Sub frmNub_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    If e.Button = System.Windows.Forms.MouseButtons.Left Then
      ReleaseCapture()
      SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
    End If

    ' Reached after any drag has returned. If no WM_MOVING cleared the flag, the activating click
    ' is replayed as a toggle.
    If _TriggerMouseSequence Then
      If e.Button = Windows.Forms.MouseButtons.Left Then
        frmNub_MouseClick(sender, e)
      End If

      _TriggerMouseSequence = False
    End If

  End Sub

#End Region

#Region "Menu Items"

  Private Sub _ItemCloseTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ItemCloseTab.Click
    Close()
  End Sub

  ''' <summary>
  ''' Shows the target on a worker thread and sets the menu to offer Hide.
  ''' </summary>
  Public Sub RestoreWindow()
    _ShowHideThread = New Thread(AddressOf Me.ShowWindow)
    _ShowHideThread.Start()
    _ItemShow.Visible = False
    _ItemHide.Visible = True

  End Sub

  ''' <summary>
  ''' Must run after a normal Load, since _UpdateTimer is used without a check.
  ''' </summary>
  Public Sub RefreshTheme()

    If Me.Disposing Then Exit Sub

    ' The timer is stopped first so no tick renders while the slices are disposed and rebuilt.
    _UpdateTimer.Stop()

    If _NubLeft IsNot Nothing Then
      _NubLeft.Dispose()
      _NubLeft = Nothing
    End If

    If _NubRight IsNot Nothing Then
      _NubRight.Dispose()
      _NubRight = Nothing
    End If

    If _NubFill IsNot Nothing Then
      _NubFill.Dispose()
      _NubFill = Nothing
    End If

    ' LoadNubGraphics resets the form to the new strip's size, so the tab is redrawn and then
    ' re-pinned to its edge.
    LoadNubGraphics()

    UpdateWindow()

    Select Case _NubMode
      Case NUB_MODE.Bottom
        Me.Top = _RectScreen.Bottom - Me.Height
      Case NUB_MODE.Top
        Me.Top = _RectScreen.Top
      Case NUB_MODE.Left
        Me.Left = _RectScreen.Left
      Case NUB_MODE.Right
        Me.Left = _RectScreen.Right - Me.Width
    End Select

    _UpdateTimer.Start()

  End Sub
  Private Sub _ItemShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ItemShow.Click
    _ItemShow.Visible = False
    _ItemHide.Visible = True
    _ShowHideThread = New Thread(AddressOf Me.ShowWindow)
    _ShowHideThread.Start()
  End Sub

  Private Sub _ItemHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ItemHide.Click
    _ItemShow.Visible = True
    _ItemHide.Visible = False
    _ShowHideThread = New Thread(AddressOf Me.HideWindow)
    _ShowHideThread.Start()
  End Sub

#End Region

#Region "Nub Draw Methods"
  ''' <summary>
  ''' Returns the low 16 bits, sign-extended when bit 15 is set: &amp;H00010002 gives 2, and
  ''' &amp;H0000FFFF gives -1.
  ''' </summary>
  Private Function LoWord(ByVal DWord As Long) As Integer
    If DWord And &H8000& Then
      LoWord = DWord Or &HFFFF0000
    Else
      LoWord = DWord And &HFFFF&
    End If
  End Function

  ''' <summary>
  ''' WM_SIZING and WM_MOVING carry a rectangle the handler edits and writes back before base
  ''' processing, so Windows applies the edited one. Every message still reaches MyBase.WndProc.
  ''' </summary>
  Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

    Select Case m.Msg

      Case WM_ACTIVATE
        ' Trigger mouse down sequence if activated via mouse
        Dim fActive As Integer = LoWord(m.WParam)
        If fActive = WA_CLICKACTIVE Then _TriggerMouseSequence = True

      Case WM_DISPLAYCHANGE
        ' Monitor layout or resolution changed, so later clamps use the new bounds.
        _RectScreen = SystemInformation.VirtualScreen

      Case WM_SIZING
        ' Prevent user resizing (maybe this isn't the most efficient method?)
        If _Loading Then Exit Select

        ' The rectangle Windows proposes; the changed one is written back below.
        Dim MovingRect As WM_MOVINGRECT = CType(m.GetLParam(GetType(WM_MOVINGRECT)), WM_MOVINGRECT)
        ' Thickness is clamped to the slice size, and Top mode is also pinned to the screen top.
        ' Example: in Top mode with a 30 px slice and a screen top of 0, any resize yields Top 0
        ' and Bottom 30.
        With MovingRect
          Select Case _NubMode
            Case NUB_MODE.Top
              .Top = _RectScreen.Top
              .Bottom = .Top + _NubLeft.Height
            Case NUB_MODE.Bottom
              .Bottom = .Top + _NubLeft.Height
            Case NUB_MODE.Left, NUB_MODE.Right
              .Right = .Left + _NubLeft.Width
          End Select
        End With

        ' Copies the edited rectangle back into the buffer lParam points to; without this only the
        ' local copy would change.
        System.Runtime.InteropServices.Marshal.StructureToPtr(MovingRect, m.LParam, True)

      Case WM_MOVING
        ' Force Nub in bounds and prevent horizontal movement
        _TriggerMouseSequence = False

        ' The rectangle Windows proposes; the changed one is written back below.
        Dim MovingRect As WM_MOVINGRECT = CType(m.GetLParam(GetType(WM_MOVINGRECT)), WM_MOVINGRECT)
        ' The axis across the edge is fixed and the other stays free. Example: in Bottom mode with
        ' the screen bottom at 1080 and a 30 px tab, Top is forced to 1050 and Bottom to 1080
        ' while horizontal dragging still works.
        With MovingRect
          Select Case _NubMode
            Case NUB_MODE.Bottom
              .Top = _RectScreen.Bottom - Me.Height
              .Bottom = .Top + Me.Height
            Case NUB_MODE.Top
              .Top = _RectScreen.Top
              .Bottom = .Top + _NubLeft.Height
            Case NUB_MODE.Left
              .Left = _RectScreen.Left
              .Right = _RectScreen.Left + _NubLeft.Width
            Case NUB_MODE.Right
              .Left = _RectScreen.Right - Me.Width
              .Right = .Left + Me.Width
          End Select
        End With

        System.Runtime.InteropServices.Marshal.StructureToPtr(MovingRect, m.LParam, True)

      Case Else

    End Select

    MyBase.WndProc(m)

  End Sub
  ''' <summary>
  ''' Loads an embedded image named "Nubs." plus FileName from the calling assembly; returns Nothing
  ''' when the resource is absent or cannot be read as a bitmap.
  ''' </summary>
  Public Shared Function GetResource(ByVal FileName As String) As Image
    Try

      Dim myAssembly As Assembly = Assembly.GetCallingAssembly()
      Dim str As Stream = myAssembly.GetManifestResourceStream("Nubs." & FileName)
      If str IsNot Nothing Then
        Return New Bitmap(str)
      End If
    Catch ex As Exception

    End Try

    Return Nothing

  End Function
  ''' <summary>
  ''' Maps a window to the path of its process's main module. An invalid window, an ended process or
  ''' a refused access (MainModule raises Win32Exception) all give an empty string.
  ''' </summary>
  Private Function GetExePathFromHandle(ByVal Handle As Integer) As String
    Dim p As Process = Nothing
    Dim pm As ProcessModule = Nothing

    Try
      ' Stale handles are caught here before a process lookup is attempted.
      If IsWindow(Handle) = 0 Then Return String.Empty

      Dim pId As Integer
      GetWindowThreadProcessId(Handle, pId)

      p = Process.GetProcessById(pId)
      pm = p.MainModule

      Return pm.FileName
    Catch ex As InvalidOperationException
      Return String.Empty
    Catch ex As ArgumentException
      Return String.Empty
    Catch ex As Win32Exception
      Return String.Empty
    Finally
      ' Both objects are released on every path, including the early returns.
      If p IsNot Nothing Then p.Dispose()
      If pm IsNot Nothing Then pm.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Cuts the strip for the current edge into three slices, each copied into a bitmap the size of
  ''' its theme rectangle. Horizontal modes use the Horz rectangles and vertical modes the Vert
  ''' ones.
  ''' </summary>
  Private Sub LoadNubGraphics()
    Dim RectFMiddle As RectangleF
    Dim RectFLeft As RectangleF
    Dim RectFRight As RectangleF

    Dim b As Bitmap

    Select Case _NubMode
      Case NUB_MODE.Bottom
        b = ActiveTheme.NubBottom
        RectFMiddle = ActiveTheme.HorzMiddleRect
        RectFLeft = ActiveTheme.HorzLeftRect
        RectFRight = ActiveTheme.HorzRightRect
      Case NUB_MODE.Top
        b = ActiveTheme.NubTop
        RectFMiddle = ActiveTheme.HorzMiddleRect
        RectFLeft = ActiveTheme.HorzLeftRect
        RectFRight = ActiveTheme.HorzRightRect
      Case NUB_MODE.Left
        b = ActiveTheme.NubLeft
        RectFMiddle = ActiveTheme.VertMiddleRect
        RectFLeft = ActiveTheme.VertLeftRect
        RectFRight = ActiveTheme.VertRightRect
      Case NUB_MODE.Right
        b = ActiveTheme.NubRight
        RectFMiddle = ActiveTheme.VertMiddleRect
        RectFLeft = ActiveTheme.VertLeftRect
        RectFRight = ActiveTheme.VertRightRect
    End Select

    _NubLeft = New Bitmap(CInt(RectFLeft.Width), CInt(RectFLeft.Height), Imaging.PixelFormat.Format32bppArgb)
    _NubRight = New Bitmap(CInt(RectFRight.Width), CInt(RectFRight.Height), Imaging.PixelFormat.Format32bppArgb)
    Select Case _NubMode
      Case NUB_MODE.Top, NUB_MODE.Bottom
        _NubFill = New Bitmap(CInt(RectFMiddle.Width), CInt(RectFMiddle.Height), Imaging.PixelFormat.Format32bppArgb)
        ' The offset is negated so drawing the whole strip shifts the wanted slice to the bitmap
        ' origin. With a middle rectangle at X = 20, the strip is drawn at -20 and strip column 20
        ' lands in column 0.
        RectFMiddle.X = -1 * RectFMiddle.X
        RectFRight.X = -1 * RectFRight.X
      Case NUB_MODE.Left, NUB_MODE.Right
        _NubFill = New Bitmap(CInt(RectFMiddle.Width), CInt(RectFMiddle.Height), Imaging.PixelFormat.Format32bppArgb)
        RectFMiddle.Y = -1 * RectFMiddle.Y
        RectFRight.Y = -1 * RectFRight.Y
    End Select

    ' The form takes the full strip size, which serves as the draw size below so the strip is not
    ' scaled; Load also sizes the memory bitmap from it.
    Me.Width = b.Width
    Me.Height = b.Height

    Dim g As Graphics = Graphics.FromImage(_NubLeft)
    g.DrawImage(b, RectFLeft.X, RectFLeft.Y, Me.Width, Me.Height)
    g.Dispose()

    g = Graphics.FromImage(_NubFill)
    g.DrawImage(b, RectFMiddle.X, RectFMiddle.Y, Me.Width, Me.Height)
    g.Dispose()

    g = Graphics.FromImage(_NubRight)
    g.DrawImage(b, RectFRight.X, RectFRight.Y, Me.Width, Me.Height)
    g.Dispose()

  End Sub

  ''' <summary>
  ''' Composes one frame into g: end caps, a middle stretched to fit the title, the title itself and
  ''' the icon. It also resizes the form along its edge to the length it draws.
  ''' </summary>
  Private Sub DrawNub(ByRef g As Graphics)
    Dim gContainer As System.Drawing.Drawing2D.GraphicsContainer = g.BeginContainer

    Dim IconDestPoint As Point
    Dim TextRectangle As SizeF
    Dim sf As New StringFormat

    sf.Trimming = StringTrimming.EllipsisCharacter
    sf.FormatFlags = StringFormatFlags.FitBlackBox
    ' Title width plus 4 px of padding; this is also the first guess for the middle length nFill.
    TextRectangle = g.MeasureString(_WindowText, ThemeFont)
    TextRectangle.Width = TextRectangle.Width + 4
    Dim nFill As Integer = CInt(TextRectangle.Width)
    ' When the theme's text rectangle starts before the middle rectangle, nFill shrinks by that
    ' gap. Example: text X 30, middle X 40 and a 100 px title give nFill 90. The drawn text is
    ' then capped to the text rectangle's length along the edge (its height for side tabs).
    Select Case _NubMode
      Case NUB_MODE.Bottom
        If Not ActiveTheme.TextBottomRect = ActiveTheme.HorzMiddleRect Then
          Dim x As Integer = ActiveTheme.TextBottomRect.X - ActiveTheme.HorzMiddleRect.X
          If x < 0 Then nFill += x
        End If

        If TextRectangle.Width > ActiveTheme.TextBottomRect.Width Then TextRectangle.Width = ActiveTheme.TextBottomRect.Width

      Case NUB_MODE.Top
        If Not ActiveTheme.TextTopRect = ActiveTheme.HorzMiddleRect Then
          Dim x As Integer = ActiveTheme.TextTopRect.X - ActiveTheme.HorzMiddleRect.X
          If x < 0 Then nFill += x
        End If

        If TextRectangle.Width > ActiveTheme.TextTopRect.Width Then TextRectangle.Width = ActiveTheme.TextTopRect.Width

      Case NUB_MODE.Left
        If Not ActiveTheme.TextLeftRect = ActiveTheme.VertMiddleRect Then
          Dim y As Integer = ActiveTheme.TextLeftRect.Y - ActiveTheme.VertMiddleRect.Y
          If y < 0 Then nFill += y
        End If

        If TextRectangle.Width > ActiveTheme.TextLeftRect.Height Then TextRectangle.Width = ActiveTheme.TextLeftRect.Height

      Case NUB_MODE.Right
        If Not ActiveTheme.TextRightRect = ActiveTheme.VertMiddleRect Then
          Dim y As Integer = ActiveTheme.TextRightRect.Y - ActiveTheme.VertMiddleRect.Y
          If y < 0 Then nFill += y
        End If

        If TextRectangle.Width > ActiveTheme.TextRightRect.Height Then TextRectangle.Width = ActiveTheme.TextRightRect.Height
    End Select
    ' The memory bitmap is reused each frame, so clearing removes a previous, longer title.
    g.Clear(Color.Transparent)

    g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
    g.TextContrast = 12
    Dim sbFont As New SolidBrush(ThemeFontColor)

    Dim TextX, TextY As Integer
    Select Case _NubMode
      Case NUB_MODE.Top, NUB_MODE.Bottom

        Select Case _NubMode
          Case NUB_MODE.Bottom
            TextX = ActiveTheme.TextBottomRect.X
            TextY = ActiveTheme.TextBottomRect.Y
          Case NUB_MODE.Top
            TextX = ActiveTheme.TextTopRect.X
            TextY = ActiveTheme.TextTopRect.Y
        End Select

        ' Example: caps of 12 and 14 px, a 300 px fill and nFill 90 give a form width of 116.
        If nFill > _NubFill.Width Then nFill = _NubFill.Width
        Me.Width = _NubLeft.Width + _NubRight.Width + nFill

        g.DrawImage(_NubLeft, ActiveTheme.HorzLeftRect.X, ActiveTheme.HorzLeftRect.Y, _NubLeft.Width, _NubLeft.Height)
        g.DrawImage(_NubFill, ActiveTheme.HorzMiddleRect.X, ActiveTheme.HorzMiddleRect.Y, nFill, _NubFill.Height)
        ' The right cap starts where the drawn middle ends, at the middle's X plus nFill.
        g.DrawImage(_NubRight, ActiveTheme.HorzMiddleRect.X + nFill, ActiveTheme.HorzRightRect.Y, _NubRight.Width, _NubRight.Height)
        g.DrawString(_WindowText, ThemeFont, sbFont, New Rectangle(TextX, TextY, CInt(TextRectangle.Width), CInt(TextRectangle.Height)), sf)

      Case NUB_MODE.Left, NUB_MODE.Right

        Select Case _NubMode
          Case NUB_MODE.Left
            TextX = ActiveTheme.TextLeftRect.X
            TextY = ActiveTheme.TextLeftRect.Y
          Case NUB_MODE.Right
            TextX = ActiveTheme.TextRightRect.X
            TextY = ActiveTheme.TextRightRect.Y
        End Select

        If nFill > _NubFill.Height Then nFill = _NubFill.Height
        Me.Height = _NubLeft.Height + _NubRight.Height + nFill

        ' The title runs down the tab, a quarter turn clockwise, so the width and height of the
        ' text rectangle are swapped. The turn is made by the transform: libgdiplus garbles
        ' StringFormatFlags.DirectionVertical.

        g.DrawImage(_NubLeft, ActiveTheme.VertLeftRect.X, ActiveTheme.VertLeftRect.Y, _NubLeft.Width, _NubLeft.Height)
        g.DrawImage(_NubFill, ActiveTheme.VertMiddleRect.X, ActiveTheme.VertMiddleRect.Y, _NubFill.Width, nFill)
        g.DrawImage(_NubRight, ActiveTheme.VertRightRect.X, ActiveTheme.VertMiddleRect.Y + nFill, _NubRight.Width, _NubRight.Height)
        ' Rotating 90 degrees sends the text's height toward negative X, so shifting by that
        ' height keeps the text inside TextX .. TextX + height.
        g.TranslateTransform(TextX + CInt(TextRectangle.Height), TextY)
        g.RotateTransform(90)
        g.DrawString(_WindowText, ThemeFont, sbFont, New Rectangle(0, 0, CInt(TextRectangle.Width), CInt(TextRectangle.Height)), sf)

    End Select

    ' Ending the container undoes the translate and rotate, so the icon is drawn upright at its
    ' theme position.
    g.EndContainer(gContainer)

    sbFont.Dispose()
    sbFont = Nothing

    Select Case _NubMode
      Case NUB_MODE.Bottom
        IconDestPoint = ActiveTheme.IconBottomPos
      Case NUB_MODE.Top
        IconDestPoint = ActiveTheme.IconTopPos
      Case NUB_MODE.Left
        IconDestPoint = ActiveTheme.IconLeftPos
      Case NUB_MODE.Right
        IconDestPoint = ActiveTheme.IconRightPos
    End Select

    If NubsSettings.HideNubIcon = False Then
      ' The icon is always drawn at 16 x 16, whatever size the bitmap holds.
      g.DrawImage(_WindowIcon, IconDestPoint.X, IconDestPoint.Y, 16, 16)
    End If

    gContainer = Nothing

  End Sub

  ''' <summary>
  ''' Renders the tab and pushes it to the screen as a per-pixel-alpha layered window at the form's
  ''' current position and size.
  ''' </summary>
  Public Overridable Sub UpdateWindow()
    ' Easy multiple instance check..
    Dim mMutex As New Mutex(False, "POST_WATCH_MUTEX")
    If mMutex.WaitOne(100, False) = False Then
      mMutex.Close()
      mMutex = Nothing
      Exit Sub
    End If

    If Me.Disposing Then Exit Sub

    ' Load or a recover-mode tab may not have created the bitmap yet.
    If _MemoryBitmap Is Nothing Then Exit Sub
    If _MemoryBitmap.PixelFormat = Imaging.PixelFormat.Undefined Then Exit Sub

    Dim hMemDC As IntPtr = CreateCompatibleDC(IntPtr.Zero)
    Dim OldSelectedObjectptr As IntPtr
    Dim pointSource As New POINTAPI
    Dim topPos As New POINTAPI
    Dim size As New ST_SIZE
    Dim blender As New BLENDFUNCTION

    ' Position and size are read before DrawNub resizes the form, so a width change from DrawNub
    ' reaches the screen on the next render.
    topPos.X = Me.Left
    topPos.Y = Me.Top

    size.cy = Me.Height
    size.cx = Me.Width
    blender.BlendOp = AC_SRC_OVER
    blender.BlendFlags = 0
    blender.SourceConstantAlpha = 255
    blender.AlphaFormat = AC_SRC_ALPHA
    pointSource.X = 0
    pointSource.Y = 0

    Dim gMem As Graphics = Graphics.FromImage(_MemoryBitmap)
    DrawNub(gMem)
    gMem.Dispose()
    gMem = Nothing


    ' Set source Bitmap
    Dim screenBitmapHandle As IntPtr = IntPtr.Zero
    ' A fully transparent background colour keeps the ARGB alpha in the GDI bitmap that
    ' UpdateLayeredWindow blends.
    screenBitmapHandle = _MemoryBitmap.GetHbitmap(Color.FromArgb(0))

    OldSelectedObjectptr = IntPtr.Zero
    ' The bitmap is selected into the memory DC as the source; the old selection is restored below
    ' before the bitmap is deleted, since GDI does not delete a selected bitmap.
    OldSelectedObjectptr = SelectObject(hMemDC, screenBitmapHandle)

    Try
      ' ULW_ALPHA with the blend above uses per-pixel alpha, and passing topPos also moves the
      ' window to Left, Top.
      UpdateLayeredWindow(Me.Handle, IntPtr.Zero, topPos, size, hMemDC, pointSource, IntPtr.Zero, blender, ULW_ALPHA)
    Catch ex As ObjectDisposedException

    Catch ex As Exception

    End Try

    SelectObject(hMemDC, OldSelectedObjectptr)

    DeleteObject(screenBitmapHandle)
    DeleteObject(OldSelectedObjectptr)
    ReleaseDC(IntPtr.Zero, hMemDC)
    DeleteDC(hMemDC)

    hMemDC = Nothing
    OldSelectedObjectptr = Nothing
    screenBitmapHandle = Nothing
    blender = Nothing
    pointSource = Nothing
    topPos = Nothing
    size = Nothing

    mMutex.ReleaseMutex()
    mMutex.Close()
    mMutex = Nothing

  End Sub

  ''' <summary>
  ''' Replaces the whole extended style. WS_EX_LAYERED is required for UpdateLayeredWindow, and
  ''' WS_EX_TOOLWINDOW keeps the tab off the taskbar.
  ''' </summary>
  Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
    Get
      ' Force layered window
      Dim Params As CreateParams = MyBase.CreateParams
      Params.ExStyle = (WS_EX_TOOLWINDOW Or WS_EX_LAYERED)
      Return Params
    End Get
  End Property

#End Region

#Region "Window Management"
  ''' <summary>
  ''' Hides the target again on a worker thread and sets the menu to offer Show.
  ''' </summary>
  Public Sub RenubWindow(ByVal CurrentPos As Rectangle)
    _ShowHideThread = New Thread(AddressOf Me.HideWindow)
    _ShowHideThread.Start()
    _ItemHide.Visible = False
    _ItemShow.Visible = True

  End Sub
  ''' <summary>
  ''' Runs on a worker thread. It optionally fades the target out, then hides it outright or
  ''' minimizes it at its remembered position, depending on HideFromTaskbar.
  ''' </summary>
  Public Sub HideWindow()
    ' don't hide it if it's hidden already
    If _WindowVisible = False Then Exit Sub
    ' don't do jack if Window handle is invalid!
    If _WindowHandle = 0 Then Exit Sub

    _WindowVisible = False

    ' The current extended style decides whether to record the target's own layering or to add
    ' layering so it can fade.
    Dim hWndStyle As Integer
    hWndStyle = GetWindowLong(CInt(_WindowHandle), GWL_EXSTYLE)
    ' Check for defined WS_EX_LAYERED in current style

    If hWndStyle And WS_EX_LAYERED Then
      _LayeredWindow = True
    ElseIf NubsSettings.FadeWindows Then
      ' Add it if not there and we are to use transparency
      hWndStyle = hWndStyle Or WS_EX_LAYERED
      SetWindowLong(CInt(_WindowHandle), GWL_EXSTYLE, hWndStyle)
      _PreviouslyFaded = True
    End If

    ' Fading needs WS_EX_LAYERED on the target, which the block above ensures whenever FadeWindows
    ' is on.
    If NubsSettings.FadeWindows Then Fade(False)

    ' hiding from taskbar
    If NubsSettings.HideFromTaskbar Then
      ShowWindow(CInt(_WindowHandle), SW_HIDE)
    Else
      ' Hidden first so the move is not seen, then moved back to the remembered spot, minimized
      ' and shown, which leaves a minimized taskbar entry.
      ShowWindow(CInt(_WindowHandle), SW_HIDE)
      _BlockLastPosChange = True
      ShowWindowLastPos()
      ShowWindow(CInt(_WindowHandle), SW_MINIMIZE)
      ShowWindow(CInt(_WindowHandle), SW_SHOW)
    End If

    ' During Load the method stops here, skipping the trim and leaving _BlockLastPosChange as it
    ' is.
    If _Loading Then Exit Sub
    SetProcessWorkingSetSize(Process.GetCurrentProcess.Handle, -1, -1)

    _BlockLastPosChange = False

  End Sub
  ''' <summary>
  ''' Forces the visible flag off so ShowWindow does its full restore, then closes the tab; the
  ''' ShowWindow started by FormClosed then sees the target visible and only resets the style.
  ''' </summary>
  Public Sub RecoverWindow()
    _WindowVisible = False
    ShowWindow()
    Me.Close()
  End Sub

  ''' <summary>
  ''' The parameterless overload; calls with a handle and a command resolve to the user32
  ''' ShowWindow.
  ''' </summary>
  Private Sub ShowWindow()
    If _WindowVisible Then
      ResetExStyle()
      Exit Sub
    End If
    ' don't do jack if Window handle is invalid!
    If _WindowHandle = 0 Then Exit Sub

    _WindowVisible = True

    Dim wStatus As New WINDOWPLACEMENT
    GetWindowPlacement(_WindowHandle, wStatus)
    Dim nCmd As Integer = SW_RESTORE

    ' When the placement says the target restores to maximized, it is maximized and not moved;
    ' otherwise it is restored and placed at WindowLastPos.
    If wStatus.flags = WPF_RESTORETOMAXIMIZED Then nCmd = SW_MAXIMIZE
    ShowWindow(CInt(_WindowHandle), nCmd)
    ShowWindow(CInt(_WindowHandle), SW_SHOW)
    If nCmd <> SW_MAXIMIZE Then ShowWindowLastPos()
    ' After a faded hide the target sits at alpha 0, and this ramps it back to 255.
    If NubsSettings.FadeWindows Then Fade(True)

    ' Reset Layered Style
    ResetExStyle()
    ' Cleared only after ResetExStyle has used it.
    _PreviouslyFaded = False

    ' Repaint
    RedrawWindow(CInt(_WindowHandle), Nothing, 0, RDW_UPDATENOW Or RDW_ALLCHILDREN Or RDW_ERASE Or RDW_INVALIDATE)

    SetProcessWorkingSetSize(Process.GetCurrentProcess.Handle, -1, -1)

  End Sub

  ''' <summary>
  ''' Removes WS_EX_LAYERED from the target unless the target had it before hiding, or fading is off
  ''' and this form never added it.
  ''' </summary>
  Private Sub ResetExStyle()
    If _LayeredWindow Then Exit Sub
    If NubsSettings.FadeWindows = False And _PreviouslyFaded = False Then Exit Sub

    Dim hWndStyle As Integer
    hWndStyle = GetWindowLong(CInt(_WindowHandle), GWL_EXSTYLE)
    hWndStyle = hWndStyle And Not WS_EX_LAYERED
    SetWindowLong(CInt(_WindowHandle), GWL_EXSTYLE, hWndStyle)

  End Sub

  ''' <summary>
  ''' SWP_NOSIZE and SWP_NOZORDER make this a pure move; focus is handed to the target only when
  ''' ShowWindowFocus is on.
  ''' </summary>
  Private Sub ShowWindowLastPos()
    SetWindowPos(CInt(_WindowHandle), HWND_TOP, _WindowLastPos.X, _WindowLastPos.Y, 0, 0, SWP_NOSIZE Or SWP_NOZORDER)

    If NubsSettings.ShowWindowFocus Then
      SetForegroundWindow(CInt(_WindowHandle))
      SetActiveWindow(CInt(_WindowHandle))
    End If

  End Sub

  ''' <summary>
  ''' Steps the target's layered alpha by 20, sleeping 200 ms after the first step and 20 ms after
  ''' each later one.
  ''' </summary>
  Public Sub Fade(ByVal show As Boolean)
    Dim waitTime As Integer = 200
    Dim StartValue As Integer
    Dim EndValue As Integer
    Dim iStep As Integer
    Dim iCurrent As Integer

    If show Then
      StartValue = 0
      EndValue = 255
      iStep = 20
    Else
      StartValue = 255
      EndValue = 0
      iStep = (-20)
    End If

    Dim tFirst As Boolean = True

    ' Showing sets 0, 20, ... 240 and hiding sets 255, 235, ... 15, so neither loop reaches its
    ' end value.
    For iCurrent = StartValue To EndValue Step iStep
      SetLayeredWindowAttributes(CInt(_WindowHandle), 0, CByte(iCurrent), LWA_ALPHA)
      Thread.Sleep(waitTime)
      If tFirst Then
        tFirst = False
        waitTime = 20
      End If
    Next
    ' The loop leaves the counter one step past the end (260 or -5); one more step gives 280 or
    ' -25, which is clamped to 255 or 0 so the final call lands exactly on the end value.
    iCurrent += iStep
    If iCurrent > 255 Then iCurrent = 255
    If iCurrent < 0 Then iCurrent = 0
    SetLayeredWindowAttributes(CInt(_WindowHandle), 0, CByte(iCurrent), LWA_ALPHA)

  End Sub


#End Region

#Region "Nub Algorithm"

  Public Enum NUB_MODE
    Left
    Right
    Top
    Bottom
  End Enum

  ''' <summary>
  ''' Chooses the edge the window overshoots most and closes the form when that edge is disabled or
  ''' the overshoot is below NubDistance.
  ''' </summary>
  Private Sub CalcMode()
    Dim nDiffL As Integer
    Dim nDiffR As Integer
    Dim nDiffT As Integer
    Dim nDiffB As Integer
    Dim nQuit As Boolean

    ' If Window extends past the screen edge by at least NubDistance,
    ' then make it a nub.
    Dim nArr(3) As Integer
    ' Each difference is how far the window extends past that screen edge, or 0. Example: screen
    ' 0..1920 and a window from -300 to 500 give nDiffL 300 and 0 for the rest.
    If _WindowRect.Left < _RectScreen.Left Then nDiffL = Math.Abs(_RectScreen.Left - _WindowRect.Left)
    If _WindowRect.Right > _RectScreen.Right Then nDiffR = _WindowRect.Right - _RectScreen.Right
    If _WindowRect.Top < _RectScreen.Top Then nDiffT = Math.Abs(_RectScreen.Top - _WindowRect.Top)
    If _WindowRect.Bottom > _RectScreen.Bottom Then nDiffB = _WindowRect.Bottom - _RectScreen.Bottom

    nArr(0) = nDiffL
    nArr(1) = nDiffR
    nArr(2) = nDiffT
    nArr(3) = nDiffB
    ' After sorting, nArr(3) is the largest overshoot; Select Case takes the first match in the
    ' order left, right, top, bottom, so ties go to the earlier edge.
    Array.Sort(nArr)
    Select Case nArr(3)
      Case nDiffL
        If Not NubsSettings.EdgeLeft Then nQuit = True
        If Math.Abs(nDiffL) < NubsSettings.NubDistance Then nQuit = True
        _NubMode = NUB_MODE.Left
      Case nDiffR
        If Not NubsSettings.EdgeRight Then nQuit = True
        If Math.Abs(nDiffR) < NubsSettings.NubDistance Then nQuit = True
        _NubMode = NUB_MODE.Right
      Case nDiffT
        If Not NubsSettings.EdgeTop Then nQuit = True
        If Math.Abs(nDiffT) < NubsSettings.NubDistance Then nQuit = True
        _NubMode = NUB_MODE.Top
      Case nDiffB
        If Not NubsSettings.EdgeBottom Then nQuit = True
        If Math.Abs(nDiffB) < NubsSettings.NubDistance Then nQuit = True
        _NubMode = NUB_MODE.Bottom
    End Select

    ' Closing here makes Load stop straight after CalcMode, and FormClosed does not restore the
    ' target.
    If nQuit Then
      _PreloadClose = True
      Me.Close()
    End If

  End Sub

  ''' <summary>
  ''' Centres the tab on the window's near edge along the docked side, or on the far edge when the
  ''' near one is off screen, then clamps it inside the screen. Example: a window from -400 to 600
  ''' with a 200 px tab puts Left at 500.
  ''' </summary>
  Private Sub PositionNub()
    Select Case _NubMode
      Case NUB_MODE.Top, NUB_MODE.Bottom
        If _WindowRect.Left < _RectScreen.Left Then
          Me.Left = CInt(_WindowRect.Right - (Me.Width / 2))
        Else
          Me.Left = CInt(_WindowRect.Left - (Me.Width / 2))
        End If
        ' Clamping keeps the whole tab visible: a centre near the screen edge would otherwise push
        ' half of it off.
        If Me.Left < _RectScreen.Left Then Me.Left = _RectScreen.Left
        If Me.Right > _RectScreen.Right Then Me.Left = _RectScreen.Right - Me.Width
      Case NUB_MODE.Left, NUB_MODE.Right
        If _WindowRect.Top < _RectScreen.Top Then
          Me.Top = CInt(_WindowRect.Bottom - (Me.Height / 2))
        Else
          Me.Top = CInt(_WindowRect.Top - (Me.Height / 2))
        End If
        If Me.Top < _RectScreen.Top Then Me.Top = _RectScreen.Top
        If Me.Bottom > _RectScreen.Bottom Then Me.Top = _RectScreen.Bottom - Me.Height
    End Select


  End Sub

#End Region

End Class
