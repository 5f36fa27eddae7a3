''' <summary>
''' Example of the Carbon library: opens its colour dialog on the colour given on the command line
''' (an HTML colour such as #FF8000, or a colour name) and prints the colour chosen, or Cancel.
''' </summary>
Module CarbonExample

    Sub Main(ByVal Args As String())
        Using Dialog As New Carbon.CarbonColorDialog
            If Args.Length > 0 Then Dialog.Color = ColorTranslator.FromHtml(Args(0))

            If Dialog.ShowDialog() = DialogResult.OK Then
                Console.WriteLine("#{0:X2}{1:X2}{2:X2}", Dialog.Color.R, Dialog.Color.G, Dialog.Color.B)
            Else
                Console.WriteLine("Cancel")
            End If
        End Using
    End Sub

End Module
