' Sizes the same coil as calc4106 in a single pass, with no iteration. The tube-side coefficient
' comes from a closed-form correlation in mean liquid temperature and velocity. The flow is taken
' as given or derived from the duty, and in CATALOGO mode the circuit count NC is derived from a
' fixed velocity. The dry/wet split, areas, leaving conditions and pressure drops follow the same
' sequence of CalcEuro6 and AirUt2 calls on the shared ARI record. The air specific heat can be
' switched between a fixed value and a humidity-based one through WhatCp.
Imports System.Math

Public Class CalcEuro3
    Public Shared Sub calc4106(ByRef ARI As AriType.Aridata)

        Dim Cps As Single
   
        Dim ATUBTOT As Single
        ATUBTOT = ARI.DI ^ 2 * 3.1416 / 4

        ARI.AIX = ATUBTOT * ARI.NC / 1000000
        Dim TEMP2, TEMP3, RA1 As Single
        ' WWI is used as the flow directly, and F4 * 1000 acts as the heat-capacity term. QT = 20,
        ' WW = 0.5 and F4 = 4 give DTW = 0.01.
        If ARI.WWI > 0 Then
            ARI.WW = ARI.WWI
            ARI.DTW = ARI.QT / ARI.WW / (ARI.F4 * 1000)
            ARI.TW2 = ARI.TW1 + ARI.DTW
            If ARI.IsSprayCoil Then ARI.TW2 = ARI.TW1 - ARI.DTW
        Else
            ARI.DTW = Abs(ARI.TW1 - ARI.TW2)
            ARI.WW = ARI.QT / ARI.DTW / (ARI.F4 * 1000)
        End If
        ' CATALOGO mode fixes the velocity at 1.2192 and solves for NC, which can come out
        ' fractional. AIX is then redone with that NC. Otherwise the velocity follows from the
        ' flow and the existing NC.
        If ARI.CATALOGO Then
            ARI.VW = 1.2192
            ARI.NC = ARI.WW / ATUBTOT / ARI.VW * 1000
            ARI.AIX = ATUBTOT * ARI.NC / 1000000
        Else
            ARI.VW = ARI.WW / ATUBTOT / ARI.NC * 1000
        End If

        ARI.TWMforFW = (ARI.TW1 + ARI.TW2) / 2
        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR
        ARI.LE = 0.001 * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.RealTotNT / ARI.NC - 1))
        ' Closed-form film coefficient from mean liquid temperature and velocity, computed once
        ' before the air-side coefficients. HiInput still overrides it.
        ARI.FW = 4209.15 * (1.352 + 0.0198 * ARI.TWMforFW) * ARI.VW ^ 0.8 / ARI.DI ^ 0.2
        If ARI.HiInput > 0 Then
            ARI.FW = ARI.HiInput
        End If

        ARI.RW = ARI.B * (1 / ARI.FW + ARI.FF)
        Calc4.AriCoeffs(ARI)
        ARI.FA = 1 / ARI.RaD
        ARI.F = ARI.FA
        Calc4.FinEffic(ARI)
        ARI.RMD = ARI.RF + ARI.RT

        ARI.CAppr = (ARI.RW + ARI.RMD) / (1.018 * ARI.RaD)

        '***         Adjust to include glycol as in BAC
        ARI.WA = ARI.WA60
        ARI.Y = (ARI.TW2 - ARI.TW1) / (ARI.H1 - ARI.H2)
        CalcEuro6.EnteringDewPoint(ARI)

        If ARI.IsSprayCoil Then
        Else
            ' Early return for a non-spray coil whose T21 is below TW1. FW, RW, CAppr, Y and the
            ' other fields above remain set.
            If ARI.T21 < ARI.TW1 Then Exit Sub
        End If

        If ARI.IsSprayCoil Then ARI.HB = ARI.H1 Else ARI.HB = (ARI.T21 - ARI.TW2 + ARI.Y * ARI.H1 + ARI.CAppr * ARI.H21) / (ARI.CAppr + ARI.Y)

        ARI.BAGN = "PAR"
        If ARI.HB >= ARI.H1 Then        'tutta sec
            ARI.BAGN = "TOT"
            ARI.HB = ARI.H1
            ARI.TWB1 = ARI.TW2
            ARI.QTD = 0
            ARI.TB = ARI.T1
            ARI.TWB = ARI.TW2
            ARI.DTM = 0
            ARI.ACD = 0
            ARI.QTW = ARI.QT
        End If
        If ARI.IsSprayCoil Then
            ARI.TWB = ARI.TW2
        Else
            If ARI.HB < ARI.H2 Then        'tutta bagnato
                ARI.HB = ARI.H2
                ARI.BAGN = "DRY"
                ARI.TWB = ARI.TW1
            Else
                ARI.TWB = ARI.TW2 - ARI.Y * (ARI.H1 - ARI.HB)
            End If
        End If
        '
        ARI.HB1 = ARI.HB
        ARI.TWB1 = ARI.TWB
        '
        ARI.TWM = (ARI.TW1 + ARI.TWB) / 2
        ARI.HM = (ARI.HB + ARI.H2) / 2
        '******     CALCULATE SURFACE (dew point) TEMPERATURE AT H(TGM)

        CalcEuro6.FindSurfTemp(ARI)
        ARI.X = ARIAbsUmidity(ARI.TSM, ARI.TSM, ARI.Pbatter)
        ARI.EnthJ = ARIEnthalpy(ARI.TSM, ARI.X)
        ARI.J1 = ARI.EnthJ
        Cps = 0.24 + 0.44 * ARI.X
        ' CpARI is either the humidity-based Cps times F4 or the fixed 1.018. It then drives C,
        ' TB, ACW, CC and RC, the places where the other routine uses 1.018 directly.
        If ARI.WhatCp > 0 Then ARI.CpARI = Cps * ARI.F4 Else ARI.CpARI = 1.018
        ARI.T = ARI.TSM + 0.1
        ARI.X = ARIAbsUmidity(ARI.T, ARI.T, ARI.Pbatter)
        ARI.EnthJ = ARIEnthalpy(ARI.T, ARI.X)
        ARI.J2 = ARI.EnthJ
        '
        ARI.M2CP = (ARI.J2 - ARI.J1) / (0.1 * Cps)
        ARI.FAW = ARI.M2CP / ARI.RaW
        ARI.F = ARI.FAW
        Calc4.FinEffic(ARI)
        ARI.RMW = (ARI.RF + ARI.RT)
        ARI.C = (ARI.RW + ARI.RMW) / (ARI.CpARI * ARI.RaW)
        If ARI.IsSprayCoil Then
            ARI.HB = ARI.H1
        Else
            ARI.HB = (ARI.T21 - ARI.TW2 + ARI.Y * ARI.H1 + ARI.C * ARI.H21) / (ARI.C + ARI.Y)
        End If

        ARI.BAGN = "PAR"
        If ARI.HB >= ARI.H1 Then        'tutta sec
            ARI.BAGN = "TOT"
            ARI.HB = ARI.H1
            ARI.TWB1 = ARI.TW2
            ARI.QTD = 0
            ARI.TB = ARI.T1
            ARI.TWB = ARI.TW2
            ARI.DTM = 0
            ARI.ACD = 0
            ARI.QTW = ARI.QT
        Else
            If ARI.HB < ARI.H2 Then        'tutta bagnato
                ARI.HB = ARI.H2
                ARI.BAGN = "DRY"
                ARI.TWB = ARI.TW1
            Else
                ARI.TWB = ARI.TW2 - ARI.Y * (ARI.H1 - ARI.HB)
            End If
            ARI.QTD = ARI.WA * (ARI.H1 - ARI.HB)

            ARI.TB = ARI.T1 - ARI.QTD / (ARI.CpARI * ARI.WA)


            ' *********************************************************************************************
            TEMP2 = ARI.T1 - ARI.TW2
            TEMP3 = ARI.TB - ARI.TWB
            ' A non-positive temperature-difference ratio has no log mean. DTM is then set to
            ' 1e-10, which makes ACD very large rather than failing in Log.
            If (TEMP2 / TEMP3) <= 0 Then
                ARI.DTM = 0.0000000001
            Else
                ARI.DTM = (TEMP2 - TEMP3) / Log(TEMP2 / TEMP3)
            End If
            ARI.ACD = ARI.QTD * (ARI.RW + ARI.RaD + ARI.RMD) / ARI.DTM
            ARI.ACD = ARI.ACD * ARI.SurfFactVal / ARI.TOLER
            ' ************     TOTAL COIL HEAT
            ARI.QTW = ARI.QT - ARI.QTD
            ARI.TS1 = ARI.T21     'Sens and tot cased  Input T2 used if Bagnato

        End If
        '
        '******     CALCULATE SURFACE (dew point) TEMPERATURE AT TIN
        '

        CalcEuro6.SurfTempAtInlet(ARI)

        ' BAGN is reset to "PAR" unconditionally here, so an earlier "DRY" is recovered only by
        ' the tolerance check below.
        ARI.BAGN = "PAR"
        If ARI.HB >= ARI.H1 Then
            If ARI.IsSprayCoil Then
                ARI.BAGN = "TOT"
                ARI.HB = ARI.H1
                ARI.TWB1 = ARI.TW2
                ARI.QTD = 0
                ARI.TB = ARI.T1
                ARI.TWB = ARI.TW2
                ARI.DTM = 0
                ARI.ACD = 0
                ARI.QTW = ARI.QT
            Else
                If ARI.TS1 < ARI.T21 Then
                    ARI.BAGN = "TOT"
                    ARI.HB = ARI.H1
                    ARI.TWB1 = ARI.TW2
                    ARI.QTD = 0
                    ARI.TB = ARI.T1
                    ARI.TWB = ARI.TW2
                    ARI.DTM = 0
                    ARI.ACD = 0
                    ARI.QTW = ARI.QT
                Else
                    ARI.TS1 = ARI.T21
                End If

            End If

        End If


        If ARI.IsSprayCoil Then
            GoTo noARI1
        End If
        ' The 0.001 margin also marks the coil "DRY" when HB sits just above H2.
        If ARI.HB <= ARI.H2 + 0.001 Then    'NEW check Xls it was HB<H2
            ARI.HB = ARI.H2
            ARI.BAGN = "DRY"
        End If


        '******     CALCULATE SURFACE (dew point) TEMPERATURE AT EXITING AIR
        '******               USE HB CALCULATED FROM TIN FOR AVERAGE #1
noARI1:
        CalcEuro6.SurfTemAtOutlet(ARI)

        If ARI.QTD > 0 Then ARI.HS1 = ARI.H21

        RA1 = (ARI.HB - ARI.HS1) / (ARI.H2 - ARI.HS2)

        ' Non-positive ratios skip the log mean and take the 999999 wet-area value.
        If RA1 > 0 Then
            ARI.DHM = ((ARI.HB - ARI.HS1) - (ARI.H2 - ARI.HS2)) / Log(RA1)
            If ARI.IsSprayCoil Then ARI.DHM = -ARI.DHM
            '******     CALCULATE REQUIRED WET AREA FOR LIQUID HEAT QTW
            ' **** .0088 CF For bare tubes .00417 CF For eng wall fin 
            ARI.ACW = ARI.CpARI * ARI.RaW * ARI.QTW / ARI.DHM
            ARI.ACW = ARI.ACW * ARI.SurfFactVal / ARI.TOLER

        Else

            ARI.ACW = 999999
        End If
        If ARI.BAGN = "DRY" Then
            ARI.ACW = 0
        End If

        ARI.AC = ARI.ACD + ARI.ACW

        '****                   CF Square feet required w/o factors
        ARI.NrReq = ARI.NR * ARI.AC / ARI.AO

        ARI.CC = ARI.ACW / (ARI.CpARI * ARI.RaD * ARI.WA60)  'WA60 because HotGlycool and WA60 = ARI.WT

        ARI.EC = Exp(-ARI.CC)

        ' With EC = 1 (zero wet area), HES gets -10000 before EffectSurfTemp runs.
        If ARI.EC <> 1 Then
            ARI.HES = ARI.HB - (ARI.HB - ARI.H2) / (1 - ARI.EC)
        Else

            ARI.HES = -10000
        End If

        CalcEuro6.EffectSurfTemp(ARI)
        ARI.T2 = ARI.TES + (ARI.TB - ARI.TES) * ARI.EC

        CalcEuro6.LeavingCondit(ARI)
        If ARI.StandardCalc <> 0 Then
            ARI.DPariaSecca = AirUt2.DryAirDP(ARI)
            ARI.DPAJ = AirUt2.DryAirDP(ARI) * ARI.ACD / ARI.AC + AirUt2.WetAirDP(ARI) * ARI.ACW / ARI.AC
        Else
            ARI.DPAJ = AirUt2.WetAirDP(ARI)
        End If


        If ARI.IsSprayCoil Then ARI.DPAJ = ARI.DPAJ * (1.3)

        ' The liquid pressure drop is computed even when StandardCalc is zero.
        ARI.DPW = AirUt2.WaterDP(ARI)
        ARI.RC = Abs(ARI.CpARI * (ARI.T1 - ARI.T2) / (ARI.H1 - ARI.H2))
        ' RC is capped at 1.
        If ARI.RC > 1 Then ARI.RC = 1

    End Sub

End Class
