Imports System.Reflection
Imports Carbon

''' <summary>
''' Carbon: the colour dialog's job, then the rules it rests on.
''' </summary>
Public Class CarbonTests

    ''' <summary>
    ''' Calls a control's protected handler the way Windows Forms does for real input.
    ''' </summary>
    Friend Shared Sub Raise(ByVal Target As Control, ByVal Method As String, ByVal e As Object)
        Target.GetType().GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Type() {e.GetType()}, Nothing).Invoke(Target, New Object() {e})
    End Sub

    <Fact>
    Public Sub ColorDialogChangesTheActualColorAndReturnsIt()
        Dim Dialog As New CarbonColorDialog
        Dialog.Color = Color.FromArgb(255, 128, 0)
        Dialog.Show()
        Assert.Equal("#FF8000", Dialog.txtHTML.Text)

        ' A click on the hue bar takes the colour under the cursor.
        Raise(Dialog.cbColor, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 60, 8, 0))
        Assert.Equal(CType(Dialog.cbColor.Image, Bitmap).GetPixel(60, 8).ToArgb(), Dialog.Color.ToArgb())

        ' Typed H, S and L values; one over the maximum clamps to it.
        Dialog.HText.Text = "400"
        Assert.Equal("360", Dialog.HText.Text)
        Dialog.SText.Text = "100"
        Dialog.LText.Text = "100"
        Assert.Equal(Color.Red.ToArgb(), Dialog.Color.ToArgb())

        ' The mouse resting on the HTML box shows its tip; the dialog goes on.
        Raise(Dialog.txtHTML, "OnMouseEnter", EventArgs.Empty)
        Dim Rest As Date = Date.Now.AddMilliseconds(300)
        Do While Date.Now < Rest
            Application.DoEvents()
        Loop

        Dialog.txtHTML.Text = "#00FF00"
        Raise(Dialog.txtHTML, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(Color.Lime.ToArgb(), Dialog.Color.ToArgb())
        Assert.Equal("120", Dialog.HText.Text)

        Dialog.Close()
        Assert.Equal(DialogResult.OK, Dialog.DialogResult)
        Assert.Equal(Color.Lime.ToArgb(), Dialog.Color.ToArgb())
    End Sub

    <Fact>
    Public Sub EscapeCancelsTheColorDialog()
        Dim Dialog As New CarbonColorDialog
        AddHandler Dialog.Shown, Sub() GetType(Form).GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Dialog, New Object() {Keys.Escape})
        Assert.Equal(DialogResult.Cancel, Dialog.ShowDialog())
    End Sub

    <Fact>
    Public Sub ColorConverterCoversEachBranch()
        ' Hue, saturation and value all run 0-255.
        Assert.Equal("(85, 255, 255)", ColorConverter.RGBtoHSV(New ColorConverter.RGB(0, 255, 0)).ToString())
        ' A grey has no hue or saturation.
        Assert.Equal("(0, 0, 128)", ColorConverter.RGBtoHSV(New ColorConverter.RGB(128, 128, 128)).ToString())
        ' Red highest with blue above green wraps a negative angle.
        Assert.Equal("(234, 255, 255)", ColorConverter.RGBtoHSV(New ColorConverter.RGB(255, 0, 128)).ToString())

        Assert.Equal("(200, 200, 200)", ColorConverter.HSVtoRGB(0, 0, 200).ToString())
        ' Hue 255 is 360 degrees, red again.
        Assert.Equal("(255, 0, 0)", ColorConverter.HSVtoRGB(255, 255, 255).ToString())
        Assert.Equal("(0, 252, 255)", ColorConverter.HSVtoRGB(128, 255, 255).ToString())
        Assert.Equal(Color.FromArgb(0, 0, 255).ToArgb(), ColorConverter.HSVtoColor(170, 255, 255).ToArgb())
    End Sub

    <Fact>
    Public Sub TheHslBoxesTakeNumbersUpToTheirMaximum()
        Dim Dialog As New CarbonColorDialog
        Dialog.Show()
        ' Opened on black, the base colour is still the hue at full value.
        Assert.Equal(Color.Red.ToArgb(), Dialog.pnlBaseColor.BackColor.ToArgb())
        Dialog.SText.Text = "150"
        Assert.Equal("100", Dialog.SText.Text)
        Dialog.LText.Text = "abc"
        Assert.Equal("0", Dialog.LText.Text)
        Assert.Equal(0, Dialog.Color.R + Dialog.Color.G + Dialog.Color.B)
        Dialog.HText.Text = ""
        Assert.Equal("0", Dialog.HText.Text)
        Dialog.Close()
    End Sub

    <Fact>
    Public Sub TheHtmlBoxAlwaysHoldsHex()
        Dim Dialog As New CarbonColorDialog
        Dialog.SetHtmlText(Color.Red)
        Assert.Equal("#FF0000", Dialog.txtHTML.Text)
        Dialog.SetHtmlText(Color.FromArgb(10, 20, 30))
        Assert.Equal("#0A141E", Dialog.txtHTML.Text)
        Assert.Equal("0A", Dialog.ToHex(10))
    End Sub

    <Fact>
    Public Sub TheSliderMapsItsThumbOntoZeroToOne()
        Dim Slider As New CarbonSlider With {.Width = 109}
        Dim Values As New List(Of Single)
        AddHandler Slider.ValueChanged, Sub(v) Values.Add(v)

        Slider.Value = 0.5F
        Assert.Equal(54, Slider.X)
        Assert.Equal(0.5F, Slider.Value)

        ' A drag centres the thumb on the cursor, kept inside the slider.
        Raise(Slider, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 200, 4, 0))
        Assert.Equal(1.0F, Slider.Value)
        Raise(Slider, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 2, 4, 0))
        Assert.Equal(0.0F, Slider.Value)
        ' Setting the thumb's pixel position reports the value it gives.
        Slider.X = 58
        Assert.Equal(New Single() {0.5F, 1.0F, 0.0F, 0.54F}, Values.ToArray())
    End Sub

End Class
