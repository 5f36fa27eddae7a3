Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports System.Windows.Forms

Module modMain

    ' Keeps track of the application path
    Friend ApplicationPath As String
    Friend NubsSettings As New AppSettings

    ' The tray icon, the open nubs by window handle, each window's rectangle at the last poll and
    ' its last position wholly inside the virtual screen
    Private _TrayIcon As NotifyIcon
    Private _Nubs As New Dictionary(Of Integer, frmNub)
    Private _LastRects As New Dictionary(Of Integer, Rectangle)
    Private _InsidePos As New Dictionary(Of Integer, Point)

    Private Delegate Function EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Boolean
    Private Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As Integer) As Integer
    Private Declare Function IsWindowVisible Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function GetWindowRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As frmNub.RECT) As Integer
    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpdwProcessId As Integer) As Integer

    Sub Main()
        ApplicationPath = Application.StartupPath
        ThemeFont = New Font("Tahoma", 11.0!, FontStyle.Regular, GraphicsUnit.World)
        ThemeFontColor = Color.Black
        ActiveTheme = ThemeToolbox.LoadDefaultTheme()

        Dim TrayMenu As New ContextMenuStrip
        TrayMenu.Items.Add("Options...", Nothing, AddressOf Options_Click)
        TrayMenu.Items.Add("Exit", Nothing, AddressOf Exit_Click)
        _TrayIcon = New NotifyIcon With {.Icon = My.Resources.NubsTray, .Text = "Nubs", .ContextMenuStrip = TrayMenu, .Visible = True}

        Dim Watcher As New Windows.Forms.Timer With {.Interval = 250}
        AddHandler Watcher.Tick, AddressOf Watcher_Tick
        Watcher.Start()

        Application.Run()
    End Sub

    Private Sub Options_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Options As New _Config
        ' OK may have changed the theme, so every open nub is redrawn.
        If Options.ShowDialog() = DialogResult.OK Then
            For Each Nub As frmNub In _Nubs.Values
                Nub.RefreshTheme()
            Next
        End If
        Options.Dispose()
    End Sub

    Private Sub Exit_Click(ByVal sender As Object, ByVal e As EventArgs)
        For Each Nub As frmNub In New List(Of frmNub)(_Nubs.Values)
            Nub.RecoverWindow()
        Next
        _TrayIcon.Visible = False
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Polls the other programs' top-level windows and acts on each whose rectangle changed since
    ''' the last poll: a visible one with no nub that now reaches past the virtual screen gets one,
    ''' placed back where it last lay inside the screen; a nubbed one takes its new position inside
    ''' the screen, and is hidden again when past it.
    ''' </summary>
    Private Sub Watcher_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim Screen As Rectangle = SystemInformation.VirtualScreen
        Dim OwnId As Integer = Process.GetCurrentProcess.Id
        Dim Rects As New Dictionary(Of Integer, Rectangle)

        EnumWindows(Function(hWnd As Integer, lParam As Integer)
                        Dim pId As Integer
                        Dim r As frmNub.RECT
                        GetWindowThreadProcessId(hWnd, pId)
                        If pId <> OwnId AndAlso GetWindowRect(hWnd, r) <> 0 Then
                            Rects(hWnd) = Rectangle.FromLTRB(r.Left, r.Top, r.Right, r.Bottom)
                        End If
                        Return True
                    End Function, 0)

        For Each Window As KeyValuePair(Of Integer, Rectangle) In Rects
            Dim Last As Rectangle
            If Screen.Contains(Window.Value) Then _InsidePos(Window.Key) = Window.Value.Location
            If Not _LastRects.TryGetValue(Window.Key, Last) OrElse Last = Window.Value Then Continue For

            If _Nubs.ContainsKey(Window.Key) Then
                If Screen.Contains(Window.Value) Then _Nubs(Window.Key).WindowLastPos = Window.Value.Location Else _Nubs(Window.Key).RenubWindow(Window.Value)
            ElseIf Not Screen.Contains(Window.Value) AndAlso IsWindowVisible(Window.Key) <> 0 Then
                Dim Nub As New frmNub(False)
                Nub.WindowHandle = New IntPtr(Window.Key)
                Nub.WindowRect = Window.Value
                Nub.WindowLastPos = If(_InsidePos.ContainsKey(Window.Key), _InsidePos(Window.Key), Point.Empty)
                _Nubs(Window.Key) = Nub
                AddHandler Nub.FormClosed, Sub() _Nubs.Remove(Window.Key)
                Nub.Show()
            End If
        Next
        _LastRects = Rects
    End Sub

    'This routine converts an image to gray.  It matches the resolution of the original image.
    Friend Function ImageGrayscale(ByVal source) As Image
        Dim bmp As Bitmap
        Dim G As Graphics
        Try
            bmp = New Bitmap(CType(source, Bitmap))

            If (bmp.VerticalResolution <> source.VerticalResolution) Then
                bmp.SetResolution(source.HorizontalResolution, source.VerticalResolution)
            End If

            G = Graphics.FromImage(bmp)
            ' Clears the copied pixels so the gray result is not blended over the original
            ' colours.
            G.Clear(Color.Transparent)

            ' Luma weights summing to 1 keep white white; pure red 255 becomes gray 76. The alpha
            ' row passes through unchanged.
            Dim Bright()() As Single = {
                                       New Single() {0.299, 0.299, 0.299, 0, 0},
                                       New Single() {0.587, 0.587, 0.587, 0, 0},
                                       New Single() {0.114, 0.114, 0.114, 0, 0},
                                       New Single() {0, 0, 0, 1, 0},
                                       New Single() {0, 0, 0, 0, 1}}
            Dim CM As New ColorMatrix(Bright)
            Dim Att As New ImageAttributes()
            Att.SetColorMatrix(CM)
            G.DrawImage(source, New Rectangle(0, 0, source.Width, source.Height), 0, 0, source.Width, source.Height, GraphicsUnit.Pixel, Att)
            Att.Dispose()
            G.Dispose()
            source.Dispose()
            Return bmp

        Catch ex As OutOfMemoryException
            ' On low memory, frees whatever was created and retries with the slower per-pixel
            ' method.
            If G IsNot Nothing Then G.Dispose()
            If bmp IsNot Nothing Then bmp.Dispose()
            Return ImageGrayscaleRedundant(source)
        End Try
    End Function

    ' This routine converts a Bitmap to gray.  This is the backup function if ImageGrayscale fails.
    Friend Function ImageGrayscaleRedundant(ByVal source As Bitmap) As Bitmap
        ' Disposes source; the returned Bitmap takes its place.
        Dim bmp As Bitmap = New Bitmap(source.Width, source.Height)

        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1

                Dim pixel As Color = source.GetPixel(x, y)
                ' Same weights as ImageGrayscale: (200,100,50) gives 59.8+58.7+5.7=124.2, stored
                ' as 124.
                Dim intColor As Integer = CType(((pixel.R * 0.299) + (pixel.G * 0.587) + (pixel.B * 0.114)), Integer)

                ' Keeps the source alpha so transparent areas stay transparent.
                bmp.SetPixel(x, y, Color.FromArgb(pixel.A, intColor, intColor, intColor))
            Next
        Next

        source.Dispose()
        Return bmp

    End Function

    Public ActiveTheme As ThemeToolbox.NubTheme

    ' Used to store a theme's font information
    Public ThemeFont As Font
    Public ThemeFontColor As Color

    '   Sets the size of the working set of a process in memory
    <DllImport("kernel32.dll", SetLastError:=True)> _
    Friend Function SetProcessWorkingSetSize(ByVal hProcess As Integer, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer
    End Function 'SetProcessWorkingSetSize

    ' Colorizes an image 
    Friend Function ColorizeImage(ByVal TargetImage, ByVal NewColor) As Bitmap

        ' NewColor may be an HTML colour string such as "#FF8000" or a Color. TargetImage is
        ' disposed on success. Indexed images come back unchanged, as do images that cannot be
        ' locked.
        Dim MyColor As Color
        If NewColor.GetType Is GetType(String) Then
            MyColor = System.Drawing.ColorTranslator.FromHtml(CType(NewColor, String))
        ElseIf NewColor.GetType Is GetType(Color) Then
            MyColor = CType(NewColor, Color)
        End If

        ' This routine does not work for indexed images!
        If TargetImage.PixelFormat = PixelFormat.Format8bppIndexed Then Return CType(TargetImage, Bitmap)

        ' Only hue and saturation come from the chosen colour; each pixel keeps its own
        ' brightness.
        Dim Hue As Single = MyColor.GetHue
        Dim Saturation As Single = MyColor.GetSaturation


        ' Force a conversion to 32bpp image for low resolution images
        Dim bmp As Bitmap
        ' Images below 96 DPI are redrawn into a 32bpp ARGB copy.
        If TargetImage.VerticalResolution < 96.0F Then
            bmp = New Bitmap(CInt(TargetImage.Width), CInt(TargetImage.Height), PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.DrawImage(TargetImage, 0, 0, CInt(TargetImage.Width), CInt(TargetImage.Height))
            g.Dispose()
            g = Nothing
        Else
            bmp = CType(TargetImage.Clone(), Bitmap)
        End If

        ' Lock the target image
        Dim bmd As BitmapData

        Try

            bmd = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        Catch e1 As ArgumentException
            bmp.Dispose()
            Return CType(TargetImage, Bitmap)
        Catch e2 As Exception
            bmp.Dispose()
            Return CType(TargetImage, Bitmap)
        End Try

        ' Stride 400 × height 100 = 40000 bytes.
        Dim ByteCount As Integer = bmd.Stride * bmd.Height

        ' Create byte array to copy pixel values
        Dim Pixels As Byte() = New Byte(ByteCount) {}

        ' Copy values into the array
        Marshal.Copy(bmd.Scan0, Pixels, 0, ByteCount)

        ' Perform the transformation
        ' Replace hue and saturation on all pixels, keep brightness
        ' this will => grayscale & sepia image to be colorised.

        Dim hslrgb As HLSRGB

        Dim pos As Integer = 0
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                ' Bytes are stored in B, G, R order, so red sits at pos+2.
                Dim Pixel As Color = Color.FromArgb(
                Pixels(pos + 2),
                Pixels(pos + 1),
                Pixels(pos))

                hslrgb = New HLSRGB(Hue, Pixel.GetBrightness, Saturation)

                Pixels(pos) = hslrgb.Blue
                Pixels(pos + 1) = hslrgb.Green
                Pixels(pos + 2) = hslrgb.Red
                ' Steps 4 bytes per pixel, matching the 32bpp ARGB layout the bits are locked in.
                pos += 4
            Next
        Next

        ' Copy the values back to the bitmap
        Marshal.Copy(Pixels, 0, bmd.Scan0, ByteCount)

        ' Unlock the bits of the bitmap.
        bmp.UnlockBits(bmd)

        ' Clean up
        TargetImage.Dispose()

        ' return the bitmap
        Return bmp
    End Function

End Module
