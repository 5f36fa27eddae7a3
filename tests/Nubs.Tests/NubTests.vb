Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Nubs

''' <summary>
''' The start's window watcher and the tab it makes of another program's window (an xmessage),
''' moved as a user drags it.
''' </summary>
Public Class NubTests

    Private Declare Function IsWindowVisible Lib "user32" (ByVal hWnd As Integer) As Integer

    Private Shared Function Run(ByVal Command As String, ByVal Arguments As String) As String
        Dim Info As New ProcessStartInfo(Command, Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(Info)
            Dim Output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Output.Trim()
        End Using
    End Function

    ''' <summary>
    ''' Opens an xmessage window at 300,300 and returns its window.
    ''' </summary>
    Private Shared Function OpenWindow(ByVal Title As String) As Integer
        Process.Start("xmessage", "-title " & Title & " -geometry +300+300 hello")
        Return CInt(Run("xdotool", "search --sync --name " & Title))
    End Function

    Private Shared Sub Drag(ByVal Window As Integer, ByVal X As Integer, ByVal Y As Integer)
        Run("xdotool", String.Format("windowmove -- {0} {1} {2}", Window, X, Y))
        Poll()
    End Sub

    ''' <summary>
    ''' One poll of the start's window watcher.
    ''' </summary>
    Private Shared Sub Poll()
        GetType(modMain).GetMethod("Watcher_Tick", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {Nothing, EventArgs.Empty})
    End Sub

    Private Shared Function OpenNubs() As Dictionary(Of Integer, frmNub)
        Return CType(GetType(modMain).GetField("_Nubs", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Dictionary(Of Integer, frmNub))
    End Function

    Private Shared Sub WaitUntilVisible(ByVal Window As Integer, ByVal Visible As Boolean)
        For i As Integer = 1 To 50
            Application.DoEvents()
            If (IsWindowVisible(Window) <> 0) = Visible Then Exit For
            Thread.Sleep(100)
        Next
        Assert.Equal(Visible, IsWindowVisible(Window) <> 0)
    End Sub

    ''' <summary>
    ''' Hands a message to the tab the way Windows' move loop does, and returns the rectangle.
    ''' </summary>
    Private Shared Function SendRect(ByVal Nub As frmNub, ByVal Msg As Integer, ByVal r As Integer()) As Integer()
        Dim p As IntPtr = Marshal.AllocHGlobal(16)
        Marshal.Copy(r, 0, p, 4)
        GetType(frmNub).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Nub, New Object() {Message.Create(Nub.Handle, Msg, IntPtr.Zero, p)})
        Marshal.Copy(p, r, 0, 4)
        Marshal.FreeHGlobal(p)
        Return r
    End Function

    <Fact>
    Public Sub AWindowDraggedPastAnEdgeBecomesATab()
        Desktop.Prepare()
        NubsSettings.EdgeLeft = True
        NubsSettings.NubDistance = 50
        Dim Window As Integer = OpenWindow("NubTest")
        Try
            Poll()
            ' Dragged in steps: past the edge by less than the distance first, which is left alone.
            Drag(Window, -20, 300)
            Drag(Window, -200, 300)
            Dim Nub As frmNub = OpenNubs()(Window)
            WaitUntilVisible(Window, False)
            Assert.Equal(SystemInformation.VirtualScreen.Left, Nub.Left)
            Assert.Equal(29, Nub.Width)

            ' A click on the tab shows the window where it was, a second one hides it.
            CarbonTests.Raise(Nub, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            WaitUntilVisible(Window, True)
            Assert.Contains("Position: 300,300", Run("xdotool", "getwindowgeometry " & Window))
            CarbonTests.Raise(Nub, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            WaitUntilVisible(Window, False)
            CarbonTests.Raise(Nub, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            WaitUntilVisible(Window, True)

            ' Shown, moved, and dragged past another edge, it hides again and comes back where it was moved.
            Drag(Window, 500, 400)
            Drag(Window, SystemInformation.VirtualScreen.Right - 40, 400)
            WaitUntilVisible(Window, False)
            CarbonTests.Raise(Nub, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            WaitUntilVisible(Window, True)
            Assert.Contains("Position: 500,400", Run("xdotool", "getwindowgeometry " & Window))

            ' Windows' move loop: the dragged tab stays on its edge, and keeps its thickness.
            Assert.Equal(New Integer() {0, 500, 29, 620}, SendRect(Nub, frmNub.WM_MOVING, New Integer() {40, 500, 100, 620}))
            Assert.Equal(New Integer() {0, 500, 29, 700}, SendRect(Nub, &H214, New Integer() {0, 500, 200, 700}))

            ' A theme's own fill sets the length of a vertical tab: caps and fill of 20 each here.
            ThemeTests.WriteTheme("Slim")
            ActiveTheme = LoadTheme(New FileInfo(Path.Combine(ThemeDir, "Slim.nub")))
            Nub.RefreshTheme()
            Assert.Equal(60, Nub.Height)

            ' Exit brings every nubbed window back.
            GetType(modMain).GetField("_TrayIcon", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, New NotifyIcon)
            GetType(modMain).GetMethod("Exit_Click", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {Nothing, EventArgs.Empty})
            WaitUntilVisible(Window, True)
            Assert.Empty(OpenNubs())

            ' A tab made only to recover a window shows it and closes.
            Dim Recover As New frmNub(True) With {.WindowHandle = New IntPtr(Window)}
            Recover.Show()
            Recover.RecoverWindow()
            Assert.True(Recover.IsDisposed)
        Finally
            Run("xdotool", "search --name NubTest windowkill")
        End Try
    End Sub

    <Fact>
    Public Sub AWindowPastAnEdgeNotTickedOrByLessThanTheDistanceIsLeftAlone()
        Desktop.Prepare()
        NubsSettings.EdgeTop = True
        NubsSettings.NubDistance = 100
        Dim Window As Integer = OpenWindow("LeftAlone")
        Try
            Poll()
            Drag(Window, -200, 300)
            Drag(Window, 300, -50)
            Application.DoEvents()
            Assert.Empty(OpenNubs())
            Assert.Equal(1, IsWindowVisible(Window))
        Finally
            Run("xdotool", "search --name LeftAlone windowkill")
        End Try
    End Sub

End Class
