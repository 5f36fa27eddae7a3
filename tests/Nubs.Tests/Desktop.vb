Imports Microsoft.Win32

' The tests drive forms on one display, one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the program's start and Windows give the forms: the globals Sub Main sets, and the
''' desktop's wallpaper (the placeholder picture in stubs/).
''' </summary>
Module Desktop

    Sub Prepare()
        Nubs.ApplicationPath = Path.Combine(Path.GetTempPath(), "NubsTests")
        If Directory.Exists(Nubs.ApplicationPath) Then Directory.Delete(Nubs.ApplicationPath, True)
        Directory.CreateDirectory(Nubs.ApplicationPath)
        Environment.CurrentDirectory = Nubs.ApplicationPath
        Nubs.ThemeFont = New Font("Tahoma", 11.0!, FontStyle.Regular, GraphicsUnit.World)
        Nubs.ThemeFontColor = Color.Black
        Nubs.ActiveTheme = Nubs.ThemeToolbox.LoadDefaultTheme()
        Nubs.NubsSettings = New Nubs.AppSettings
        Registry.CurrentUser.CreateSubKey("Control Panel\Desktop").SetValue("Wallpaper", Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/wallpaper.png")))
    End Sub

End Module
