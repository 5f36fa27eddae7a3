Imports Nubs
Imports Nubs.ThemeToolbox

''' <summary>
''' Nub themes, the .nub files and the tint that OK and the previews put on a theme.
''' </summary>
Public Class ThemeTests

    ''' <summary>
    ''' Writes a .nub theme and its four edge pictures into ThemeDir.
    ''' </summary>
    Friend Shared Sub WriteTheme(ByVal Name As String, Optional ByVal DateAdded As String = Nothing)
        ' The same 40 by 20 picture is saved once and named by all four edges. When DateAdded is
        ' Nothing, the XML literal leaves that attribute out, so the theme is written without a
        ' date.
        Directory.CreateDirectory(ThemeDir)
        Using Picture As New Bitmap(40, 20)
            Picture.Save(Path.Combine(ThemeDir, Name & ".png"))
        End Using
        ' Most rectangles share this value, so the few that differ (HorzMiddleRect, HorzRightRect,
        ' TextBottomRect and the icon positions) are the ones the load test can tell apart.
        Dim Rect As String = "0,0,10,20"
        Dim X As XElement = <NubTheme Name=<%= Name %> Version="2.1" Author="Jane Sample" DateAdded=<%= DateAdded %>>
                                <NubBottom><%= Name %>.png</NubBottom><NubTop><%= Name %>.png</NubTop>
                                <NubLeft><%= Name %>.png</NubLeft><NubRight><%= Name %>.png</NubRight>
                                <HorzLeftRect><%= Rect %></HorzLeftRect><HorzMiddleRect>10,0,20,20</HorzMiddleRect><HorzRightRect>30,0,10,20</HorzRightRect>
                                <VertLeftRect><%= Rect %></VertLeftRect><VertMiddleRect><%= Rect %></VertMiddleRect><VertRightRect><%= Rect %></VertRightRect>
                                <TextBottomRect>10,2,20,16</TextBottomRect><TextTopRect><%= Rect %></TextTopRect>
                                <TextLeftRect><%= Rect %></TextLeftRect><TextRightRect><%= Rect %></TextRightRect>
                                <IconBottomPos>2,3</IconBottomPos><IconTopPos>0,0</IconTopPos><IconLeftPos>0,0</IconLeftPos><IconRightPos>0,0</IconRightPos>
                            </NubTheme>
        X.Save(Path.Combine(ThemeDir, Name & ".nub"))
    End Sub

    <Fact>
    Public Sub ThemeFilesLoadAndABrokenOneIsNothing()
        Desktop.Prepare()
        WriteTheme("Zebra", "2007-02-20")
        WriteTheme("Apple")
        ' Broken.nub names a picture that is never written and has none of the other elements, and
        ' LoadTheme is expected to return Nothing for it.
        File.WriteAllText(Path.Combine(ThemeDir, "Broken.nub"), "<NubTheme Name=""Broken""><NubBottom>missing.png</NubBottom></NubTheme>")

        Dim Zebra As NubTheme = LoadTheme(New FileInfo(Path.Combine(ThemeDir, "Zebra.nub")))
        Assert.Equal("2.1", Zebra.Version)
        Assert.Equal("Jane Sample", Zebra.Author)
        ' The DateAdded attribute text "2007-02-20" is expected to be read back as a Date.
        Assert.Equal(New Date(2007, 2, 20), Zebra.DateAdded)
        Assert.Equal(New Rectangle(10, 0, 20, 20), Zebra.HorzMiddleRect)
        Assert.Equal(New Point(2, 3), Zebra.IconBottomPos)
        ' The width is 40 because every edge uses the single 40 by 20 picture.
        Assert.Equal(40, Zebra.NubLeft.Width)
        Assert.Null(LoadTheme(New FileInfo(Path.Combine(ThemeDir, "Broken.nub"))))

        Dim Apple As NubTheme = LoadTheme(New FileInfo(Path.Combine(ThemeDir, "Apple.nub")))
        ' Apple was written without a DateAdded attribute, so its date stays unset.
        Assert.Equal(Nothing, Apple.DateAdded)
        Dim Themes As New ArrayList From {Zebra, Apple}
        ' ArrayList.Sort orders the themes through NubTheme's own comparison, and Apple is
        ' expected to come first.
        Themes.Sort()
        Assert.Same(Apple, Themes(0))
    End Sub

    <Fact>
    Public Sub ACloneOutlivesItsTheme()
        Dim Theme As NubTheme = LoadDefaultTheme()
        Dim Copy As NubTheme = Theme.Clone()
        ' After the original is disposed, the copy must still hold usable pictures and values of
        ' its own. The checks use the default theme's known sizes.
        Theme.Dispose()
        Assert.Equal("Default", Copy.Name)
        Assert.Equal(292, Copy.NubBottom.Width)
        Assert.Equal(127, Copy.NubLeft.Height)
        Assert.Equal(New Rectangle(0, 30, 29, 87), Copy.VertMiddleRect)
    End Sub

    <Fact>
    Public Sub ColorizingTakesTheHueAndSaturationAndKeepsEachBrightness()
        Dim Picture As New Bitmap(2, 1)
        Picture.SetPixel(0, 0, Color.FromArgb(200, 180, 40))
        Picture.SetPixel(1, 0, Color.FromArgb(20, 60, 90))
        ' These are luma weights. For pixel 0: 0.299·200 + 0.587·180 + 0.114·40 = 59.8 + 105.66 +
        ' 4.56 ≈ 170.0. For pixel 1: 5.98 + 35.22 + 10.26 ≈ 51.5.
        Dim Brightness() As Single = {0.299 * 200 + 0.587 * 180 + 0.114 * 40, 0.299 * 20 + 0.587 * 60 + 0.114 * 90}

        ' The gray picture, and a copy of it at 96 DPI in 24 bits a pixel, are tinted alike.
        Dim Gray As Bitmap = ImageGrayscale(Picture)
        ' This 24-bit, 96 DPI copy checks that ColorizeImage tints another pixel format the same
        ' way.
        Dim Rgb As New Bitmap(2, 1, Imaging.PixelFormat.Format24bppRgb)
        Rgb.SetResolution(96, 96)
        Rgb.SetPixel(0, 0, Gray.GetPixel(0, 0))
        Rgb.SetPixel(1, 0, Gray.GetPixel(1, 0))
        For Each Tinted As Bitmap In {ColorizeImage(Rgb, Color.FromArgb(40, 160, 40)), ColorizeImage(Gray, Color.FromArgb(40, 160, 40))}
            For x As Integer = 0 To 1
                Dim c As Color = Tinted.GetPixel(x, 0)
                ' For the tint (40,160,40), the hue is 120. Its saturation is (160−40)/(160+40) =
                ' 0.6, and GetBrightness·255 is the HSL lightness, which must stay within 2 of
                ' each pixel's luma.
                Assert.InRange(c.GetHue(), 118.0F, 122.0F)
                Assert.InRange(c.GetSaturation(), 0.55F, 0.65F)
                Assert.InRange(c.GetBrightness() * 255, Brightness(x) - 2, Brightness(x) + 2)
            Next
        Next
    End Sub

    <Fact>
    Public Sub HlsToRgb()
        ' The arguments are hue, lightness and saturation. For (120, 0.75, 0.5), m2 = 0.75 + 0.5 −
        ' 0.375 = 0.875 and m1 = 0.625, giving 223 for green and 159 for red and blue. At zero
        ' saturation the result is gray: 0.6·255 = 153.
        Dim c As New HLSRGB(0, 0.5F, 1)
        Assert.Equal(New Byte() {255, 0, 0}, New Byte() {c.Red, c.Green, c.Blue})
        c = New HLSRGB(240, 0.25F, 1)
        Assert.Equal(New Byte() {0, 0, 128}, New Byte() {c.Red, c.Green, c.Blue})
        c = New HLSRGB(120, 0.75F, 0.5F)
        Assert.Equal(New Byte() {159, 223, 159}, New Byte() {c.Red, c.Green, c.Blue})
        c = New HLSRGB(300, 0.6F, 0)
        Assert.Equal(New Byte() {153, 153, 153}, New Byte() {c.Red, c.Green, c.Blue})
    End Sub

End Class
