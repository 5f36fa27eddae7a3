''' <summary>
''' Converts between RGB and HSV with every component, hue included, held as an Integer on a 0–255
''' scale, so Hue 255 means a full 360° turn. HSVtoRGB(HSV) does the actual conversion, and the
''' other HSVto overloads only wrap loose arguments in an HSV or pass its result to Color.FromArgb.
''' RGBtoHSV is the inverse. Hue is kept in 256 steps and every result is rounded, so a round trip
''' need not return the starting values.
''' </summary>
Public Class ColorConverter

#Region " Structures "

    Public Structure RGB
        Public Red As Integer
        Public Green As Integer
        Public Blue As Integer

        Public Sub New(ByVal R As Integer, ByVal G As Integer, ByVal B As Integer)
            Me.Red = R : Me.Green = G : Me.Blue = B
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("({0}, {1}, {2})", Me.Red, Me.Green, Me.Blue)
        End Function
    End Structure

    Public Structure HSV
        Public Hue As Integer
        Public Saturation As Integer
        Public Value As Integer

        Public Sub New(ByVal H As Integer, ByVal S As Integer, ByVal V As Integer)
            Me.Hue = H : Me.Saturation = S : Me.Value = V
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("({0}, {1}, {2})", Me.Hue, Me.Saturation, Me.Value)
        End Function
    End Structure

#End Region

    Public Shared Function HSVtoRGB(ByVal H As Integer, ByVal S As Integer, ByVal V As Integer) As RGB
        Dim HSV As HSV = New HSV(H, S, V)
        Return HSVtoRGB(HSV)
    End Function

    ''' <summary>
    ''' Color.FromArgb throws ArgumentException if any channel falls outside 0–255, so the HSV
    ''' components must stay within that range.
    ''' </summary>
    Public Shared Function HSVtoColor(ByVal HSV As HSV) As Color
        Dim RGB As RGB = HSVtoRGB(HSV)
        Return Color.FromArgb(RGB.Red, RGB.Green, RGB.Blue)
    End Function

    Public Shared Function HSVtoColor(ByVal H As Integer, ByVal S As Integer, ByVal V As Integer) As Color
        Dim HSV As HSV = New HSV(H, S, V)
        Return HSVtoColor(HSV)
    End Function

    Public Shared Function HSVtoRGB(ByVal HSV As HSV) As RGB

        Dim VarH As Decimal
        Dim VarV, VarS As Decimal

        ' Mod 360 folds Hue 255 (exactly 360°) back to 0, which keeps the sector index below
        ' within 0–5.
        VarH = ((HSV.Hue / 255.0D) * 360.0D) Mod 360.0D
        VarS = HSV.Saturation / 255.0D
        VarV = HSV.Value / 255.0D

        Dim R, G, B As Decimal

        If VarS = 0 Then
            R = VarV
            G = VarV
            B = VarV
        Else
            ' i is the 60° sector and f is the position inside it; p, q and t are the low, falling
            ' and rising channel levels. Example: Hue 85 gives 120°, so i = 2 and f = 0, and with
            ' S = V = 255 the result is (0, 255, 0).
            Dim h As Decimal = VarH / 60D
            Dim i As Integer = Math.Floor(h)

            Dim f As Decimal = h - i
            Dim p As Decimal = VarV * (1D - VarS)
            Dim q As Decimal = VarV * (1D - (VarS * f))
            Dim t As Decimal = VarV * (1D - (VarS * (1D - f)))

            Select Case i
                Case 0
                    R = VarV
                    G = t
                    B = p
                Case 1
                    R = q
                    G = VarV
                    B = p
                Case 2
                    R = p
                    G = VarV
                    B = t
                Case 3
                    R = p
                    G = q
                    B = VarV
                Case 4
                    R = t
                    G = p
                    B = VarV
                Case 5
                    R = VarV
                    G = p
                    B = q
            End Select
        End If

        Return New RGB( _
            Convert.ToInt32(R * 255.0D), _
            Convert.ToInt32(G * 255.0D), _
            Convert.ToInt32(B * 255.0D) _
        )

    End Function

    Public Shared Function RGBtoHSV(ByVal RGB As RGB) As HSV

        Dim VarR, VarG, VarB As Decimal
        Dim VarMin, VarMax, DeltaMax As Decimal
        Dim H, S, V As Decimal

        VarR = RGB.Red / 255D
        VarG = RGB.Green / 255D
        VarB = RGB.Blue / 255D

        VarMin = Math.Min(Math.Min(VarR, VarG), VarB)
        VarMax = Math.Max(Math.Max(VarR, VarG), VarB)
        V = VarMax

        DeltaMax = (VarMax - VarMin)

        ' Black and every gray have no hue, so hue and saturation are both reported as 0.
        If VarMax = 0 Or DeltaMax = 0 Then
            H = 0 : S = 0
        Else
            S = DeltaMax / VarMax
            ' The largest channel sets the sector offset (red 0, green 2, blue 4, in 60° units),
            ' and red wins any tie. Example: (0, 0, 255) gives 4, which is 240°, which is Hue 170.
            If VarR = VarMax Then
                H = (VarG - VarB) / DeltaMax
            ElseIf VarG = VarMax Then
                H = 2 + ((VarB - VarR) / DeltaMax)
            Else
                H = 4 + ((VarR - VarG) / DeltaMax)
            End If
        End If

        H *= 60D
        ' Only the red branch can be negative (when Green is below Blue); adding 360 wraps the
        ' angle back into range.
        If H < 0 Then H += 360D

        Return New HSV( _
            Convert.ToInt32(H / 360D * 255D), _
            Convert.ToInt32(S * 255D), _
            Convert.ToInt32(V * 255D) _
        )

    End Function

End Class
