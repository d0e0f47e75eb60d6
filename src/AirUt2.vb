' Psychrometric helpers for moist air: VapPress turns a temperature into a saturation vapour
' pressure, and the humidity and enthalpy functions build on it. SaturTemp and WetBulb invert
' these relations by stepping a temperature until a computed value crosses or matches a target.
' The pressure-drop functions read an AriType.Aridata record and scale its stored drops. The
' string helpers change the first comma to a dot.
Imports System.Math

Public Class AirUt2
    Public Shared Function DecP(ByVal a As String)
        Dim b As String = a
        Dim i As Integer = InStr(b, ",")
        ' InStr gives 0 when there is no comma, so the string is left unchanged. Only the first
        ' comma is replaced: "3,5" parses as 3.5, but "1,2,3" becomes "1.2,3" and Val stops at the
        ' second comma, giving 1.2.
        If (i) Then Mid(b, i) = "."
        Return Val(b)
    End Function

    Public Shared Function VirgP(ByVal Astr As String)
        Dim a As String = Astr
        Dim i As Integer = InStr(a, ",")
        ' Same first-comma swap as DecP, but the edited string is returned without parsing it.
        If (i) Then Mid(a, i) = "."
        Return a
    End Function

    Public Shared Function Enthalpy(ByVal E As Single, ByVal j As Single, ByVal PRESS As Single)
        Dim E1 As Single = VapPress(E)
        ' j scales the saturation pressure E1, and SaturTemp calls this with j = 1.
        Return 0.24 * E + (0.261 * E + 371) * E1 * j / (PRESS - E1 * j)
    End Function

    Public Shared Function AbsHumid2(ByVal t As Single, ByVal j As Single) 'ENTALPIA E UMID.
        Return (j - 0.24 * t) / (597 + 0.46 * t)
    End Function

    Public Shared Function RelUmid(ByVal T As Single, ByVal X As Single, ByVal PRESS As Single)
        Dim A As Single = PRESS * X / (0.622 + X)
        Return 100.0F * A / VapPress(T)
    End Function

    Public Shared Function VapPress(ByVal E As Single)
        Dim AA, BF, CT, DT, F As Single
        ' The middle range, 4 to 150 inclusive, returns through a power of 10. Only the two outer
        ' branches reach the final Exp line, each with its own pair of constants.
        If E < 4 Then
            CT = 17.35
            BF = 6140.0!
        ElseIf E > 150 Then
            CT = 12.7012
            BF = 4717.06
        Else
            F = E + 273.15
            AA = 647.27 - F
            DT = -AA / F * (3.2437814 + 0.00586826 * AA + 1.17024 * 0.00000001 * AA ^ 3) / (1 + 0.00218785 * AA)
            Return (10 ^ DT) * 218.167
        End If
        Return Exp(CT - BF / (E + 273.0F))
    End Function

    Public Shared Function AirEnthal(ByVal T As Single, ByVal X As Single)
        Return 0.24 * T + (597 + 0.46 * T) * X
    End Function

    Public Shared Function AbsHumid(ByVal T As Single, ByVal UR As Single, ByVal PRESS As Single) 'UMID. ASSOLUTA
        ' + T + UR: temperatura e umidita relativa, + PRESS: pressione atmosferica
        Dim Ps As Single = VapPress(T) * UR / 100
        Return 0.622 * Ps / (PRESS - Ps)
    End Function

    Public Shared Function AbsHumid1(ByVal TS As Single, ByVal TBU As Single, ByVal PRESS As Single) 'UMID. ASS. DA TEMP. SECCA E TEMP. BULBO UMIDO
        Return ((AbsHumid(TBU, 100.0F, PRESS) * (597 + 0.46 * TBU - TBU)) - 0.24 * (TS - TBU)) / (597 + 0.46 * TS - TBU)
    End Function

    Public Shared Function WetBulb(ByVal j As Single, ByVal TS As Single, ByVal XS As Single, ByVal PRESS As Single) 'TEMP BULBO UMIDO
        ' Returns 0 when TS is above 45 or PRESS is not exactly 1; the search below runs only
        ' otherwise.
        If TS > 45 Or PRESS <> 1 Then Return 0
        Dim X, TB, X1 As Single
        ' The starting guess is a fifth-degree polynomial in the enthalpy j.
        TB = 0.000000280631 * j ^ 5 - 0.0000418189 * j ^ 4 + 0.00268015 * j ^ 3 - 0.10152 * j ^ 2 + 2.88672 * j - 6.01452
        Dim q As Integer = 0
Al:     X = CSng(AbsHumid(TB, 100, PRESS))
        X1 = ((X * (597 + 0.46 * TB - TB)) - 0.24 * (TS - TB)) / (597 + 0.46 * TS - TB)
        ' Accepts TB once X1 is within ±0.2% of XS. Otherwise TB moves 0.01 toward XS and is
        ' capped at TS. After 301 misses the current TB is returned.
        If X1 < XS * 1.002 And X1 > XS * 0.998 Then GoTo Bl
        If X1 > XS Then TB -= 0.01 Else TB += 0.01
        If TB > TS Then TB = TS
        q += 1
        If q > 300 Then GoTo Bl
        GoTo Al
Bl:     Return TB
    End Function

    Public Shared Function SaturTemp(ByVal HP As Single, ByVal PRESS As Single) 'ENTALP. SATUR. ->TEMP. SATUR.
        Dim HF, TS, PAS As Single
        Dim B, C As Integer
        TS = -50.0F
        PAS = 150.0F
        ' This is a coarse-to-fine search from -50 with steps of 15, 1.5 and 0.15. Each pass steps
        ' until the saturated enthalpy exceeds HP, then backs off one step so the finer pass
        ' starts below the crossing. Example: if 25 is the first value above HP, TS drops back to
        ' 10 and the next pass tries 11.5, 13 and so on.
        For B = 1 To 3
            PAS *= 0.1
            For C = 1 To 10
                TS += PAS
                HF = Enthalpy(TS, 1, PRESS)
                If HF > HP Then GoTo Al
            Next C
Al:         TS -= PAS
        Next B
        Return TS
    End Function

    Public Shared Function DryAirDP(ByRef ARI As AriType.Aridata)
        Dim PE As Single
        ' PE divides the absolute mean of T1 and T2 by a term in PS. WetAirDP repeats this and
        ' scales DPSW instead of DPST.
        PE = (273.15 + (ARI.T1 + ARI.T2) / 2) / (2.909 * ARI.PS / 10)
        Return ARI.DPST * PE * ARI.NR
    End Function

    Public Shared Function WetAirDP(ByRef ARI As AriType.Aridata)
        Dim PE As Single
        PE = (273.15 + (ARI.T1 + ARI.T2) / 2) / (2.909 * ARI.PS / 10)
        Return ARI.DPSW * PE * ARI.NR
    End Function

    Public Shared Function WaterDP(ByRef ARI As AriType.Aridata)
        Dim DENSTOT As Single
        Dim VISTOT As Single
        Dim V1 As Single
        Dim V2 As Single
        DENSTOT = 0.052 + 0.0288 * ARI.DI
        V1 = 0.3 * ARI.DI ^ 1.2
        If ARI.NC = 1 Then V1 = 0
        ' The "410-9" and "410-8" programs use a glycol correlation, with a different form on each
        ' side of Reynolds 1500. Other programs raise V2 by 25% when TW1 < T1.
        If ARI.Program = "410-9" Or ARI.Program = "410-8" Then

            If ARI.Reynolds > 1500 Then
                VISTOT = 0.229 * (ARI.DensGlycol ^ 0.8) * ((ARI.VisGlycol / 100) ^ 0.2) / ((ARI.DI / 15) ^ 1.2) * (ARI.VW ^ 1.8)
            Else
                VISTOT = 1.45 * (ARI.VisGlycol / 100) / ((ARI.DI / 15) ^ 2) * ARI.VW
            End If
            V2 = VISTOT

        Else
            V2 = 1.845 / ARI.DI ^ 1.2
            If ARI.TW1 < ARI.T1 Then V2 = V2 * 1.25
            V2 = ARI.VW ^ 1.78 * V2
        End If

        ' Tube term per circuit (RealTotNT over NC) plus V1, times V2 and 9.81.
        Return V2 * (ARI.RealTotNT * (ARI.LT * 0.001 + DENSTOT) / ARI.NC + V1) * 9.81
    End Function

    Public Shared Function fng(ByVal z As Integer, ByVal a As String, ByVal l As Integer) ' estrae un numero dalla stringa "a"
        ' Reads fixed-width field z, counted from 1: z=2 with l=5 takes characters 6 to 10.
        Return Val(Mid(a, (z - 1) * l + 1, l))
    End Function

End Class
