' Sizes a coil whose tubes carry a liquid, for the ARI record passed by reference. It first
' derives the liquid flow and fluid properties. It then iterates the tube-side film coefficient
' against the tube-wall temperature. Finally it splits the duty QT into a dry share and a wet
' share and finds the area each one needs. Every result goes back into ARI, and the Calc3, Calc4,
' CalcEuro6 and AirUt2 helpers read and write that same record, so the order of calls matters.
' BAGN carries the outcome as "TOT", "PAR" or "DRY".
Imports System.Math

Public Class CalcEuro2




    Public Shared Sub calc4109(ByRef ARI As AriType.Aridata)

        Dim i As Integer
        Dim f As Single
        Dim Cps As Single

        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR
        ' Inner cross-section of one tube (3.1416 * DI² / 4) times the NC circuits, scaled down by
        ' 1e6. For example, DI = 10 and NC = 20 give about 0.00157.
        ARI.AIX = (ARI.DI ^ 2 * 3.1416 / 4) * ARI.NC / 1000000
        ARI.LE = 0.001 * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.TotNT / ARI.NC - 1))
        CalcEuro6.EnteringDewPoint(ARI)
        If ARI.IsSprayCoil Then

        Else

            ' A non-spray coil whose T21 is below the entering liquid temperature returns here.
            ' The geometry fields above are already set, and every later output keeps its previous
            ' value.
            If ARI.T21 < ARI.TW1 Then Exit Sub
        End If
        Calc4.AriCoeffs(ARI)
        ARI.FA = 1 / ARI.RaD
        ARI.F = ARI.FA
        Calc4.FinEffic(ARI)
        ARI.RMD = ARI.RF + ARI.RT 'Mettallic resistence
        'FW calc
        'Coil V
        ARI.WA = ARI.WA60
        ' Fluid properties are looked up at GlycolTwmInp when it is nonzero, otherwise at TW1/TW2.
        ' When FluidoInt is 2 or 6, no lookup is made, and DensGlycol, CpGlycol, kGlycol and
        ' VisGlycol keep whatever the record already holds.
        If ARI.GlycolTwmInp <> 0 Then
            ARI.TWMforFW = ARI.GlycolTwmInp
            If Not (ARI.FluidoInt = 2 Or ARI.FluidoInt = 6) Then
                ARI.glycTE = ARI.GlycolTwmInp
                ARI.glycTU = ARI.GlycolTwmInp
                ARI.glycPERC = ARI.GycolPerc
                Calc3.glycolARI(ARI)
                ARI.DensGlycol = ARI.glycPS
                ARI.CpGlycol = ARI.glycCS
                ARI.kGlycol = ARI.glycCON
                ARI.VisGlycol = ARI.glycVIS
            End If
        Else

            ARI.TWMforFW = (ARI.TW1 + ARI.TW2) / 2
            If Not (ARI.FluidoInt = 2 Or ARI.FluidoInt = 6) Then
                ARI.glycTE = ARI.TW1
                ARI.glycTU = ARI.TW2
                ARI.glycPERC = ARI.GycolPerc
                Calc3.glycolARI(ARI)
                ARI.DensGlycol = ARI.glycPS
                ARI.CpGlycol = ARI.glycCS
                ARI.kGlycol = ARI.glycCON
                ARI.VisGlycol = ARI.glycVIS
            End If

        End If

        ' Without an input flow, the mass flow comes from the duty: QT = 10, DTW = 5 and CpGlycol
        ' = 4 give WW = 0.5. Equal TW1 and TW2 make DTW zero, and the Single division then gives
        ' infinity.
        If ARI.WWI <= 0 Then
            ARI.DTW = Abs(ARI.TW1 - ARI.TW2)
            ARI.WW = ARI.QT / ARI.DTW / ARI.CpGlycol
        Else
            ARI.WW = ARI.WWI * 1000 * ARI.DensGlycol
        End If
        ARI.GlycolMassVel = ARI.WW / ARI.AIX
        ARI.VW = ARI.GlycolMassVel / ARI.DensGlycol / 1000000
        ARI.Reynolds = 1000 * ARI.VW * ARI.DI * ARI.DensGlycol / ARI.VisGlycol

        ARI.Prandtl = ARI.CpGlycol * ARI.VisGlycol / ARI.kGlycol

        ' Three Reynolds ranges pick the base correlation. The constants 10000 and 2100 are the
        ' switch points, and the two lower forms also depend on DI/LS.
        If ARI.Reynolds > 10000 Then

            f = 0.023 * ARI.Reynolds ^ 0.8

            ' *** Reynolds > 10000  - Holman (Pg 535)    


        ElseIf ARI.Reynolds > 2100 Then

            f = 0.116 * (ARI.Reynolds ^ 0.666 - 125) * (1 + (ARI.DI / ARI.LS) ^ 0.666)

            '       *** 2100 < Reynolds < 10000  - Holman (Pg 535)

        Else

            f = 1.86 * (ARI.Reynolds * (ARI.DI / ARI.LS)) ^ 0.333

            '*** Reynolds < 2100  - Holman (Pg 535) *


        End If

        ' Dividing by Reynolds turns the correlation value into the Colburn-type factor. That
        ' factor is multiplied back by CpGlycol * GlycolMassVel when FW is formed.
        ARI.Colburn = f / ARI.Reynolds
        ' With a given flow, the liquid temperature rise follows from the duty. A spray coil
        ' applies it downward instead of upward.
        If ARI.WWI > 0 Then
            ARI.DTW = ARI.QT / (ARI.WW * ARI.CpGlycol)
            ARI.TW2 = ARI.TW1 + ARI.DTW
            If ARI.IsSprayCoil Then ARI.TW2 = ARI.TW1 - ARI.DTW
        End If

        ' Y is the liquid temperature change per unit of air enthalpy change. It maps an air
        ' enthalpy on the coil to the matching liquid temperature, as in TWB = TW2 - Y * (H1 -
        ' HB).
        ARI.Y = (ARI.TW2 - ARI.TW1) / (ARI.H1 - ARI.H2)
        Dim twPrev As Single
        twPrev = ARI.TWMforFW
        ARI.TubeWallTemp = twPrev
        i = 0

        ' Fixed-point loop on TubeWallTemp. Each pass re-reads the wall viscosity, rebuilds FW, RW
        ' and the boundary enthalpy HB, then re-estimates the wall temperature. It stops when the
        ' change is under 1 degree or after 21 passes.
        Do
            ' For FluidoInt 2 or 6, TubeWallVisc is never refreshed here, so ViscRatio uses its
            ' incoming value on every pass.
            If Not (ARI.FluidoInt = 2 Or ARI.FluidoInt = 6) Then
                ARI.glycTE = ARI.TubeWallTemp
                ARI.glycTU = ARI.TubeWallTemp
                ARI.glycPERC = ARI.GycolPerc
                Calc3.glycolARI(ARI)
                ARI.TubeWallVisc = ARI.glycVIS
            End If
            ARI.ViscRatio = (ARI.TubeWallVisc / ARI.VisGlycol) ^ 0.14

            ARI.FW = ARI.Colburn * ARI.CpGlycol * ARI.GlycolMassVel / (ARI.ViscRatio * ARI.Prandtl ^ (2 / 3))
            ' A positive HiInput replaces the computed film coefficient but still passes through
            ' RW and the wall-temperature update.
            If ARI.HiInput > 0 Then

                ARI.FW = ARI.HiInput

            End If

            ARI.RW = ARI.B * (1 / ARI.FW + ARI.FF)


            ARI.CAppr = (ARI.RW + ARI.RMD) / (1.018 * ARI.RaD)
            If ARI.IsSprayCoil Then
                ARI.HB = ARI.H1
            Else
                ' HB solves the liquid/air balance for the air enthalpy at the dry/wet boundary,
                ' using the dry resistance ratio CAppr. A spray coil takes H1 instead, so it
                ' always lands in the "TOT" branch.
                ARI.HB = (ARI.T21 - ARI.TW2 + ARI.Y * ARI.H1 + ARI.CAppr * ARI.H21) / (ARI.CAppr + ARI.Y)
            End If

            ARI.BAGN = "PAR"

            ' HB at or above H1 means no dry section. HB below H2 is clamped to H2 and marked
            ' "DRY". Anything between stays "PAR".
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
            ARI.HM = (ARI.HB + ARI.H2) / 2    '     Neppure ARI.HM è utilizzata
            '
            '
            '******     CALCULATE SURFACE (dew point) TEMPERATURE AT H(TGM)
            CalcEuro6.FindSurfTemp(ARI)
            ARI.X = ARIAbsUmidity(ARI.TSM, ARI.TSM, ARI.Pbatter)
            ARI.EnthJ = ARIEnthalpy(ARI.TSM, ARI.X)
            ARI.J1 = ARI.EnthJ
            Cps = 0.24 + 0.44 * ARI.X
            ' Saturation enthalpy at TSM and at TSM + 0.1 gives a finite-difference slope.
            ' Dividing by 0.1 * Cps yields M2CP, the factor that turns the dry air-side resistance
            ' into the wet one.
            ARI.T = ARI.TSM + 0.1
            ARI.X = ARIAbsUmidity(ARI.T, ARI.T, ARI.Pbatter)
            ARI.EnthJ = ARIEnthalpy(ARI.T, ARI.X)
            ARI.J2 = ARI.EnthJ
            '
            '
            ARI.M2CP = (ARI.J2 - ARI.J1) / (0.1 * Cps)
            ARI.FAW = ARI.M2CP / ARI.RaW
            ARI.F = ARI.FAW
            ' FinEffic reads ARI.F, which is now overwritten with the wet value FAW. RF and RT are
            ' therefore recomputed for wet conditions, after the dry pass at the top set RMD.
            Calc4.FinEffic(ARI)
            ARI.RMW = ARI.RF + ARI.RT
            ARI.C = (ARI.RW + ARI.RMW) / (1.018 * ARI.RaW)

            If ARI.IsSprayCoil Then
                ARI.HB = ARI.H1
            Else
                ARI.HB = (ARI.T21 - ARI.TW2 + ARI.Y * ARI.H1 + ARI.C * ARI.H21) / (ARI.C + ARI.Y)
            End If

            ARI.MeanAirEnth = 0.5 * (ARI.H1 + ARI.H2)
            ' Three ways to re-estimate the wall temperature: "DRY" keeps the starting mean, "PAR"
            ' with a mean enthalpy above HB uses sensible heat, and every other case searches for
            ' a surface temperature.
            If ARI.BAGN = "DRY" Then
                ARI.AirTempAtTgm = 0
                ARI.TubeWallTemp = ARI.TWMforFW
                ARI.SurfTempAtTgm = 0 'in Xls nn gestito
            ElseIf ARI.BAGN = "PAR" And ARI.MeanAirEnth >= ARI.HB Then
                '******     CALCULATE AIR TEMPERATURE AT TGM USING COIL SENSIBLE HEAT
                ARI.AirTempAtTgm = ARI.T1 - 0.5 * ARI.QT / (1.018 * ARI.WA60)
                ' TW TUBE 
                ARI.TubeWallTemp = ARI.TWMforFW + ARI.RW * (ARI.AirTempAtTgm - ARI.TWM) / (ARI.RaD + ARI.RMD + ARI.RW)
                ARI.SurfTempAtTgm = 0 ' NON viene gestito
            Else
                '******     CALCULATE SURF TMP AT Tgm USING CP BASED ON COIL SENSIBLE HEAT

                Dim TW, TIN1, Tinc, ConvergenceTest As Single
                Dim J, K4 As Integer

                TIN1 = ARI.T21
                TW = ARI.TWMforFW
                If ARI.IsSprayCoil Then
                    TW = ARI.T21  'Xls T21 e non TAriaUsc, appropriata per Euro
                    TIN1 = ARI.TWMforFW
                End If
                Tinc = TIN1 - TW

                ARI.SurfTempAtTgm = TW
                'Starting Count
                For K4 = 1 To 4
                    ' Stepped search: Tinc is cut tenfold in each of four rounds, with up to ten
                    ' steps per round. For example, TIN1 = 20 and TW = 10 give steps of 1, 0.1,
                    ' 0.01 and 0.001. When the test value drops below the trial temperature, the
                    ' step is undone and J = 99 ends the round.
                    Tinc = Tinc / 10
                    For J = 1 To 10

                        ARI.SurfTempAtTgm = ARI.SurfTempAtTgm + Tinc 'ATS =TSm
                        ARI.X = ARIAbsUmidity(ARI.SurfTempAtTgm, ARI.SurfTempAtTgm, ARI.Pbatter)
                        ARI.EnthJ = ARIEnthalpy(ARI.SurfTempAtTgm, ARI.X)
                        ARI.AirEnthAtTgm = ARI.EnthJ * ARI.F4

                        ConvergenceTest = ARI.TWMforFW + ARI.C * (ARI.MeanAirEnth - ARI.AirEnthAtTgm)

                        '******     MUST have Enthalpy of air at Tgm greater than air having Tsm
                        '
                        If ConvergenceTest < ARI.SurfTempAtTgm Then
                            ARI.SurfTempAtTgm = ARI.SurfTempAtTgm - Tinc
                            J = 99
                        End If
                    Next J
                Next K4
                '
                ARI.TubeWallTemp = ARI.TWMforFW + ARI.RW * (ARI.MeanAirEnth - ARI.AirEnthAtTgm) / (1.018 * ARI.RaW)
            End If

            If Abs(ARI.TubeWallTemp - twPrev) < 1 Then Exit Do
            twPrev = ARI.TubeWallTemp
            i = i + 1
            If i > 20 Then Exit Do
        Loop

        ' Classification repeated with the wet HB from the last loop pass. Only here are the dry
        ' duty QTD, air temperature TB, log-mean DTM and dry area ACD computed for the "PAR" and
        ' "DRY" cases.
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
            ARI.TB = ARI.T1 - ARI.QTD / (1.018 * ARI.WA)
            ARI.DTM = ((ARI.T1 - ARI.TW2) - (ARI.TB - ARI.TWB)) / Log((ARI.T1 - ARI.TW2) / (ARI.TB - ARI.TWB))
            ARI.ACD = ARI.QTD * (ARI.RW + ARI.RaD + ARI.RMD) / ARI.DTM
            ' The dry area is scaled by SurfFactVal / TOLER, the same scaling later applied to the
            ' wet area ACW.
            ARI.ACD = ARI.ACD * ARI.SurfFactVal / ARI.TOLER
            '********               TOTAL COIL HEAT
            ARI.QTW = ARI.QT - ARI.QTD


            ARI.TS1 = ARI.T21     'Sens and tot cased  Input T2 used if Bagnato

        End If




        '******     CALCULATE SURFACE (dew point) TEMPERATURE AT TIN
        '

        CalcEuro6.SurfTempAtInlet(ARI)
        ' A non-spray coil already marked "DRY" keeps that state; any other coil is reset to "PAR"
        ' before the inlet check.
        If ARI.IsSprayCoil Or ARI.BAGN <> "DRY" Then ARI.BAGN = "PAR"

        If ARI.HB >= ARI.H1 Then        'tutta sec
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
                ' A non-spray coil becomes "TOT" only when TS1, just updated by SurfTempAtInlet,
                ' is below T21. Otherwise TS1 is pinned to T21 and the state stays "PAR".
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
                    ARI.TS1 = ARI.T21  'ARI.TS1 è appena stata calc = TSA

                End If
            End If
        End If

        ' Spray coils skip the "DRY" clamp on HB and go straight to the outlet surface
        ' temperature.
        If ARI.IsSprayCoil Then
            GoTo noEuro9

        End If


        If ARI.HB < ARI.H2 Then        'tutta bagnato
            ARI.HB = ARI.H2
            ARI.BAGN = "DRY"

        End If


        '******     CALCULATE SURFACE (dew point) TEMPERATURE AT EXITING AIR
        '******               USE HB CALCULATED FROM TIN FOR AVERAGE #1
noEuro9:

        CalcEuro6.SurfTemAtOutlet(ARI)

        ' With a dry section present, the wet-zone start uses H21 as its surface enthalpy.
        If ARI.QTD > 0 Then ARI.HS1 = ARI.H21

        Dim ra1 As Single

        ' Ratio of the enthalpy differences at the two ends of the wet zone. A non-positive ratio
        ' has no log mean, and ACW is set to 999999 instead.
        ra1 = (ARI.HB - ARI.HS1) / (ARI.H2 - ARI.HS2)

        If ra1 > 0 Then


            '******     CALCULATE REQUIRED WET AREA FOR LIQUID HEAT QTW
            '
            ARI.DHM = (ARI.HB - ARI.HS1 - (ARI.H2 - ARI.HS2)) / Log(ra1)
            If ARI.IsSprayCoil Then ARI.DHM = -ARI.DHM
            ' **** .0088 CF For bare tubes .00417 CF For eng wall fin 

            '**          IN                          EW 
            '**          A                            B 

            ARI.ACW = 1.018 * ARI.RaW * ARI.QTW / ARI.DHM
            ARI.ACW = ARI.ACW * ARI.SurfFactVal / ARI.TOLER

        Else


            ARI.ACW = 999999
        End If

        ' A "DRY" coil needs no wet area, whatever was computed above.
        If ARI.BAGN = "DRY" Then
            ARI.ACW = 0

        End If

        ARI.AC = ARI.ACD + ARI.ACW

        '****                   CF Square feet required w/o factors
        ARI.NrReq = ARI.NR * ARI.AC / ARI.AO

        ARI.CC = ARI.ACW / (1.0182 * ARI.RaD * ARI.WA60)  'WA60 because HotGlycool and WA60 = ARI.WT
        ARI.EC = Exp(-ARI.CC)

        ' EC equals 1 only when CC is zero, which happens when ACW is zero. HES is then set to 0,
        ' and the formula with 1 - EC is avoided.
        If ARI.EC <> 1 Then
            ARI.HES = ARI.HB - (ARI.HB - ARI.H2) / (1 - ARI.EC)
        Else

            ARI.HES = 0
        End If

        'bypassing standard Typhoon adjust. to return values that equal BAC program
       
       
        ARI.GlycolFricFac = 0.01
        CalcEuro6.EffectSurfTemp(ARI)
        ' Leaving air temperature is approached exponentially from TB toward the effective surface
        ' temperature TES, weighted by EC.
        ARI.T2 = ARI.TES + (ARI.TB - ARI.TES) * ARI.EC

        CalcEuro6.LeavingCondit(ARI)

        ' In a standard calculation, the air pressure drop is the dry and wet values weighted by
        ' their shares of total area AC. Otherwise the wet value alone is used.
        If ARI.StandardCalc <> 0 Then
            ARI.DPariaSecca = AirUt2.DryAirDP(ARI)
            ARI.DPAJ = (AirUt2.DryAirDP(ARI) * ARI.ACD / ARI.AC + AirUt2.WetAirDP(ARI) * ARI.ACW / ARI.AC)
        Else
            ARI.DPAJ = AirUt2.WetAirDP(ARI)
        End If


        If ARI.IsSprayCoil Then ARI.DPAJ = ARI.DPAJ * (1.3)

        If ARI.StandardCalc <> 0 Then ARI.DPW = AirUt2.WaterDP(ARI)
        ' No upper clamp is applied to RC here.
        ARI.RC = Abs(ARI.CP * (ARI.T1 - ARI.T2) / (ARI.H1 - ARI.H2))


    End Sub

End Class
