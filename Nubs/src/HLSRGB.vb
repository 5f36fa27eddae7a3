''' <summary>
''' A colour given by hue (degrees, 0 to 360), luminance and saturation (0 to 1), as its red, green
''' and blue bytes.
''' </summary>
Public Class HLSRGB

    Private _Red As Byte
    Private _Green As Byte
    Private _Blue As Byte

    Public Sub New(ByVal Hue As Single, ByVal Luminance As Single, ByVal Saturation As Single)
        ' With no saturation the colour is the grey of its luminance.
        Dim q As Single = Luminance
        If Saturation > 0 Then
            If Luminance < 0.5F Then
                q = Luminance * (1 + Saturation)
            Else
                q = Luminance + Saturation - Luminance * Saturation
            End If
        End If
        Dim p As Single = 2 * Luminance - q
        Dim h As Single = Hue / 360

        _Red = ToByte(p, q, h + 1 / 3.0F)
        _Green = ToByte(p, q, h)
        _Blue = ToByte(p, q, h - 1 / 3.0F)
    End Sub

    ''' <summary>
    ''' One channel from its place t on the hue circle (in turns).
    ''' </summary>
    Private Shared Function ToByte(ByVal p As Single, ByVal q As Single, ByVal t As Single) As Byte
        Dim v As Single
        If t < 0 Then t += 1
        If t > 1 Then t -= 1
        If t < 1 / 6.0F Then
            v = p + (q - p) * 6 * t
        ElseIf t < 0.5F Then
            v = q
        ElseIf t < 2 / 3.0F Then
            v = p + (q - p) * (2 / 3.0F - t) * 6
        Else
            v = p
        End If
        Return CByte(Math.Max(0, Math.Min(255, Math.Round(v * 255))))
    End Function

    Public ReadOnly Property Red() As Byte
        Get
            Return _Red
        End Get
    End Property

    Public ReadOnly Property Green() As Byte
        Get
            Return _Green
        End Get
    End Property

    Public ReadOnly Property Blue() As Byte
        Get
            Return _Blue
        End Get
    End Property

End Class
