' Rates a finned-tube coil with air outside and a liquid or steam inside. Every routine reads and
' writes one Aridata structure passed ByRef, so the fields are the only channel between steps, and
' callers must fill a field before any routine reads it. calc4108 iterates fluid properties and
' tube-wall temperature for glycol-type fluids. calc4105 uses a fixed water-side correlation with
' row-based effectiveness, crossflow or log-mean formulas, and a steam shortcut. The CalcEuro6
' routines are stepwise one-dimensional searches for the dew point, surface temperatures and
' leaving wet-bulb used in wet-coil cases.
Option Strict Off
Option Explicit On
Imports System
Public Class CalcEuro4
    ''' <summary>
    ''' Runs two fixed-point loops: the first settles outlet fluid temperature or flow with
    ''' properties, the second settles the mean tube-wall temperature. It then derives required
    ''' rows, leaving air state and pressure drops from the final values.
    ''' </summary>
    Public Shared Sub calc4108(ByRef ARI As AriType.Aridata)
        Dim EH As Single
        Dim TWM1 As Single
        Dim EL1 As Single
        Dim EL2 As Single

        ARI.RC = 1.0#
        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR
        ' Inside flow area of all circuits: pi/4 times DI squared times NC, scaled down by
        ' 1000*1000.
        ARI.AIX = Math.Pow((ARI.DI), 2) * 3.1416 / 4.0# * ARI.NC / (1000.0# * 1000.0#)
        Dim DT1TW1 As Single
        DT1TW1 = Math.Abs(ARI.T1 - ARI.TW1)

        ' Properties are fetched here only once, at the fixed input temperature, and only while no
        ' density is known. Fluid codes 2 and 6 never call Calc3.glycolARI, so their properties
        ' stay as they were on entry.
        If ARI.GlycolTwmInp <> 0.0# And ARI.DensGlycol = 0.0# Then
            'CALCOLO PROPRIETA' GLICOLE

            'RHO e CSH
            If ARI.FluidoInt <> 2 And ARI.FluidoInt <> 6 Then
                ARI.glycTE = ARI.GlycolTwmInp
                ARI.glycTU = ARI.GlycolTwmInp
                ARI.glycPERC = ARI.GycolPerc
                Calc3.glycolARI(ARI)

                ARI.DensGlycol = ARI.glycPS  'RHO
                ARI.CpGlycol = ARI.glycCS   'CSH
                ARI.kGlycol = ARI.glycCON  'Conducibilita' termica
                ARI.VisGlycol = ARI.glycVIS    'Viscosita'
            End If
        End If


        ' A positive WWI is a volume flow turned into mass flow with the density from the block
        ' above, so this line must follow that block.
        If ARI.WWI > 0.0# Then ARI.WW = ARI.WWI * 1000.0! * ARI.DensGlycol
        ' TWM1 holds the previous outlet fluid temperature for the convergence test at the loop
        ' end.
        TWM1 = ARI.TW2
        ' Each pass refreshes properties and then either derives TW2 from the given flow or
        ' derives the flow from the given TW2. In the second case TW2 does not change, so the test
        ' ends the loop after one pass.
        Do
            If ARI.GlycolTwmInp <> 0.0# Then
                ARI.TWMforFW = ARI.GlycolTwmInp

                'propriteta' glicole calcolati inizialmente per la Tw

                If ARI.FluidoInt <> 2 And ARI.FluidoInt <> 6 Then
                    ARI.glycTE = ARI.GlycolTwmInp
                    ARI.glycTU = ARI.GlycolTwmInp
                    ARI.glycPERC = ARI.GycolPerc
                    Calc3.glycolARI(ARI)

                    ARI.DensGlycol = ARI.glycPS  'RHO
                    ARI.CpGlycol = ARI.glycCS   'CSH
                    ARI.kGlycol = ARI.glycCON  'Conducibilita' termica
                    ARI.VisGlycol = ARI.glycVIS    'Viscosita'
                End If
            Else
                ' With no fixed property temperature, properties are evaluated between TW1 and TW2
                ' through glycTE and glycTU, so each new TW2 changes them on the next pass.
                ARI.TWMforFW = (ARI.TW1 + ARI.TW2) / 2.0!

                '0 giugno 2015
                If ARI.FluidoInt = 2 Or ARI.FluidoInt = 6 Then
                Else
                    ARI.glycTE = ARI.TW1
                    ARI.glycTU = ARI.TW2
                    ARI.glycPERC = ARI.GycolPerc
                    Calc3.glycolARI(ARI)

                    ARI.DensGlycol = ARI.glycPS  'RHO
                    ARI.CpGlycol = ARI.glycCS   'CSH
                    ARI.kGlycol = ARI.glycCON  'Conducibilita' termica
                    ARI.VisGlycol = ARI.glycVIS    'Viscosita'
                End If
                End If

                If ARI.WWI > 0.0# Then
                    ' Example: QT=10000, WW=2, CpGlycol=4000 give DTW=1.25. If TW1 is above T1,
                    ' the fluid cools, so TW2 = TW1 - 1.25.
                    ARI.DTW = ARI.QT / (ARI.WW * ARI.CpGlycol)

                    '0 giugno 2015
                    'glicole  al posto di ARI.F4

                    If ARI.TW1 > ARI.T1 Then
                        ARI.TW2 = ARI.TW1 - ARI.DTW
                    Else
                        ARI.TW2 = ARI.TW1 + ARI.DTW
                    End If
                Else
                    ARI.DTW = Math.Abs(ARI.TW1 - ARI.TW2)

                    '0 giugno 2015
                    'glicole  al posto di ARI.F4

                    ARI.WW = ARI.QT / ARI.DTW / ARI.CpGlycol
                End If
                ' Stops once TW2 moves less than 0.2 between passes. No pass limit exists, so this
                ' relies on convergence.
                If Math.Abs(TWM1 - ARI.TW2) < 0.2 Then Exit Do
                TWM1 = ARI.TW2
        Loop

        ' Mass velocity is total flow over the inside area AIX, and the later Reynolds and FW both
        ' use it.
        ARI.GlycolMassVel = ARI.WW / ARI.AIX   'Velocita Massica all'interno del tubo

        ARI.VW = (ARI.GlycolMassVel / ARI.DensGlycol) / 1000000.0!        'Velocita ARI ACQUA m3/s

        ARI.Reynolds = 1000.0! * ARI.VW * ARI.DI * ARI.DensGlycol / ARI.VisGlycol
        ARI.Prandtl = (ARI.CpGlycol * ARI.VisGlycol / ARI.kGlycol)
        Dim COLB As Single
        ' Chooses the correlation by Reynolds number. Example: Re=5000 takes the transition
        ' branch, 0.116*(5000^0.666-125) ≈ 0.116*(290.7-125) ≈ 19.2, times the DI/LS length
        ' factor.
        If ARI.Reynolds > 10000.0# Then
            COLB = ((0.023) * (Math.Pow((ARI.Reynolds), 0.8))) 'Regime TURBOLENTO
        Else
            If ARI.Reynolds > 2100.0# Then
                COLB = ((0.116) * (Math.Pow((ARI.Reynolds), 0.666) - 125.0#) * (1.0# + (Math.Pow((ARI.DI / ARI.LS), 0.666))))  'Regime di TRANSIZIONE
            Else
                COLB = ((1.86) * (Math.Pow((ARI.Reynolds * (ARI.DI / ARI.LS)), 0.333)))   'Regime LAMINARE
            End If
        End If
        ' Dividing by Reynolds turns the chosen correlation value into a Colburn-type factor,
        ' which FW multiplies back by Cp and mass velocity.
        ARI.Colburn = COLB / ARI.Reynolds     'COLBURN
        ' AriCoeffs must set RaD before the next line, and 1/RaD feeds FA and F ahead of FinEffic.
        Calc4.AriCoeffs(ARI)                         'COEFFICIENTE COMPLESSIVO DI SCAMBIO TERMICO
        ARI.FA = 1.0! / ARI.RaD
        ARI.F = ARI.FA

        Calc4.FinEffic(ARI)                   '    FINEFFXX EFFICIENZA ALETTA

        ' RMD sums RF and RT. It is fixed during the wall loop, where it joins RaD and RW in the
        ' total resistance.
        ARI.RMD = ARI.RF + ARI.RT             '    RMD resistenze placcaggio e sporcamento
        ' Air capacity rate over fluid capacity rate.
        ARI.RatioM = (ARI.CPG * ARI.QA) / (ARI.CpGlycol * ARI.WW)



        Dim TWMP As Single
        TWMP = ARI.TWMforFW
        ARI.TubeWallTemp = TWMP
        Dim RT As Single    'Resistenza Totale

        ' The wall temperature sets wall viscosity, which changes FW, RW, RT and the wall
        ' temperature again. The loop repeats until the change is under 0.5.
        Do

            ' For fluid codes 2 and 6, TubeWallVisc is not refreshed and keeps its incoming value
            ' on every pass.
            If ARI.FluidoInt <> 2 And ARI.FluidoInt <> 6 Then
                ARI.glycTE = ARI.TubeWallTemp
                ARI.glycTU = ARI.TubeWallTemp
                ARI.glycPERC = ARI.GycolPerc
                Calc3.glycolARI(ARI)
                ARI.TubeWallVisc = ARI.glycVIS
            End If

            ' Ratio of wall to bulk viscosity to the power 0.14. Dividing FW by it applies the
            ' usual bulk-over-wall viscosity correction.
            ARI.ViscRatio = (Math.Pow(((ARI.TubeWallVisc / ARI.VisGlycol)), (0.14)))

            ' Inside film coefficient from the Colburn analogy: j times Cp times mass velocity,
            ' over the viscosity correction and Prandtl to the power 2/3.
            ARI.FW = ARI.Colburn * ARI.CpGlycol * ARI.GlycolMassVel / (ARI.ViscRatio * (Math.Pow(ARI.Prandtl, 0.6666666666666666)))

            ' Inside resistance is film plus fouling FF, scaled by B. RT adds the air-side RaD and
            ' the plate/fouling RMD.
            ARI.RW = ARI.B * ((1.0! / ARI.FW) + ARI.FF)  'Sporcamento e Resistenza interna
            RT = ARI.RaD + ARI.RMD + ARI.RW


            ARI.C0 = ARI.AO / (ARI.CPG * ARI.QA * RT)     'MAXAIR

            ' Air temperature change comes from the energy balance. Air is warmed when the fluid
            ' enters hotter than the air, otherwise cooled.
            ARI.DTA = ARI.QT / (ARI.CPG * ARI.QA)
            ARI.T2 = ARI.T1 - ARI.DTA         'Temp. di uscita ARI condiz. standard
            If ARI.TW1 > ARI.T1 Then ARI.T2 = ARI.T1 + ARI.DTA

            ' Log-mean end differences pair TW2 with T1 and TW1 with T2. If they are equal, the
            ' formula becomes 0/0.
            EL1 = Math.Abs(ARI.TW2 - ARI.T1)
            EL2 = Math.Abs(ARI.TW1 - ARI.T2)
            ARI.DTM = ((EL2 - EL1) / (Math.Log(EL2 / EL1)))        'DELTA TEMPERATURA MEDIA LOGARITMICA


            ARI.QS = ARI.AO / RT * ARI.DTM     'CALORE SVILUPPATO IN CONDIZIONI  STANDARD
            ' The wall sits between fluid and air, displaced from the fluid mean by the share
            ' RW/RT of DTM. Example: 40 - 0.2*15 = 37 when heating.
            If ARI.TW1 > ARI.T1 Then
                ARI.TubeWallTemp = ARI.TWMforFW - ARI.RW / RT * ARI.DTM  'TWM = TEMPERATURA MEDIA TUBO 
            Else
                ARI.TubeWallTemp = ARI.TWMforFW + ARI.RW / RT * ARI.DTM  'TWM = TEMPERATURA MEDIA TUBO 
            End If


            'controllo convergenza
            If Math.Abs(ARI.TubeWallTemp - TWMP) < 0.5 Then Exit Do
            TWMP = ARI.TubeWallTemp


        Loop

        ' Final duty uses RT and DTM from the last wall-loop pass, reduced by SurfFactVal and
        ' scaled by TOLER.
        ARI.QS = ARI.AO / RT * ARI.DTM / ARI.SurfFactVal * ARI.TOLER      'Coeff. SUP. FATTOR
        ' Rows scale linearly with the duty ratio. Example: NR=4, QT=12000, QS=10000 gives 4.8
        ' rows.
        ARI.NrReq = ARI.NR * ARI.QT / ARI.QS          'NUMERO RIGHE NEC.
        '3 novembre 2015
        ARI.T2 = ARI.T1 - ARI.DTA         'Temp. di uscita ARI condiz. standard
        If ARI.TW1 > ARI.T1 Then ARI.T2 = ARI.T1 + ARI.DTA

        ARI.J1 = ARI.H1
        ' Outlet enthalpy from duty over air flow WA60, added when heating and subtracted when
        ' cooling.
        ARI.J2 = ARI.J1 - ARI.QT / ARI.WA60             'Entalpia di uscita ARI
        If ARI.TW1 > ARI.T1 Then ARI.J2 = ARI.J1 + ARI.QT / ARI.WA60

        ' A non-positive inlet humidity skips the humidity work and reports zero relative humidity
        ' and zero wet-bulb.
        If ARI.X1 <= 0.0# Then
            ARI.UR2 = 0.0#
            ARI.T2wb = 0.0#
        Else
            ARI.X = ARI.X1 / 1000.0!
            ARI.UR2 = AirUtl.ARIRelHum(ARI.T2, ARI.X, ARI.Pbatter)       'UMIDITA' RELATIVA USCITA ARI
            Dim T2wbtemp As Single = ARI.T2
            Dim Tbt As Single = ARI.TW1

            ' Wet-bulb search: from start Tbt it steps toward T2 in four decades of ten steps,
            ' stepping back once F4 times the enthalpy at T2 and the trial wet-bulb passes J2. If
            ' the result stays at Tbt, the start drops by 10, with up to five starts.
            For M = 1 To 5
                Dim DTT As Single
                DTT = T2wbtemp - Tbt
                ARI.T2wb = Tbt
                For K = 1 To 4

                    DTT /= 10.0!
                    For J = 1 To 10
                        ARI.T2wb = ARI.T2wb + DTT
                        ARI.X = AirUtl.ARIAbsUmidity(ARI.T2, ARI.T2wb, ARI.Pbatter)
                        ARI.EnthJ = AirUtl.ARIEnthalpy(ARI.T2, ARI.X)
                        EH = ARI.EnthJ * ARI.F4
                        If EH > ARI.J2 Then
                            ARI.T2wb = ARI.T2wb - DTT
                            ' Setting J past 10 ends the inner For at the next Next. The step-back
                            ' has already undone the overshoot.
                            J = 99
                        End If
                    Next
                Next
                If ARI.T2wb > Tbt Then Exit For
                If M < 5 Then Tbt -= 10.0!
            Next
            ' A result equal to the last start means no step ever stayed below J2, so the search
            ' failed.
            If ARI.T2wb = Tbt Then ARI.ErMesg = " ERRORE BULBO UMIDO USCITA"
        End If
        ARI.DPAJ = TelleRix.AirUt2.DryAirDP(ARI)   'PRESS. LOSS AIR DI RINNOVO SIDE BASSA VELOCITA'
        ARI.DPariaSecca = TelleRix.AirUt2.DryAirDP(ARI)     'PRESS DROP ARIA SOLA
        ' Equivalent tube length per circuit: LS times tubes per circuit, plus KB per bend between
        ' them, times 0.001.
        ARI.LE = 0.001 * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.RealTotNT / ARI.NC - 1.0!))
        ' Water-side pressure drop is computed only when StandardCalc is nonzero.
        If ARI.StandardCalc <> 0 Then ARI.DPW = TelleRix.AirUt2.WaterDP(ARI)
    End Sub
End Class

Public Class CalcEuro5
    ''' <summary>
    ''' Water or steam coil rating with a fixed-form water-side coefficient and no property
    ''' iteration. Heat comes from an effectiveness formula, then may be replaced by a crossflow or
    ''' log-mean result before rows, enthalpy, wet-bulb and pressure drops follow.
    ''' </summary>
    Public Shared Sub calc4105(ByRef ARI As AriType.Aridata)

        'April 2010

        Dim EH As Single
        Dim TWM As Single
        Dim EL1 As Single
        Dim EL2 As Single
        Dim DT1TW1 As Single
        ARI.RC = 1.0#
        ARI.J1 = ARI.H1
        '26 luglio 2013
        If ARI.IsSteamCoil <> 0 Then
            'vuol dire che dobbiamo fare il CheckSteam prima
            ARI.DTW = 0.001
            ARI.WW = 0.001
        Else
            If ARI.WWI > 0.0# Then
                ARI.WW = ARI.WWI * 1000.0!
                ' F4 acts as the fluid specific heat. Example: QT=8000, WW=1, F4=4000 give DTW=2,
                ' subtracted from TW1 when the air is colder.
                ARI.DTW = ARI.QT / ARI.WW / ARI.F4
                If ARI.T1 < ARI.TW1 Then
                    ARI.TW2 = ARI.TW1 - ARI.DTW
                Else
                    ARI.TW2 = ARI.TW1 + ARI.DTW
                End If
            Else
                ARI.DTW = Math.Abs(ARI.TW1 - ARI.TW2)
                ARI.WW = ARI.QT / ARI.DTW / ARI.F4
            End If
        End If

        Dim AIT As Single
        AIT = Math.Pow(ARI.DI, 2.0#) * 3.1416 / 4.0#
        ARI.AIX = AIT * ARI.NC / 1000000.0!
        ' In catalog mode the velocity is fixed at 1.2192 and the circuit count NC is derived from
        ' it. The later AIX and LE then disagree with the NC used for AIX above.
        If ARI.CATALOGO <> 0 Then
            ARI.VW = 1.2192
            ARI.NC = ARI.WW / AIT / ARI.VW
        Else
            ARI.VW = ARI.WW / AIT / ARI.NC
        End If
        ARI.TWM = (ARI.TW1 + ARI.TW2) / 2.0!
        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR
        ARI.LE = 0.001 * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.RealTotNT / ARI.NC - 1.0!))

        Calc4.AriCoeffs(ARI)
        ARI.FA = 1.0! / ARI.RaD
        ARI.F = ARI.FA
        Calc4.FinEffic(ARI)
        ARI.RMD = ARI.RF + ARI.RT
        ARI.RatioM = ARI.CPG * ARI.QA / (ARI.F4 * ARI.WW)

        Dim FWI As Single
        FWI = (4209.15 * (Math.Pow(ARI.VW, 0.8)) / (Math.Pow(ARI.DI, 0.2)))
        Dim FW0 As Single
        FW0 = 1.0! / FWI
        ARI.DTA = ARI.QT / (ARI.CPG * ARI.QA)
        ARI.T2 = ARI.T1 - ARI.DTA
        If ARI.TW1 > ARI.T1 Then ARI.T2 = ARI.T1 + ARI.DTA
        ARI.DTW = ARI.QT / (ARI.F4 * ARI.WW)

        ' Mean water temperature moves half of DTW away from TW1, in the direction the water heats
        ' or cools.
        TWM = ARI.TW1 + ARI.DTW / 2.0!
        If ARI.T1 < ARI.TW1 Then TWM = ARI.TW1 - ARI.DTW / 2.0!
        ARI.TWM = TWM
        ARI.FW = FWI * (1.352 + 0.0198 * ARI.TWM)


        ' A positive HiInput overrides the correlation. Steam uses a very large FW, which makes RW
        ' nearly just fouling.
        If ARI.HiInput > 0.0# Then
            ARI.FW = ARI.HiInput
        Else
            '26 luglio 2013
            If ARI.IsSteamCoil <> 0 Then
                ARI.FW = 10000.0#
            End If
        End If

        ARI.RW = ARI.B * ((1.0! / ARI.FW) + ARI.FF)
        Dim RT As Single    'Resistenza Totale
        RT = ARI.RaD + ARI.RMD + ARI.RW

        DT1TW1 = Math.Abs(ARI.T1 - ARI.TW1)

        ' C0 is the air-side transfer units, area over air capacity rate times total resistance.
        ARI.C0 = ARI.AO / (ARI.CPG * ARI.QA * RT)


        ' Steam gives zero capacity ratio, so effectiveness reduces to 1-exp(-C0), and the row
        ' formulas are skipped.
        If ARI.IsSteamCoil <> 0 Then
            ARI.E = 1.0# - Math.Exp(-ARI.C0)
            GoTo Quadro3
        End If

        ' One row, two rows and three or more rows use separate effectiveness forms in C0 and
        ' RatioM. The last is the counterflow form (1-e)/(1-R*e) with e=exp(-C0*(1-R)).
        If ARI.NR = 1.0# Then
            ARI.E = (1.0# - Math.Exp(-ARI.RatioM * (1.0# - Math.Exp(-ARI.C0)))) / ARI.RatioM
        Else
            If ARI.NR = 2.0# Then
                ARI.E = Math.Exp(-ARI.C0 / 2.0!)
                Dim PX, PY, PZ As Single
                PX = Math.Exp(ARI.RatioM * (1.0! - ARI.E))
                PY = 1.0! / PX
                PZ = (PX + PY) / 2.0!
                Dim W As Single
                W = (PX - PY) / 2.0!
                ARI.E = (1 - (PY / (PZ + ARI.E * W))) / ARI.RatioM
            Else
                ARI.E = Math.Exp(-ARI.C0 * (1.0! - ARI.RatioM))
                ARI.E = (1 - ARI.E) / (1 - ARI.RatioM * ARI.E)
            End If
        End If
Quadro3:
        ' Duty is air capacity times effectiveness times the inlet temperature difference,
        ' adjusted by SurfFactVal and TOLER.
        ARI.QS = ARI.CPG * ARI.QA * ARI.E * DT1TW1 / ARI.SurfFactVal * ARI.TOLER

        Dim QSO As Single
        QSO = ARI.QS

        Dim ZZ, ZZZ As Single
        Dim DTM As Single

        ' Crossflow without an input film coefficient uses a water-side effectiveness and water
        ' capacity. This result bypasses TOLER.
        If Not (ARI.HiInput > 0) And ARI.CROSS <> 0 Then
            ZZ = (ARI.CPG * ARI.QA) / (ARI.WW * ARI.F4)
            ZZZ = ARI.AO / (ARI.SurfFactVal * ARI.CPG * ARI.QA * RT)

            ZZZ = (1 - Math.Exp(-ZZ * (1 - Math.Exp(-ZZZ))))


            ARI.QS = ARI.WW * ARI.F4 * ZZZ * DT1TW1
        Else
            ' The end differences depend on which stream is hotter and on PARALLEL. Both must be
            ' positive for the log mean below.
            If ARI.T1 > ARI.TW1 Then
                If ARI.PARALLEL <> 0 Then
                    EL1 = ARI.T1 - ARI.TW1
                    EL2 = ARI.T2 - ARI.TW2
                Else
                    EL1 = ARI.T1 - ARI.TW2
                    EL2 = ARI.T2 - ARI.TW1
                End If
                GoTo Quadro4
            End If

            If ARI.PARALLEL <> 0 Then
                EL1 = ARI.TW1 - ARI.T1
                EL2 = ARI.TW2 - ARI.T2
            Else
                EL1 = ARI.TW1 - ARI.T2
                EL2 = ARI.TW2 - ARI.T1
            End If

Quadro4:
            ' A non-positive end difference sets a tiny duty, so NrReq becomes very large instead
            ' of failing in the logarithm.
            If EL1 <= 0 Or EL2 <= 0 Then
                ARI.QS = 1.0# / 1000000.0#
                GoTo Quadro5
            End If
            ' Example: EL1=20, EL2=10 give 10/ln2 ≈ 14.43.
            DTM = ((EL1 - EL2) / (Math.Log(EL1 / EL2)))
            ARI.QS = ARI.AO * DTM / RT / ARI.SurfFactVal * ARI.TOLER
        End If

Quadro5:
        ARI.NrReq = ARI.NR * ARI.QT / ARI.QS

        ARI.RW = ARI.B * ((1.0! / ARI.FW) + ARI.FF)
        ARI.J2 = ARI.J1 - ARI.QT / ARI.WA60
        If ARI.TW1 > ARI.T1 Then ARI.J2 = ARI.J1 + ARI.QT / ARI.WA60

        If ARI.X1 <= 0.0# Then
            ARI.UR2 = 0.0#
            ARI.T2wb = 0.0#
        Else
            ARI.X = ARI.X1 / 1000.0!
            ARI.UR2 = AirUtl.ARIRelHum(ARI.T2, ARI.X, ARI.Pbatter)
            Dim AUXT As Single
            AUXT = ARI.T2
            ' The search starts 1 degree below the lowest of 5 and the four stream temperatures,
            ' so it begins under any expected wet-bulb.
            Dim Tbt As Single = 5.0#

            If Tbt > ARI.TW2 Then Tbt = ARI.TW2
            If Tbt > ARI.TW1 Then Tbt = ARI.TW1
            If Tbt > ARI.T2 Then Tbt = ARI.T2
            If Tbt > ARI.T1 Then Tbt = ARI.T1
            Tbt = Tbt - 1.0!


            Dim DTT As Single
            DTT = AUXT - Tbt

            ARI.T2wb = Tbt
            ' Single-start version of the wet-bulb search. Exit For leaves only the J loop, so
            ' each later decade refines from the stepped-back value.
            For K = 1 To 4

                DTT = DTT / 10.0!
                For J = 1 To 10
                    ARI.T2wb = ARI.T2wb + DTT
                    ARI.X = AirUtl.ARIAbsUmidity(ARI.T2, ARI.T2wb, ARI.Pbatter)
                    ARI.EnthJ = AirUtl.ARIEnthalpy(ARI.T2, ARI.X)
                    EH = ARI.EnthJ * ARI.F4
                    If EH > ARI.J2 Then
                        ARI.T2wb = ARI.T2wb - DTT
                        Exit For
                    End If
                Next
            Next
            ' No accepted step leaves T2wb at the start, which is reported as a wet-bulb failure.
            If ARI.T2wb = Tbt Then ARI.ErMesg = "ERRORE BULBO UMIDO USCITA"
        End If

        ARI.DPAJ = TelleRix.AirUt2.DryAirDP(ARI)
        ARI.DPariaSecca = TelleRix.AirUt2.DryAirDP(ARI)
        ' Unlike calc4108, the water pressure drop is always computed here.
        ARI.DPW = TelleRix.AirUt2.WaterDP(ARI)
    End Sub
End Class

Public Class CalcEuro6
    ''' <summary>
    ''' Finds the inlet dew point T21, then either marks the whole surface dry or stores saturated
    ''' enthalpy at the dew point in H21.
    ''' </summary>
    Public Shared Sub EnteringDewPoint(ByRef ARI As AriType.Aridata)
        'VALE PER TUTTI I CASI DI CLASSE 4

        Dim EM As Single

        ARI.X = AirUtl.ARIAbsUmidity(ARI.T1, ARI.T1wb, ARI.Pbatter)
        Dim VN As Single

        'faster
        VN = ARI.Pbatter * ARI.X / (0.62198 + ARI.X)

        ' Colder inlet air starts the search lower, at -40 or -60, so the dew point lies above the
        ' start.
        ARI.T21 = -20.0#
        If ARI.T1 < 0.0# Then ARI.T21 = -40.0#
        If ARI.T1 < -30.0# Then ARI.T21 = -60.0#

        EM = ARI.T1wb - ARI.T21

        ' Four decades of ten steps from the start toward T1wb, stepping back once saturation
        ' pressure exceeds VN. Example: start -20, T1wb 10 gives steps 3, 0.3, 0.03, 0.003.
        For K = 1 To 4
            EM = EM / 10.0!
            For J = 1 To 10
                ARI.T21 = ARI.T21 + EM
                If AirUtl.ARISatVaporPress(ARI.T21) > VN Then
                    ARI.T21 = ARI.T21 - EM
                    J = 99
                End If
            Next
        Next
        ' A dew point below the inlet fluid temperature means no condensation, so all area AO
        ' counts as dry.
        If ARI.T21 < ARI.TW1 Then

            ARI.AC = ARI.AO
            ARI.ACD = ARI.AO
            ARI.ACW = 0.0#
        Else

            ARI.X = AirUtl.ARIAbsUmidity(ARI.T21, ARI.T21, ARI.Pbatter)
            ARI.EnthJ = AirUtl.ARIEnthalpy(ARI.T21, ARI.X)
            ARI.H21 = ARI.EnthJ * ARI.F4


        End If
    End Sub

    ''' <summary>
    ''' Searches the mean surface temperature TSM at which the line TWM + CAppr*(HM - saturated
    ''' enthalpy) meets the surface temperature. Spray coils swap the bounds to run from T21 toward
    ''' TWM.
    ''' </summary>
    Public Shared Sub FindSurfTemp(ByRef ARI As AriType.Aridata)
        'VALE PER TUTTI I CASI DI CLASSE 4
        Dim EM As Single
        Dim Y0 As Single
        Dim A1 As Single

        Dim TCPA As Single
        Dim ESM As Single

        A1 = ARI.T21
        TCPA = ARI.TWM
        If ARI.IsSprayCoil <> 0 Then
            TCPA = ARI.T21
            A1 = ARI.TWM
        End If


        EM = A1 - TCPA
        ARI.TSM = TCPA
        For K = 1 To 4
            EM = EM / 10.0!
            For J = 1 To 10
                ARI.TSM = ARI.TSM + EM
                ARI.X = AirUtl.ARIAbsUmidity(ARI.TSM, ARI.TSM, ARI.Pbatter)
                ARI.EnthJ = AirUtl.ARIEnthalpy(ARI.TSM, ARI.X)
                ESM = ARI.EnthJ * ARI.F4
                Y0 = ARI.TWM + ARI.CAppr * (ARI.HM - ESM)

                ' Y0 below TSM means the trial has passed the balance point, so the last step is
                ' undone.
                If Y0 < ARI.TSM Then
                    ARI.TSM = ARI.TSM - EM
                    J = 99

                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Inlet-end surface temperature pairs air inlet enthalpy H1 with fluid outlet TW2 through
    ''' coefficient C. The search runs from TW2 up toward T1, or from the lower of T21 and TW2 for
    ''' spray coils.
    ''' </summary>
    Public Shared Sub SurfTempAtInlet(ByRef ARI As AriType.Aridata)
        'VALE PER TUTTI I CASI DI CLASSE 4

        Dim EM As Single
        Dim Y As Single

        Dim TCPA As Single
        Dim A1 As Single

        A1 = ARI.T1
        TCPA = ARI.TW2
        If ARI.IsSprayCoil <> 0 Then
            TCPA = ARI.T21
            A1 = ARI.TW1
            If ARI.TW2 < TCPA Then
                TCPA = ARI.TW2
            End If
        End If

        EM = A1 - TCPA
        ARI.TS1 = TCPA
        For K = 1 To 4
            EM = EM / 10.0!
            For J = 1 To 10
                ARI.TS1 = ARI.TS1 + EM
                ARI.X = AirUtl.ARIAbsUmidity(ARI.TS1, ARI.TS1, ARI.Pbatter)
                ARI.EnthJ = AirUtl.ARIEnthalpy(ARI.TS1, ARI.X)
                ARI.HS1 = ARI.EnthJ * ARI.F4
                Y = ARI.TW2 + ARI.C * (ARI.H1 - ARI.HS1)
                If Y < ARI.TS1 Then
                    ARI.TS1 = ARI.TS1 - EM
                    J = 99
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Outlet-end counterpart: pairs air outlet enthalpy H2 with fluid inlet TW1 and searches from
    ''' TW1 toward T1.
    ''' </summary>
    Public Shared Sub SurfTemAtOutlet(ByRef ARI As AriType.Aridata)
        'VALE PER TUTTI I CASI DI CLASSE 4

        Dim EM As Single
        Dim Y As Single

        Dim TCPA As Single
        Dim A1 As Single

        A1 = ARI.T1
        TCPA = ARI.TW1
        If ARI.IsSprayCoil <> 0 Then
            TCPA = ARI.T21
            A1 = ARI.TW1

        End If

        EM = A1 - TCPA
        ARI.TS2 = TCPA
        For K = 1 To 4
            EM = EM / 10.0!
            For J = 1 To 10
                ARI.TS2 = ARI.TS2 + EM
                ARI.X = AirUtl.ARIAbsUmidity(ARI.TS2, ARI.TS2, ARI.Pbatter)
                ARI.EnthJ = AirUtl.ARIEnthalpy(ARI.TS2, ARI.X)
                ARI.HS2 = ARI.EnthJ * ARI.F4
                Y = ARI.TW1 + ARI.C * (ARI.H2 - ARI.HS2)
                If Y < ARI.TS2 Then

                    ARI.TS2 = ARI.TS2 - EM
                    J = 99
                End If
            Next
        Next


    End Sub
    ''' <summary>
    ''' Finds the temperature whose saturated enthalpy, scaled by F4, matches HES, searching from
    ''' TW1 toward T1.
    ''' </summary>
    Public Shared Sub EffectSurfTemp(ByRef ARI As AriType.Aridata)
        'VALE PER TUTTI I CASI DI CLASSE 4

        Dim EM As Single
        Dim A1 As Single

        Dim TCPA As Single

        A1 = ARI.T1
        TCPA = ARI.TW1
        If ARI.IsSprayCoil <> 0 Then
            TCPA = ARI.T21
            A1 = ARI.TW1
        End If

        EM = A1 - TCPA
        ARI.TES = TCPA
        For K = 1 To 4
            EM = EM / 10.0!
            For J = 1 To 10
                ARI.TES = ARI.TES + EM
                ARI.X = AirUtl.ARIAbsUmidity(ARI.TES, ARI.TES, ARI.Pbatter)
                ARI.EnthJ = AirUtl.ARIEnthalpy(ARI.TES, ARI.X)
                If ARI.EnthJ * ARI.F4 > ARI.HES Then
                    ARI.TES = ARI.TES - EM
                    J = 99
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Leaving wet-bulb from outlet enthalpy H2, with five decades, so the last step is one
    ''' ten-thousandth of the range. The upper bound is T2+30, or T2 for spray coils.
    ''' </summary>
    Public Shared Sub LeavingCondit(ByRef ARI As AriType.Aridata)
        'VALE PER TUTTI I CASI DI CLASSE 4

        Dim EM As Single
        Dim A1, TCPA As Single

        A1 = ARI.T2 + 30.0!
        TCPA = ARI.TW1
        If ARI.IsSprayCoil <> 0 Then
            TCPA = ARI.T21
            A1 = ARI.T2

        End If


        EM = A1 - TCPA
        ARI.T2wb = TCPA
        For K = 1 To 5
            EM = EM / 10.0!
            For J = 1 To 10
                ARI.T2wb = ARI.T2wb + EM
                ARI.X = AirUtl.ARIAbsUmidity(ARI.T2, ARI.T2wb, ARI.Pbatter)
                ARI.EnthJ = AirUtl.ARIEnthalpy(ARI.T2, ARI.X)
                If ARI.EnthJ * ARI.F4 > ARI.H2 Then
                    ARI.T2wb = ARI.T2wb - EM
                    J = 99
                End If
            Next


        Next
        ' J1 takes the unscaled enthalpy of the last evaluation in the search, which may be the
        ' stepped-back overshoot.
        ARI.J1 = ARI.EnthJ

        ARI.UR2 = AirUtl.ARIRelHum(ARI.T2, ARI.X, ARI.Pbatter)
        ARI.X2 = ARI.X * 1000.0!

        ' Humidity above saturation, or a wet-bulb above dry-bulb, is clamped to saturated air at
        ' the wet-bulb.
        If ARI.UR2 > 100.0# Or ARI.T2wb > ARI.T2 Then
            ARI.UR2 = 100.0#
            ARI.T2 = ARI.T2wb


        End If
    End Sub
End Class
