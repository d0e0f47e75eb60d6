''' <summary>
''' Sizes a finned air-to-fluid coil from the raw Dati input strings held in one Aridata record,
''' which every routine reads and updates through ByRef. PrelimConver must run first, because
''' PrelimFLUIDS and FaceDimens read the Geometria, Overall and air-flow fields it sets.
''' CoilOperationCalc then calls Nucleo, either once or repeatedly while stepping up a trial load;
''' Nucleo runs Section1Calc and then the cooling or heating rows loop. Each rows loop tries row
''' counts upward, and its circuits loop tries tubes in series downward, until the calculated power
''' exceeds the required power. A non-blank ErMesg is the stop signal checked after most steps,
''' while "OK" from CalcWithOverallDim means the overall dimensions have converged.
''' </summary>
Public Class Calc1
''' <summary>
''' Returns -1 when the tube material and the folded geometry code fall inside one row of the paired
''' min/max tables, and 0 otherwise. In the 0 case, StandardMatTub receives the lower material bound
''' of the first row matching the geometry alone. PrelimConver treats a 0 result as an error. On
''' either path, SpessTubStd is cut from the 4-character slot indexed by K1T.
''' </summary>
Shared Function ChkTubMat(ByRef ARI As AriType.Aridata)
    Dim K1, K2 As Integer
    Dim K1T As Integer
    Dim StdGeom, StdGeoms As String
    Dim StdMat, StdMatS As String
    ChkTubMat = -1
    K1 = ARI.Geometria
    ' Geometries 8 and 10 share the table rows of geometry 1, and geometry 9 shares those of 3, so
    ' every lookup below uses the folded code.
    If K1 = 8 Then K1 = 1
    If K1 = 10 Then K1 = 1
    If K1 = 9 Then K1 = 3
    K2 = 14
    StdGeom = "1 3 1 4 5 6 5 8 1 5 1 1 4 "
    StdGeoms = "2 3 2 4 5 7 5 8 1 5 1 1 4 "
    StdMat = "1 1 3 5 5 5 7 5 7 1 5 9 7 "
    StdMatS = "2 2 4 6 6 6 8 6 8 2 5 9 8 "
    For K1T = 1 To K2
        ' A row matches when both the material and the geometry lie within its inclusive bounds;
        ' the jump leaves K1T on the matching row, which the thickness lookup then reuses.
        If ARI.TubMat >= AirUt2.fng(K1T, StdMat, 2) And ARI.TubMat <= AirUt2.fng(K1T, StdMatS, 2) And K1 >= AirUt2.fng(K1T, StdGeom, 2) And K1 <= AirUt2.fng(K1T, StdGeoms, 2) Then GoTo FoundStd
    Next K1T
    ARI.StandardMatTub = 1
    ChkTubMat = 0
    For K1T = 1 To K2
        If K1 >= AirUt2.fng(K1T, StdGeom, 2) And K1 <= AirUt2.fng(K1T, StdGeoms, 2) Then
            ARI.StandardMatTub = AirUt2.fng(K1T, StdMat, 2)
            Exit For
        End If
    Next K1T
FoundStd:
    ' Slot start is K1T*4-3, so K1T=1 reads characters 1-4 and K1T=3 reads characters 9-12; DecP
    ' in PrelimConver turns the slot into the thickness.
    ARI.SpessTubStd = Mid(".400.3501.001.502.102.351.501.501.00.7501.501.001.000.40", ((K1T * 4) - 3), 4)
End Function
''' <summary>
''' When the Eurovent path has run, its outlet dry-bulb and wet-bulb values are taken as final.
''' Otherwise the outlet state is derived from an enthalpy balance at the AirT2 already set.
''' </summary>
Shared Sub CalcAirOffConditions(ByRef ARI As AriType.Aridata)
    Dim EnthalpyOutCoil As Single
    If ARI.ExecAriCalc Then
        ARI.AirT2 = ARI.T2
        ARI.LeavingWB = ARI.T2wb
    Else
        ' Outlet enthalpy is the inlet enthalpy minus the removed power per unit of air mass flow
        ' (kcal/h divided by kg/h).
        EnthalpyOutCoil = ARI.AirEntalpy1 - ARI.ReqPowerKcalh / ARI.AirG
        ARI.UR2 = AirUt2.RelUmid(ARI.AirT2, AirUt2.AbsHumid2(ARI.AirT2, EnthalpyOutCoil), ARI.PRESS)
        If ARI.UR2 < 0 Then ARI.UR2 = 0
        ' Above 100% the computed state is supersaturated, so the outlet is moved onto saturation.
        ' When a wet-bulb was given as input, AirT2 becomes the leaving wet-bulb instead.
        If ARI.UR2 > 100 Then
            If AirUt2.DecP(ARI.Dati.TBU2) <> 0 Then
                ARI.AirT2 = ARI.LeavingWB
                ARI.UR2 = 100
            ElseIf ARI.IsWithAirOffTemp Then
                ARI.AirT2 = AirUt2.SaturTemp(EnthalpyOutCoil, ARI.PRESS)
                ARI.UR2 = 100
                ARI.LeavingWB = ARI.AirT2
            Else
                ARI.AirT2 = AirUt2.SaturTemp(EnthalpyOutCoil, ARI.PRESS)
                ARI.UR2 = 100
                ARI.LeavingWB = ARI.AirT2
            End If
        End If
        ' A wet-bulb can never exceed the dry-bulb, so it is capped at AirT2.
        If ARI.LeavingWB > ARI.AirT2 Then ARI.LeavingWB = ARI.AirT2
    End If
End Sub
''' <summary>
''' AirGC scales the sensible capacity rate AirG0 by 1/RC. The external coefficient is divided by
''' sqrt(RCT*RC), where RCT is RC floored at 0.5 for geometry 2 and at 0.66 otherwise, unless PA is
''' 0.001. Example: RC=0.4 with geometry 1 gives RCT=0.66 and sqrt(0.264)=0.514, so HRExternal is
''' about 1.95 times HfExternal.
''' </summary>
Shared Sub CalcMoreValsFromRC(ByRef ARI As AriType.Aridata)
    ARI.AirGC = ARI.AirG0 / ARI.RC
    Dim RCT As Single
    RCT = ARI.RC
    If ARI.PA <> 0.001 Then
        If ARI.Geometria = 2 Then
            If ARI.RC < 0.5 Then RCT = 0.5
        Else
            If ARI.RC < 0.66 Then RCT = 0.66
        End If
    End If
    ARI.HRExternal = ARI.HfExternal / Math.Sqrt(RCT * ARI.RC)
End Sub
''' <summary>
''' Derives RC as sensible heat divided by total heat, cp*(T1-Tcontact)/(h1-h2). Without a fixed
''' air-off temperature, the contact state comes from the required power. With one, the contact
''' temperature comes from AirT2 and FrazTrattata, and the required power and fluid flow are
''' recomputed from RC. An ErMesg of "NextNR" makes CoolingRowsCycle skip to the next row count.
''' </summary>
Shared Sub CalcValsFromRC(ByRef ARI As AriType.Aridata)
    Dim InTsat, Enthalpy2 As Single
    Dim Temp2 As Single
    ARI.ErMesg = " "
    If Not ARI.IsWithAirOffTemp Then
        ' After the first Eurovent pass (AriCycles > 0), RC is recomputed directly from the
        ' sensible drop that AriCalc reported.
        If ARI.AriCycles > 0 Then
            ARI.RC = ARI.AirG0 * (ARI.T1 - ARI.AirT2) / ARI.ReqPowerKcalh
        Else
            ' Only the treated fraction of the air reaches the contact state, so the enthalpy drop
            ' per kg is larger than Q/AirG by a factor of 1/FrazTrattata.
            Enthalpy2 = ARI.AirEntalpy1 - (ARI.ReqPowerKcalh / (ARI.AirG * ARI.FrazTrattata))
            InTsat = AirUt2.SaturTemp(Enthalpy2, ARI.PRESS)
            If AirUt2.VapPress(InTsat) > ARI.PRESS Then
                ARI.RC = 1 'borderline case - must give env. value in case of the highest dh/dT slope at very low temp
            Else
                ARI.RC = ARI.CpAriaUmid * (ARI.T1 - InTsat) / (ARI.AirEntalpy1 - Enthalpy2)
            End If
        End If
        ' Values outside 0..1 are not physical for a sensible ratio, so they fall back to 1,
        ' meaning all heat is sensible.
        If ARI.RC > 1 Or ARI.RC < 0 Then ARI.RC = 1
    Else
        ' With no inlet humidity there is no latent load, so RC is 1.
        If ARI.UmidRel1 <= 0 Then
            ARI.RC = 1
        Else
            If ARI.AriCycles > 0 Then
                ARI.RC = ARI.AirG0 * (ARI.T1 - ARI.AirT2) / ARI.ReqPowerKcalh
            Else
                ' Example: T1=27, AirT2=15 and FrazTrattata=0.8 give Temp2 = 27 - 12/0.8 = 12. If
                ' this falls below the fluid inlet TE, the coil cannot reach it at this row count.
                Temp2 = ARI.T1 - ((ARI.T1 - ARI.AirT2) / ARI.FrazTrattata)
                If Temp2 < ARI.TE Then
                    ARI.ErMesg = "NextNR"
                    Exit Sub
                End If
                InTsat = Temp2
                Enthalpy2 = AirUt2.Enthalpy(InTsat, 1, ARI.PRESS)
                If AirUt2.VapPress(InTsat) > ARI.PRESS Then
                    ARI.RC = 1
                Else
                    ARI.RC = ARI.CpAriaUmid * (ARI.T1 - Temp2) / (ARI.AirEntalpy1 - Enthalpy2)
                End If
            End If
        End If
        If ARI.RC > 1 Or ARI.RC < 0 Then ARI.RC = 1
        ' The air-off temperature is fixed here, so the load follows from it: sensible power
        ' divided by RC.
        ARI.ReqPowerKcalh = ARI.AirG0 * (ARI.T1 - ARI.AirT2) / ARI.RC
        If ((ARI.FreoNum = 0) And Not (ARI.IsQwFromInput)) Then
            ' Water-like fluid with no flow given: the flow is the load divided by the fluid's
            ' heat per litre over TU-TE.
            ARI.QW = ARI.ReqPowerKcalh / ((ARI.TU - ARI.TE) * ARI.LiqHeatCapac * ARI.LiqDensity)
        ElseIf (ARI.FreoNum > 0) Then
            ARI.QW = ARI.ReqPowerKcalh / (ARI.FreonDJ * ARI.LiqDensity)
        ElseIf ARI.IsQwFromInput Then
            ' Flow given: the fluid outlet temperature follows instead, and the inlet temperature
            ' difference is refreshed because TU has changed.
            ARI.TU = ARI.TE + ARI.ReqPowerKcalh / ((ARI.QW * ARI.LiqHeatCapac) * ARI.LiqDensity)
            If (ARI.PARALLEL) Then
                ARI.DeltaTEnt = ARI.T1 - ARI.TE
            Else
                ARI.DeltaTEnt = ARI.T1 - ARI.TU
            End If
        End If
    End If
End Sub
''' <summary>
''' After DimensCalc, compares the frame length with the overall length and derives a new finned
''' length. The new length is AripNEW = OverallA - (frame - IA); for example, OverallA=1000 with
''' frame 1080 and IA=1000 gives 920. When IA is unchanged, ErMesg becomes "OK" and the rows loops
''' accept the size; otherwise IA is replaced and the caller recomputes from CheckAgain.
''' </summary>
Shared Sub CalcWithOverallDim(ByRef ARI As AriType.Aridata)
    Dim AripNEW As Integer
    ' The pitch is the two digits after the first character of PASSO, so "P60-16" gives 60.
    Dim Pitch As Single = Val(Mid(Trim(ARI.PASSO), 2, 2))
    Calc5.DimensCalc(ARI)
    ' Gas coils with vapour position 3 are sized from the B frame dimension; other gas positions
    ' and all other fluids use the A frame dimension.
    If ARI.FluidoInt = 3 And ARI.PosizVap = 3 Then
        If ARI.CoilFTB = 0 Then
            AripNEW = ARI.IA
        Else
            AripNEW = CSng(ARI.OverallA - (ARI.CoilFTB - ARI.IA))
        End If
    ElseIf ARI.FluidoInt = 3 And (ARI.PosizVap = 1 Or ARI.PosizVap = 2) Then
        If ARI.CoilFTA = 0 Then
            AripNEW = ARI.IA
        Else
            AripNEW = CSng(ARI.OverallA - (ARI.CoilFTA - ARI.IA))
        End If
        ' The face height moves by one tube pitch (40 or 60 mm, else the PASSO pitch) toward OverallB; geometry 2
        ' counts twice the tubes per pitch.
        If ARI.CoilFTB > ARI.OverallB Then
            If ARI.Geometria = 10 Then
                ARI.EffectiveFaceHi = ARI.EffectiveFaceHi - 40
                ARI.QuotB = ARI.EffectiveFaceHi
                ARI.NT = ARI.EffectiveFaceHi / 40
            ElseIf ARI.Geometria = 1 Or ARI.Geometria = 2 Then
                ARI.EffectiveFaceHi = ARI.EffectiveFaceHi - 60
                ARI.QuotB = ARI.EffectiveFaceHi
                ARI.NT = ARI.EffectiveFaceHi / 60
                If ARI.Geometria = 2 Then
                    ARI.NT = ARI.NT * 2
                End If
            Else
                ARI.EffectiveFaceHi = ARI.EffectiveFaceHi - Pitch
                ARI.QuotB = ARI.EffectiveFaceHi
                ARI.NT = ARI.EffectiveFaceHi / Pitch
            End If
        ElseIf ARI.CoilFTB < ARI.OverallB Then
            If ARI.Geometria = 10 Then
                If ARI.OverallB - ARI.CoilFTB >= 40 Then
                    ARI.EffectiveFaceHi = ARI.EffectiveFaceHi + 40
                    ARI.QuotB = ARI.EffectiveFaceHi
                    ARI.NT = ARI.EffectiveFaceHi / 40
                End If
            ElseIf ARI.Geometria = 1 Or ARI.Geometria = 2 Then
                If ARI.OverallB - ARI.CoilFTB >= 60 Then
                    ARI.EffectiveFaceHi = ARI.EffectiveFaceHi + 60
                    ARI.QuotB = ARI.EffectiveFaceHi
                    ARI.NT = ARI.EffectiveFaceHi / 60
                    If (ARI.Geometria = 2) Then
                        ARI.NT = ARI.NT * 2
                    End If
                End If
            Else
                If ARI.OverallB - ARI.CoilFTB >= Pitch Then
                    ARI.EffectiveFaceHi = ARI.EffectiveFaceHi + Pitch
                    ARI.QuotB = ARI.EffectiveFaceHi
                    ARI.NT = ARI.EffectiveFaceHi / Pitch
                End If
            End If
        End If
    Else
        If ARI.CoilFTA = 0 Then
            AripNEW = ARI.IA
        Else
            AripNEW = CSng(ARI.OverallA - (ARI.CoilFTA - ARI.IA))
        End If
    End If

    ' Blank first, so a stale message from an earlier call cannot read as "OK".
    ARI.ErMesg = " "
    If (AripNEW = ARI.IA) Then
        ARI.ErMesg = "OK"
    Else
        ARI.IA = AripNEW
    End If

End Sub
''' <summary>
''' Tries tubes in series from MaxTubInSer down to 1. Odd counts above 2 are skipped, and the
''' circuit count is NC = round(RealTotNT / series). For water-like fluids, the first candidate
''' whose pressure drop is under MaxDPW is accepted. For refrigerant, the best-power circuit count
''' is tracked in BestCircuit and PrecPower, and the loop stops once power starts falling while
''' DtPrec stays below 2. With PrefixedCirc set, only a single pass runs, using the existing NC.
''' </summary>
Shared Sub CircuitsCoolingCycle(ByRef ARI As AriType.Aridata)
    Dim IPRIMO As Integer
    For NTTL = ARI.MaxTubInSer To 1 Step -1
        ARI.CircValLoop = NTTL
        If ARI.PrefixedCirc <> 0 Then GoTo CalcPow2 'PREFIXED NUMBER OF CIRC.
        ' IPRIMO is the largest even number not above the count, so a count of 5 gives 4 < 5 and
        ' is skipped, while 1 and 2 pass.
        IPRIMO = 2 * Int(ARI.CircValLoop / 2)
        If (IPRIMO < ARI.CircValLoop And ARI.CircValLoop > 2) Then GoTo NoGood2
        ' Adding 0.49 before Int rounds to nearest, so 48 tubes with 5 in series gives 9.6+0.49 =
        ' 10.09, and NC is 10.
        ARI.NC = Int(ARI.RealTotNT / ARI.CircValLoop + 0.49)
        ' Skips counts whose circuit number is below the minimum or repeats the previous
        ' candidate, since a repeat would give the same result.
        If (ARI.NC < ARI.MinCircNum Or ARI.NC = ARI.PrecCircNum) And ARI.CircValLoop > 1 Then GoTo NoGood2
CalcPow2:
        ARI.PrecCircNum = ARI.NC
        If ARI.FreoNum = 0 Then
            AirUt3.CalcPressDrop(ARI)
            ' Water faster than 2.3 rejects this count unless the fluid is glycol.
            If (Not ARI.IsGlycol) And ARI.VW > 2.3 Then GoTo NoGood2
            If ARI.DPWmH2O < ARI.MaxDPW Then Exit Sub
        Else
            Calc2.FreonTubeSideParms(ARI)
            Calc3.EvaporatorPower(ARI)
            ' With a fixed circuit count outside a given-rows run, zero power cannot improve by
            ' looping, so a "circuits" error stops the calculation.
            If (ARI.CalcPower = 0 And ARI.PrefixedCirc > 0) And Not ARI.ResaMax Then
                ARI.ErMesg = "circuits"
                Exit Sub
            End If
            If ARI.CalcPower < ARI.PrecPower And ARI.DtPrec < 2 Then Exit Sub
            ARI.BestCircuit = ARI.NC
            ARI.PrecPower = ARI.CalcPower
            ARI.DtPrec = ARI.DeltaTDrop
        End If
NoGood2:
        If ARI.PrefixedCirc <> 0 Then Exit Sub
    Next NTTL
End Sub
''' <summary>
''' Mirrors CircuitsCoolingCycle for condensers and heating fluids. Refrigerant always continues to
''' the next count until power drops with DtPrec below 3. For FreoNum 5, counts are also rejected
''' when the volumetric gas-velocity ratio exceeds 15. Water exits at the first count with pressure
''' drop under MaxDPW.
''' </summary>
Shared Sub CircuitsHeatingCycle(ByRef ARI As AriType.Aridata)
    Dim IPRIMO As Integer
    For NTTL = ARI.MaxTubInSer To 1 Step -1
        ARI.CircValLoop = NTTL
        If ARI.PrefixedCirc > 0 Then GoTo CalcPow
        IPRIMO = 2 * Int(ARI.CircValLoop / 2)
        If (IPRIMO < ARI.CircValLoop And ARI.CircValLoop > 2) Then GoTo NoGood2
        ARI.NC = Int(ARI.RealTotNT / ARI.CircValLoop + 0.49)
        If (((ARI.FreoNum = 5 And (ARI.QW * ARI.LiqDensity / (ARI.TubeSection * ARI.NC * ARI.GasDensity)) > 15) Or ARI.NC < ARI.MinCircNum Or ARI.NC = ARI.PrecCircNum) And ARI.CircValLoop > 1) Then GoTo NoGood2
CalcPow:
        ARI.PrecCircNum = ARI.NC
        If ARI.FreoNum = 0 Then
            AirUt3.CalcPressDrop(ARI)
            If (Not ARI.IsGlycol) And ARI.VW > 2.3 Then GoTo NoGood2
        Else
            Calc2.FreonTubeSideParms(ARI)
            Calc3.CondenserPower(ARI)
            If ARI.CalcPower < ARI.PrecPower And ARI.DtPrec < 3 Then Exit Sub
            ARI.BestCircuit = ARI.NC
            ARI.PrecPower = ARI.CalcPower
            ARI.DtPrec = ARI.DeltaTDrop
            GoTo NoGood2
        End If
        If ARI.DPWmH2O < ARI.MaxDPW Then Exit Sub
NoGood2:
        If ARI.PrefixedCirc <> 0 Then Exit Sub
    Next NTTL
End Sub
''' <summary>
''' With rows given in input and no load given, finds the largest load the coil reaches by stepped
''' search. Each of PASSITOH levels divides the step by PASSITOT and increases QMIN until the
''' calculated power falls below the request, then backs off 1.5 steps and refines. Cooling uses 250
''' steps per level, so the first step is QMAX/250 and the second QMAX/62500. Otherwise a single
''' Nucleo call uses the given load.
''' </summary>
Shared Sub CoilOperationCalc(ByRef ARI As AriType.Aridata)
    If ARI.ResaMax And (AirUt2.DecP(ARI.Dati.KCALH) = 0) Then
        Dim QMAX, QMIN As Single
        Dim ParzPow, PasSuppl As Single
        Dim PASSITOT, PASSITOH As Integer
        If ARI.HeatOrCool = 2 Then
            PASSITOT = 250
            PASSITOH = 4
        Else
            PASSITOT = 40
            PASSITOH = 4
        End If
        ' Upper bound: all air brought to the fluid inlet temperature, using 1.225 kg/m3 standard
        ' air density and humid-air cp.
        QMAX = Math.Abs(ARI.TE - ARI.T1) * 1.225 * ARI.CpAriaUmid * ARI.StdMCH 'QMAX IN KCALH
        PasSuppl = 1
        QMIN = 0
        For N1 = 1 To PASSITOH
            ARI.ResaMaxIQ = N1
            PasSuppl = PasSuppl / PASSITOT
            ParzPow = QMAX * PasSuppl
            For MC = 1 To PASSITOT
                ARI.ResaMaxIP = MC
                QMIN = (QMIN + ParzPow)
                ARI.ReqPowerKcalh = QMIN
                If ARI.RC > 0 Then
                    ' The trial load is sensible, so dividing by RC turns it into a total load
                    ' when a ratio is known.
                    ARI.ReqPowerKcalh = QMIN / ARI.RC
                End If
                Call Nucleo(ARI)
                If Not (ARI.ErMesg.Trim = "") Then Exit Sub
                If (ARI.CalcPower < ARI.ReqPowerKcalh) Then GoTo TroppoAlto
            Next MC
TroppoAlto:
            ' Steps back past the crossing so the next, finer level restarts just below it; this
            ' also runs when all PASSITOT steps pass without a crossing.
            QMIN = QMIN - ParzPow * 1.5
        Next N1
    Else
        Call Nucleo(ARI)
        If Not (ARI.ErMesg.Trim = "") Then Exit Sub
    End If
End Sub
''' <summary>
''' Tries row counts NR1..NR2 and exits at the first whose calculated power exceeds the required
''' power. For each count, it builds tube totals and the LMTD-based upper bound, then either skips
''' (bound too low, or the contact temperature is unreachable) or runs the circuits search and the
''' power calculation. CheckAgain re-enters when overall dimensions change IA, and gives up after 20
''' passes.
''' </summary>
Shared Sub CoolingRowsCycle(ByRef ARI As AriType.Aridata)
    Dim Itrial As Integer
    For NRTemp = ARI.NR1 To ARI.NR2
        ARI.NR = NRTemp
        ARI.HalfRow = 0
        ' Row count 0 means half a row, calculated as one row with the HalfRow flag (True = -1).
        If ARI.NR = 0 Then
            ARI.NR = 1
            ARI.HalfRow = -1
        End If
        Itrial = 0
CheckAgain:
        Itrial = Itrial + 1
        If Itrial > 20 Then
            ARI.ErCode = "050"
            ARI.ErMesg = "coil calculation not possible: change data"
            Exit Sub
        End If
        ARI.CalcPower = 0
        ARI.RealTotNT = ARI.NT * ARI.NR
        If ARI.HalfRow Then
            ARI.RealTotNT = ARI.RealTotNT / 2
            ' Half the tubes, rounded up to an even number, so NT=22 gives 11 and then 12.
            If Not (ARI.RealTotNT Mod 2 = 0) Then ARI.RealTotNT = ARI.RealTotNT + 1
        End If
        If ARI.FreoNum > 0 Then ARI.DeltaTEnt = ARI.TempDiffer
        Calc3.CalcFaceParms(ARI)
        ARI.SupIntern = ARI.SurfOfOneTube * ARI.RealTotNT
        ARI.TotEquivLen = ARI.RealTotNT * (ARI.IA / 1000 + ARI.BendEquLen)
        ' Fraction of air touched by the surface: 1 - exp(-A*h/(m*cp)). A larger surface
        ' approaches 1.
        ARI.FrazTrattata = 1 - Math.Exp(-ARI.SupIntern * ARI.HfExternal / ARI.AirG0)
        ARI.AriCycles = 0
GO_AIR_CYCLE:
        If Not ARI.IsWithRcFix Then
            CalcValsFromRC(ARI)
            If Not ARI.ErMesg.Trim = "" Then GoTo HighNR
        End If
        CalcMoreValsFromRC(ARI)
        If ARI.PARALLEL Then
            ARI.DU = ARI.T1 - (ARI.ReqPowerKcalh / ARI.AirGC) - ARI.TU
        Else
            ARI.DU = ARI.TempDiffer - (ARI.ReqPowerKcalh / ARI.AirGC)
        End If
        ' A negative outlet difference means the air would have to leave colder than the fluid
        ' allows, so this row count cannot work.
        If ARI.DU < 0 Then GoTo HighNR
        ARI.MaxPossibPower = (1 / (ARI.FoulingFac + 1 / ARI.HRExternal)) * ARI.SupIntern
        ' Floored at a tiny positive value so the logarithm below stays defined.
        If ARI.DeltaTEnt <= 0 Then ARI.DeltaTEnt = 0.0000000001
        ' When both end differences agree within 0.1%, the log-mean tends to DeltaTEnt itself, and
        ' that value avoids the 0/0 in the formula.
        If (Math.Abs((ARI.DeltaTEnt - ARI.DU) / ARI.DU) < 0.001) Then
            ARI.MaxPossibPower = ARI.MaxPossibPower * ARI.DeltaTEnt
        Else
            ARI.MaxPossibPower = ARI.MaxPossibPower * (ARI.DeltaTEnt - ARI.DU) / Math.Log(ARI.DeltaTEnt / ARI.DU)
        End If
        If ARI.ExecAriCalc Then
        Else
            ' Given rows: the bound is not used to reject, because the coil is rated at whatever
            ' power it reaches.
            If ARI.ResaMax Then GoTo HEAT_EXCHAN
            If ARI.MaxPossibPower < ARI.ReqPowerKcalh Then GoTo HighNR
        End If
HEAT_EXCHAN:
        Calc2.PrelimCoolingCircNum(ARI)
        CircuitsCoolingCycle(ARI)
        If Not ARI.ErMesg.Trim = "" Then Exit Sub
        If (ARI.FreoNum > 0) Then
            ARI.NC = ARI.BestCircuit
            Calc2.FreonTubeSideParms(ARI)
            Calc3.EvaporatorPower(ARI)
        Else
            AirUt3.InternalCoeff(ARI)
            ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.HRExternal + 1 / ARI.Hinternal)
            ' Scales the bound by GlobalU over the external-plus-fouling conductance, so adding
            ' the internal resistance lowers the power by that ratio before the cross-flow
            ' correction.
            ARI.CalcPower = ARI.MaxPossibPower * ARI.GlobalU * (ARI.FoulingFac + 1 / ARI.HRExternal)
            Calc3.CrossFlowPower(ARI)
        End If
        If ARI.ExecAriCalc Then
            ARI.AriCycles = ARI.AriCycles + 1
            Eurovent.AriCalc(ARI)
            If ARI.PressedKey = 10 Then Exit Sub
            ' After AriCalc, power is prorated by the ratio of actual to required rows.
            ARI.CalcPower = ARI.NR / ARI.NrReq * ARI.ReqPowerKcalh
            If Not ARI.IsWithAirOffTemp Then GoTo HighNR
            If ARI.AriCycles > 5 Then GoTo HighNR
            If Math.Abs(ARI.T2 - ARI.AirT2) > 0.02 Then
                ' With a fixed air-off temperature, the load is rescaled by the ratio of wanted to
                ' achieved air drop, and the cycle repeats up to 5 times until T2 is within 0.02.
                ' Example: T1=27, wanted 15, got 16 gives a factor of 12/11.
                ARI.ReqPowerKcalh = ARI.ReqPowerKcalh * (ARI.T1 - ARI.AirT2) / (ARI.T1 - ARI.T2)
                GoTo GO_AIR_CYCLE
            End If
        End If
HighNR:
        If ARI.Overall Then
            CalcWithOverallDim(ARI)
            If Left(ARI.ErMesg, 2) = "OK" Then
                ARI.ErCode = ""
                ARI.ErMesg = ""
            Else
                GoTo CheckAgain
            End If
        End If
        ' The first row count that beats the load ends the search, so the fewest sufficient rows
        ' are kept.
        If ARI.CalcPower > ARI.ReqPowerKcalh Then Exit Sub
    Next NRTemp
End Sub
''' <summary>
''' Prepares the cooling inputs. The air-off mode is on only when T2 alone is given (no UR2, TBU2 or
''' J2) and rows are not fixed. A fixed RC is used when one is given. AirG0 is the mass flow times
''' cp, and AirG is the mass flow. DeltaTEnt is the inlet temperature difference for parallel or
''' counter flow.
''' </summary>
Shared Sub CoolingSectionA(ByRef ARI As AriType.Aridata)
    ARI.QW = Math.Abs(ARI.QW)
    ARI.IsWithAirOffTemp = 0
    ARI.AirT2 = AirUt2.DecP(ARI.Dati.T2)
    If (AirUt2.DecP(ARI.Dati.T2) <> 0) And (AirUt2.DecP(ARI.Dati.UR2) = 0) And (AirUt2.DecP(ARI.Dati.TBU2) = 0) And (AirUt2.DecP(ARI.Dati.J2) = 0) And Not ARI.ResaMax Then ARI.IsWithAirOffTemp = -1
    ARI.AirEntalpy1 = AirUt2.Enthalpy(ARI.T1, ARI.UmidRel1 * 0.01, ARI.PRESS)
    ARI.IsWithRcFix = 0
    If AirUt2.DecP(ARI.Dati.RC) > 0 Then ARI.IsWithRcFix = -1
    ARI.AirG0 = (ARI.StdMCH * 1.225) * ARI.CpAriaUmid
    ' With both the air-off temperature and RC fixed, the load is known before any row loop.
    If ARI.IsWithAirOffTemp And ARI.IsWithRcFix Then ARI.ReqPowerKcalh = ARI.AirG0 * (ARI.T1 - ARI.AirT2) / ARI.RC
    ARI.AirG = ARI.StdMCH * 1.225
    If ARI.PARALLEL Then
        ARI.DeltaTEnt = ARI.T1 - ARI.TE
    Else
        ARI.DeltaTEnt = ARI.T1 - ARI.TU
    End If
    ARI.TempDiffer = ARI.T1 - ARI.TE
    ARI.MinCircNum = 0
End Sub
''' <summary>
''' Recomputes the effective face height and air velocity after sizing, then reruns DimensCalc for
''' final dimensions. Velocity in m/s is m3/s over IA*height in mm times 1e6; for example, 3600 m3/h
''' over 1000 x 500 mm gives 2.
''' </summary>
Shared Sub FinalData(ByRef ARI As AriType.Aridata)
    If InStr(ARI.CommandArgs, "GEOM=SPEC") Then
        ARI.EffectiveFaceHi = ARI.QuotB
    Else
        If ARI.NR = 1 Then
            ' One row: height is the tube count times the PASSO pitch, plus 15 for "P60-27".
            ARI.EffectiveFaceHi = ARI.NT * Val(Mid(Trim(ARI.PASSO), 2, 2))
            If (Trim(ARI.PASSO) = "P60-27") Then ARI.EffectiveFaceHi = ARI.EffectiveFaceHi + 15
            ARI.VaEffect = (ARI.ActualAirMCH / 3600) / ARI.IA / ARI.EffectiveFaceHi * 1000000
        Else
            ARI.EffectiveFaceHi = ARI.QuotB
        End If
    End If

    AirUt3.CAPILLARI(ARI)

    If ARI.Overall Then
        ARI.VaEffect = (ARI.ActualAirMCH / 3600) / ARI.IA / ARI.EffectiveFaceHi * 1000000
    End If
    Calc5.DimensCalc(ARI)

End Sub
''' <summary>
''' Heating counterpart of CoolingRowsCycle. It uses the fixed DTM from HeatingDTM instead of a
''' per-row log-mean and has no RC or air-off iteration. It exits at the first row count whose power
''' exceeds the load, and retries at most 20 times through CheckAgain when overall dimensions
''' change.
''' </summary>
Shared Sub HeatingRowsCycle(ByRef ARI As AriType.Aridata)
    Dim Itrial As Integer
    For NRTemp = ARI.NR1 To ARI.NR2
        ARI.NR = NRTemp
        ARI.HalfRow = 0
        If ARI.NR = 0 Then
            ARI.NR = 1
            ARI.HalfRow = -1
        End If
        Itrial = 0
CheckAgain:
        Itrial = Itrial + 1
        If Itrial > 20 Then
            ARI.ErCode = "050"
            ARI.ErMesg = "coil calculation not possible: change data"
            Exit Sub
        End If
        ARI.RealTotNT = ARI.NR * ARI.NT
        If ARI.HalfRow Then
            ARI.RealTotNT = ARI.RealTotNT / 2
            If Not (ARI.RealTotNT Mod 2 = 0) Then ARI.RealTotNT = ARI.RealTotNT + 1
        End If
        Calc3.CalcFaceParms(ARI)
        ARI.SupIntern = ARI.SurfOfOneTube * ARI.RealTotNT
        ARI.MaxPossibPower = (1 / (ARI.FoulingFac + 1 / ARI.HfExternal)) * ARI.DTM * ARI.SupIntern
        ARI.TotEquivLen = ARI.RealTotNT * (ARI.IA / 1000 + ARI.BendEquLen)
        ARI.CalcPower = 0
        If ARI.ExecAriCalc Then
        Else
            If ARI.ResaMax Then GoTo HEAT_EXCHANGE
            If ARI.MaxPossibPower < ARI.ReqPowerKcalh Then GoTo ToHighNR
        End If
HEAT_EXCHANGE:
        Calc2.PrelimHeatingCircNum(ARI)
        CircuitsHeatingCycle(ARI)
        If (ARI.FreoNum > 0) Then
            ' A CalcPower of -1 left by the refrigerant path marks the row count as unusable.
            If ARI.CalcPower = -1 Then GoTo ToHighNR
            ARI.NC = ARI.BestCircuit
            Calc2.FreonTubeSideParms(ARI)
            Calc3.CondenserPower(ARI)
        Else
            AirUt3.InternalCoeff(ARI)
            ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.HfExternal + 1 / ARI.Hinternal)
            ARI.CalcPower = ARI.MaxPossibPower * ARI.GlobalU * (ARI.FoulingFac + 1 / ARI.HfExternal)
            Calc3.CrossFlowPower(ARI)
        End If
        If ARI.ExecAriCalc Then
            Eurovent.AriCalc(ARI)
            If ARI.PressedKey = 10 Then Exit Sub
            ARI.CalcPower = ARI.NR / ARI.NrReq * ARI.ReqPowerKcalh
        End If
ToHighNR:
        If ARI.Overall Then
            CalcWithOverallDim(ARI)
            If Left(ARI.ErMesg, 2) = "OK" Then
                ARI.ErCode = ""
                ARI.ErMesg = ""
            Else
                GoTo CheckAgain
            End If
        End If
        If ARI.CalcPower > ARI.ReqPowerKcalh Then Exit Sub
    Next NRTemp
End Sub
''' <summary>
''' Runs one complete rating at the current ReqPowerKcalh: tube-side setup, the cooling or heating
''' rows search, the air pressure drop and the outlet air state. Reaching NR2 without enough power
''' is an error unless rows were fixed, in which case NR is pinned to NR2.
''' </summary>
Shared Sub Nucleo(ByRef ARI As AriType.Aridata)
    Dim EnthalpyOutCoil As Single
    Section1Calc(ARI)
    If Not ARI.ErMesg.Trim = "" Then Exit Sub
    If ARI.HeatOrCool = 2 Then 'COOLING
        CoolingSectionA(ARI)
        CoolingRowsCycle(ARI)
        If ARI.NR2 > 0 Then
            If ARI.NR >= ARI.NR2 And ARI.CalcPower <= ARI.ReqPowerKcalh And ARI.ErMesg.Trim = "" Then
                If ARI.ResaMax Then
                    ARI.NR = ARI.NR2
                Else
                    ARI.ErCode = "051"
                    ARI.ErMesg = "MORE THEN 40 rows required"
                End If
            End If
        End If
        If Not ARI.ErMesg.Trim = "" Then Exit Sub
        Calc3.CalcDPAria(ARI)
        CalcAirOffConditions(ARI)
    Else 'HEATING
        Calc2.HeatingDTM(ARI)
        HeatingRowsCycle(ARI)
        If ARI.NR2 > 0 Then
            If ARI.NR >= ARI.NR2 And ARI.CalcPower <= ARI.ReqPowerKcalh And ARI.ErMesg.Trim = "" Then
                If ARI.ResaMax Then
                    ARI.NR = ARI.NR2
                Else
                    ARI.ErCode = "051"
                    ARI.ErMesg = "MORE THEN 40 rows required"
                End If
            End If
        End If
        If ARI.UmidRel1 > 0 Then
            ' Heating adds sensible heat only, so the outlet enthalpy is the inlet plus power per
            ' kg; relative humidity follows at AirT2.
            EnthalpyOutCoil = ARI.J1AirIn + ARI.ReqPowerKcalh / (1.225 * ARI.StdMCH)
            ARI.UR2 = AirUt2.RelUmid(ARI.AirT2, AirUt2.AbsHumid2(ARI.AirT2, EnthalpyOutCoil), ARI.PRESS)
            If ARI.UR2 < 0 Then ARI.UR2 = 0
        End If
        If ARI.IsSprayCoil Then ARI.AirT2 = ARI.T2
        Calc3.CalcDPAria(ARI)
    End If
    ' Fin material 7 on geometries 4 or 8 with spacing below 4.5 is rejected above 4 rows. With
    ' RDT set, the routine also returns here.
    If ARI.FinCod.MATER = 7 And (ARI.Geometria = 4 Or ARI.Geometria = 8) And ARI.PA < 4.5 And ARI.NR > 4 Then
        ARI.ErMesg = "WRONG FIN SPACING FOR FE-ZN WITH NR>4"
        If ARI.RDT Then Exit Sub
    End If
End Sub
''' <summary>
''' Copies the current result fields into the Solution slot at FinSpacIDX, so each fin spacing keeps
''' its own result; a later call with the same index overwrites that slot.
''' </summary>
Shared Sub SaveCalcValsOfFinSpac(ByRef ARI As AriType.Aridata)
    With ARI
    Dim K1 As Integer = .FinSpacIDX
    .Solution(K1).CapilDiamOut = .Capil.DiamOut
    .Solution(K1).CoilFTA = .CoilFTA
    .Solution(K1).CoilFTB = .CoilFTB
    .Solution(K1).CoilWeight = .CoilWeight
    .Solution(K1).DeltaTDrop = .DeltaTDrop
    .Solution(K1).DPAmmH2O = .DPAmmH2O
    .Solution(K1).DPWmH2O = .DPWmH2O
    .Solution(K1).FrameDepth = .FrameDepth
    .Solution(K1).HalfRow = .HalfRow
    .Solution(K1).IA = .IA
    .Solution(K1).InletConnection = .InletConnection
    .Solution(K1).NC = .NC
    .Solution(K1).NR = .NR
    .Solution(K1).NrReq = .NrReq
    .Solution(K1).OutConnection = .OutConnection
    .Solution(K1).PA = .PA
    .Solution(K1).Prezzo = .Prezzo
    .Solution(K1).QuotB = .QuotB
    .Solution(K1).QW = .QW
    .Solution(K1).RC = .RC
    .Solution(K1).RealTotNT = .RealTotNT
    .Solution(K1).ReqrdT2 = .T2Reqrd
    .Solution(K1).TS2 = .TS2
    .Solution(K1).TU = .TU
    .Solution(K1).UR2R = .UR2R
    .Solution(K1).VW = .VW
    .Solution(K1).ReqPowerKcalh = .ReqPowerKcalh
    End With
End Sub
''' <summary>
''' Sets tube and refrigerant properties, then derives a first AirT2 and fluid flow from the
''' required power. FreonPropCalc can set ErMesg, which stops the routine.
''' </summary>
Shared Sub Section1Calc(ByRef ARI As AriType.Aridata)
    AirUt3.TubParmCalc(ARI)
    Calc3.FreonPropCalc(ARI)
    If Not ARI.ErMesg.Trim = "" Then Exit Sub

    ' Air temperature change = Q / (1.225 * cp * m3/h). Example: 10000 kcal/h over 5000 m3/h with
    ' cp 0.24 gives about 6.8 K.
    ARI.AirT2 = ARI.ReqPowerKcalh / (1.225 * ARI.CpAriaUmid * ARI.StdMCH)
    If ARI.HeatOrCool = 1 Then
        ARI.AirT2 = ARI.AirT2 + ARI.T1
    Else
        ARI.AirT2 = ARI.T1 - ARI.AirT2
    End If

    If ARI.FreoNum > 0 Then
        ARI.QW = ARI.ReqPowerKcalh / (ARI.FreonDJ * ARI.LiqDensity)
    Else
        If Not ARI.IsQwFromInput Then
            ARI.QW = ARI.ReqPowerKcalh / ((ARI.TE - ARI.TU) * ARI.LiqHeatCapac * ARI.LiqDensity)
        Else
            ' (HeatOrCool - 1.5) * 2 is -1 for heating (1) and +1 for cooling (2), so TU lies
            ' below or above TE by the load's temperature change.
            ARI.TU = ARI.TE + (ARI.HeatOrCool - 1.5) * 2 * ARI.ReqPowerKcalh / ((ARI.QW * ARI.LiqHeatCapac) * ARI.LiqDensity)
        End If
    End If
    ARI.TubeSection = 2.82 * ARI.CoilTubeDiamIn * ARI.CoilTubeDiamIn
End Sub
''' <summary>
''' PASSO is the 7-character slot starting at Geometria*7-6, so geometry 1 takes characters 1-7 and
''' geometry 3 takes characters 15-21.
''' </summary>
Shared Sub GivePasso(ByRef ARI As AriType.Aridata)
    ARI.PASSO = Mid("P60-16 P30-16 P30-12 P60-21 P38-3/8P45-1/2P50-1/2P60-16 P30-12 P40-16", ARI.Geometria * 7 - 6, 7)
End Sub
''' <summary>
''' Fixed diameters cover listed geometry/material pairs; otherwise Val reads the 5-character slot
''' starting at Geometria*5-4.
''' </summary>
Shared Sub TubDiam(ByRef ARI As AriType.Aridata)
    If (ARI.Dati.PA = ".001") And (ARI.Geometria = 5 And (ARI.TubMat = 7 Or ARI.TubMat = 8)) Then
        ARI.CoilTubeOutDiam = 15.7
    ElseIf ARI.Geometria = 5 And ARI.TubMat < 3 Then
        ARI.CoilTubeOutDiam = 16
    ElseIf ARI.Geometria = 8 And ARI.TubMat = 6 Then
        ARI.CoilTubeOutDiam = 27
    ElseIf ARI.Geometria = 4 And ARI.TubMat = 6 Then
        ARI.CoilTubeOutDiam = 21
    Else
        ARI.CoilTubeOutDiam = Val(Mid("16.5016.5012.7021.7017.2021.3021.3016.5012.2 16.50", (ARI.Geometria * 5) - 4, 5))
    End If
End Sub
''' <summary>
''' Converts the raw input strings into working fields: flags, pressure, geometry, tube and fin
''' data, RC, rows and air flow. Geometries 8 and 9 are folded into 1 and 3 with IsTurboFin set,
''' before the pitch and diameter lookups. An ErMesg stops the routine at the thickness or
''' air-quantity checks.
''' </summary>
Shared Sub PrelimConver(ByRef ARI As AriType.Aridata)
    Dim FullDA As Single
    If ARI.Dati.OverallFinned = "O" Then ARI.Overall = -1 Else ARI.Overall = 0
    ARI.MaxDPW = AirUt2.DecP(ARI.Dati.DpwMax) * 1.2
    If (ARI.SIUnits) Then ARI.MaxDPW = ARI.MaxDPW / 9.81
    ARI.IsQwFromInput = AirUt2.DecP(ARI.Dati.litrih) > 0
    ' Character code minus 48 turns the digit "3" into 3.
    ARI.FluidoInt = Asc(ARI.Dati.FluidoInt) - 48
    ARI.NCGas = Val(ARI.Dati.NCGas)
    ARI.PRESS = AirUt2.DecP(ARI.Dati.PRESSARIA)
    ' Values above 100 are treated as altitude and turned into bar by an exponential; smaller SI
    ' values are divided by 1.01325 (bar per atm). Zero defaults to 1.
    If ARI.PRESS > 100 Then
        ARI.PRESS = 0.9671052631578947 * Math.Exp(-0.000112809 * (ARI.PRESS - 333)) 'Bar
    Else
        If (ARI.SIUnits) Then ARI.PRESS = ARI.PRESS / 1.01325
    End If
    If ARI.PRESS = 0 Then ARI.PRESS = 1
    ARI.CROSS = (Val(ARI.Dati.CROSS) = 1)
    ARI.PARALLEL = (Val(ARI.Dati.CROSS) = 2)
    ARI.Geometria = Val(ARI.Dati.Geometria)
    ARI.IsTurboFin = 0
    If ARI.Geometria = 8 Then
        ARI.Geometria = 1
        ARI.IsTurboFin = -1
    End If
    If ARI.Geometria = 9 Then
        ARI.Geometria = 3
        ARI.IsTurboFin = -1
    End If
    GivePasso(ARI)
    ARI.TubMat = Val(ARI.Dati.MatTubi)
    TubDiam(ARI)
    ARI.TubThick = AirUt2.DecP(ARI.Dati.SpessTub)
    ' No thickness given: the standard one from ChkTubMat is used, and an unlisted
    ' material/geometry pair is an error.
    If ARI.TubThick = 0 Then
        If Not ChkTubMat(ARI) Then
            ARI.ErMesg = "Cannot calculate standard thickness"
            Exit Sub
        End If
        ARI.TubThick = AirUt2.DecP(ARI.SpessTubStd)
    End If
    ARI.CoilTubeDiamIn = ARI.CoilTubeOutDiam - (ARI.TubThick * 2)
    ARI.FinCod.MATER = Val(ARI.Dati.MatAlet)
    ARI.YF = AirUt2.DecP(ARI.Dati.SpessAle)
    ARI.SpessAleStd = FinsC.CalcSpessAleStd(ARI)
    ARI.ExtSurfFact = AirUt2.DecP(ARI.Dati.FA)
    If ARI.ExtSurfFact = 0 Then ARI.ExtSurfFact = 1
    ARI.RC = AirUt2.DecP(ARI.Dati.RC)
    ' Values above 2 are read as the ratio times 10000.
    If ARI.RC > 2 Then ARI.RC = ARI.RC / 10000
    ARI.NR = AirUt2.DecP(ARI.Dati.NR)
    ARI.NrInput = ARI.NR
    ARI.TubeMatNam = AirUt3.TubMat(ARI.TubMat)
    ARI.FinMatNam = AirUt3.FinMat(ARI.FinCod.MATER)

    If ARI.FluidoInt = 6 Then 'EG
        FullDA = AirUt2.DecP(ARI.Dati.TMED)
        ARI.PesoSpecif = 0.865 - 6.000001 * 0.0001 * FullDA
        ARI.CalSpecif = 0.454 + 8.733 * 0.0001 * FullDA
        ARI.LiqConductiv = 0.1143 - (FullDA / 16855)
        ARI.VIS = (ARI.PesoSpecif / 10) * Math.Exp(Math.Exp(-0.730314 + (771.016 / (FullDA + 273))))
    End If
    ARI.IsRefrSpec = -1
    If ARI.FluidoInt = 3 Then ARI.IsRefrSpec = 0
    ARI.ResaMax = 0
    ' Rows given in input switch on rating mode, which CoilOperationCalc and the rows loops test.
    If ARI.NR > 0 Then ARI.ResaMax = -1
    If AirUt2.DecP(ARI.Dati.KGM3) = 0 Then
        ARI.KGM3 = 1.225
    Else
        ARI.KGM3 = AirUt2.DecP(ARI.Dati.KGM3)
    End If
    ' Density scales linearly with the pressure ratio.
    ARI.KGM3 = ARI.KGM3 * ARI.PRESS

    ' Exactly one of kg/h or m3/h may be given; giving both is error 052. Giving neither leaves
    ' the flow at zero. SI mass flow is per second, hence *3600.
    If AirUt2.DecP(ARI.Dati.m3h) = 0 Then
        ARI.DryKGH = AirUt2.DecP(ARI.Dati.kgh)
        If ARI.SIUnits Then ARI.DryKGH = ARI.DryKGH * 3600
        ARI.ActualAirMCH = ARI.DryKGH / ARI.KGM3
        ARI.StdMCH = ARI.DryKGH / 1.225
    ElseIf AirUt2.DecP(ARI.Dati.kgh) = 0 Then
        ARI.ActualAirMCH = AirUt2.DecP(ARI.Dati.m3h)
        If ARI.UNIT = 1 Then ARI.ActualAirMCH = ARI.ActualAirMCH * 3600
        ARI.DryKGH = ARI.ActualAirMCH * ARI.KGM3
        ARI.StdMCH = ARI.DryKGH / 1.225
    Else
        ARI.ErCode = "052"
        ARI.ErMesg = "air quantity"
        Exit Sub
    End If
End Sub
''' <summary>
''' Sets inlet and outlet fluid temperatures and liquid properties for each fluid code. For gas, it
''' defaults the vapour inlet position. For code 5 and codes above 6, it obtains properties from
''' FluidProps at the mean temperature, copying its ErMesg.
''' </summary>
Shared Sub PrelimFLUIDS(ByRef ARI As AriType.Aridata)
    Dim EGPerc As Single
    ARI.GasDensity = 1
    ARI.IsRF = 0
    If ARI.FluidoInt = 1 Then   'ACQUA
        ARI.PesoSpecif = 1
        ARI.CalSpecif = 1
        ARI.TE = AirUt2.DecP(ARI.Dati.TE)
        ARI.TU = AirUt2.DecP(ARI.Dati.TU)
    ElseIf ARI.FluidoInt = 2 Then    'LIQUIDO
        ARI.PesoSpecif = AirUt2.DecP(ARI.Dati.PesoSpec)
        ARI.CalSpecif = AirUt2.DecP(ARI.Dati.calSpec)
        ARI.LiqConductiv = AirUt2.DecP(ARI.Dati.conducib)
        ARI.VIS = AirUt2.DecP(ARI.Dati.viscos)
        ARI.TE = AirUt2.DecP(ARI.Dati.TE)
        ARI.TU = AirUt2.DecP(ARI.Dati.TU)
        If ARI.PesoSpecif < 0 Then
            'USATO PER RICORDARE LA SPEC
            ARI.PesoSpecif = -ARI.PesoSpecif / 1000
            ARI.IsRF = -1
        End If
        If ARI.SIUnits Then
            ' SI values are converted to kcal units, kJ/kg K times 860/3600 and W/m K times 0.86.
            ARI.CalSpecif = ARI.CalSpecif * 860 / 3600
            ARI.LiqConductiv = ARI.LiqConductiv * 0.86
        End If
    ElseIf ARI.FluidoInt = 3 Then    'GAS
        ' Positions above 6 are cleared so the default below applies: 1 for geometries below 4,
        ' otherwise 6.
        If AirUt2.DecP(ARI.Dati.PosizVap) > 6 Then ARI.Dati.PosizVap = " "
        If AirUt2.DecP(ARI.Dati.PosizVap) = 0 Then  'input vapour inlet position as the last FT row when not given
            If ARI.Geometria < 4 Then
                ARI.Dati.PosizVap = "1"
            Else
                ARI.Dati.PosizVap = "6"
            End If
        End If
        ARI.PosizVap = AirUt2.DecP(ARI.Dati.PosizVap)

        ARI.TE = AirUt2.DecP(ARI.Dati.trtv)
        ARI.TU = ARI.TE
    ElseIf ARI.FluidoInt = 4 Then   'VAPORE: ERA 6 PRIMA DI 4-2010
        ARI.TE = AirUt2.DecP(ARI.Dati.trtv)
        ARI.TU = ARI.TE
    Else                            'ACQ. GLICOLATA , FR22,  NH3
        ARI.TE = AirUt2.DecP(ARI.Dati.TE)
        ARI.TU = AirUt2.DecP(ARI.Dati.TU)
    End If

    If ARI.FluidoInt = 5 Or ARI.FluidoInt > 6 Then
        EGPerc = AirUt2.DecP(ARI.Dati.PERC)
        ' If either end temperature is missing, FluidProps works at the given mean, and its
        ' absence is error 053.
        If ARI.TE = 0 Or ARI.TU = 0 Then
            ARI.TempMed = AirUt2.DecP(ARI.Dati.TMED)
            ARI.TubeSide.TE = ARI.TempMed
            ARI.TubeSide.TU = ARI.TempMed
            If ARI.TempMed = 0 Then
                ARI.ErCode = "053"
                ARI.ErMesg = "MISSING FLUID MEAN TEMPERATURE"
                Exit Sub
            End If
        Else
            ARI.TempMed = (ARI.TE + ARI.TU) / 2
            ARI.TubeSide.TE = ARI.TE
            ARI.TubeSide.TU = ARI.TU
        End If
        ARI.TubeSide.PERC = EGPerc
        ARI.TubeSide.TMED = ARI.TempMed
        If ARI.FluidoInt = 5 Then
            ARI.TubeSide.FluidoInt = 1
        Else
            ' Code 5 maps to property set 1; codes 7 and 8 map to 2 and 3.
            ARI.TubeSide.FluidoInt = ARI.FluidoInt - 5
        End If
        Calc3.FluidProps(ARI.TubeSide)
        ARI.ErMesg = RTrim(ARI.TubeSide.ErMesg)
        ARI.VIS = ARI.TubeSide.VIS
        ARI.PesoSpecif = ARI.TubeSide.PesoSpecif
        If ARI.PesoSpecif < 0.1 Then
            ARI.IsRF = -1
        Else
            ARI.IsRF = 0
        End If
        ARI.LiqConductiv = ARI.TubeSide.LiqConductiv
        ARI.CalSpecif = ARI.TubeSide.CalSpecif
    End If
End Sub
''' <summary>
''' Sets face length IA, face height QuotB, tube count NT and face velocity from whichever of A, B
''' and velocity are given. Heights snap to whole tube pitches via ITemp7 = Int(B/p - half), then
''' QuotB = (ITemp7 + half) * p, so B=1000 with p=60 and half 0 gives 960. In overall mode, leftover
''' height goes to the BordoSup/BordoInf borders.
''' </summary>
Shared Sub FaceDimens(ByRef ARI As AriType.Aridata)
    Dim TempSng, SmallV As Single
    Dim TempSng2 As Single
    Dim TempA As Single
    Dim TA, TB, VA As Single
    Dim ITemp7 As Integer
    Dim ITemp As Integer

    ARI.HalfTubeHeight = AirUt2.fng(ARI.Geometria, "00000000.5.5.5.5.0.0", 2)

    TempSng = AirUt2.fng(ARI.Geometria, "60603060384550603040", 2)

    TempSng2 = Val(Mid(Trim(ARI.PASSO), 2, 2))

    TA = AirUt2.DecP(ARI.Dati.A)
    TB = AirUt2.DecP(ARI.Dati.B)
    VA = AirUt2.DecP(ARI.Dati.VA)
    If (TA <> 0) And (TB <> 0) Then
        ARI.IA = TA
        ARI.QuotB = TB
        If ARI.Overall Then
            ARI.CoilFTA = ARI.IA
            ARI.OverallA = ARI.IA
            ARI.OverallB = ARI.QuotB
            If ARI.FluidoInt = 3 And ARI.PosizVap = 1 Then
                ' Gas with position 1 reserves 40 mm plus 2% of the length at each side instead of
                ' the input borders.
                ARI.QuotB = ARI.OverallB - (40 + ARI.OverallA * 0.02) * 2
                If ARI.Geometria = 10 Then
                    ITemp7 = Int((ARI.QuotB / TempSng) - ARI.HalfTubeHeight)
                ElseIf ARI.Geometria = 1 Or ARI.Geometria = 2 Then
                    ITemp7 = Int((ARI.QuotB / TempSng) - ARI.HalfTubeHeight)
                Else
                    ITemp7 = Int((ARI.QuotB / TempSng) - ARI.HalfTubeHeight)
                End If
                ARI.QuotB = (ITemp7 + ARI.HalfTubeHeight) * TempSng
            Else
                ARI.QuotB = ARI.OverallB - ARI.BordoSup - ARI.BordoInf
                If ARI.Geometria = 10 Then
                    ITemp7 = Int((ARI.QuotB / TempSng) - ARI.HalfTubeHeight)
                ElseIf ARI.Geometria = 1 Or ARI.Geometria = 2 Then
                    ITemp7 = Int((ARI.QuotB / TempSng) - ARI.HalfTubeHeight)
                Else
                    ITemp7 = Int((ARI.QuotB / TempSng) - ARI.HalfTubeHeight)
                End If
                ARI.QuotB = (ITemp7 + ARI.HalfTubeHeight) * TempSng
                ' ModoFTB 0: if the snapped height plus borders overflows, one tube is removed.
                ' Otherwise the spare height is spread into the borders.
                If ARI.ModoFTB = 0 Then
                    If ARI.QuotB + ARI.BordoSup + ARI.BordoInf > ARI.OverallB Then
                        ITemp7 = ITemp7 - 1
                        ARI.QuotB = (ITemp7 + ARI.HalfTubeHeight) * TempSng
                    End If
                ElseIf ARI.QuotB + ARI.BordoSup + ARI.BordoInf <= ARI.OverallB Then
                    ' A border of exactly 2 absorbs the whole remainder on the opposite side.
                    If ARI.BordoSup = 2 Or ARI.BordoInf = 2 Then
                        SmallV = ARI.OverallB - ARI.QuotB - ARI.BordoSup - ARI.BordoInf
                        If (ARI.BordoSup = 2) Then
                            ARI.BordoInf = ARI.BordoInf + SmallV
                        ElseIf ARI.BordoInf = 2 Then
                            ARI.BordoSup = ARI.BordoSup + SmallV
                        End If
                    Else
                        SmallV = Int(ARI.OverallB - ARI.QuotB) / 2
                        If SmallV > ARI.BordoSup And SmallV > ARI.BordoInf Then
                            ARI.BordoSup = Int(SmallV)
                            ARI.BordoInf = Int(SmallV)
                        ElseIf ARI.OverallB - ARI.QuotB - ARI.BordoSup - ARI.BordoInf >= 10 Then
                            ARI.BordoSup = Int((ARI.OverallB - ARI.QuotB - ARI.BordoSup - ARI.BordoInf) / 2) + ARI.BordoSup
                            ARI.BordoInf = Int(ARI.OverallB - ARI.QuotB - ARI.BordoSup)
                        ElseIf ARI.BordoSup < ARI.BordoInf Then
                            ARI.BordoSup = Int(ARI.OverallB - ARI.QuotB - ARI.BordoInf)
                        Else
                            ARI.BordoInf = Int(ARI.OverallB - ARI.QuotB - ARI.BordoSup)
                        End If
                    End If
                Else
                    ARI.QuotB = (ITemp7 + ARI.HalfTubeHeight) * TempSng
                    SmallV = (ARI.OverallB - ARI.QuotB) / 2
                    ARI.BordoSup = Int(SmallV)
                    ARI.BordoInf = Int(SmallV)
                End If
            End If
        Else
            If ARI.Geometria = 10 Then
                ITemp7 = Int(ARI.QuotB / TempSng - ARI.HalfTubeHeight + 0.49)
            ElseIf ARI.Geometria = 1 Or ARI.Geometria = 2 Then
                ' Assignment to an Integer rounds to nearest here instead of truncating.
                ITemp7 = ARI.QuotB / TempSng - ARI.HalfTubeHeight
            Else
                ITemp7 = ARI.QuotB / TempSng - ARI.HalfTubeHeight
            End If
            ARI.QuotB = (ITemp7 + ARI.HalfTubeHeight) * TempSng
        End If
    Else
        If ARI.Overall Then
            ARI.ErCode = "054"
            ARI.ErMesg = "Overall dimension must be given in input"
            Exit Sub
        End If

        If TA <> 0 And VA <> 0 Then
            ARI.IA = TA
            TempA = VA
            ' Height in mm from flow and velocity: m3/s / (m/s) / length mm * 1e6.
            ARI.QuotB = ARI.ActualAirMCH / 3600 / TempA / ARI.IA * 1000000
            ITemp7 = ARI.QuotB / TempSng - ARI.HalfTubeHeight
            ARI.QuotB = (ITemp7 + ARI.HalfTubeHeight) * TempSng
        Else
            If TB <> 0 And VA <> 0 Then
                ARI.QuotB = TB
                TempA = VA
                ITemp7 = ARI.QuotB / TempSng - ARI.HalfTubeHeight
                ARI.QuotB = (ITemp7 + ARI.HalfTubeHeight) * TempSng
                ARI.IA = (ARI.ActualAirMCH / 3600 / TempA / ARI.QuotB * 1000000)
            ElseIf VA <> 0 And TA = 0 And TB = 0 Then
                TempA = VA
                ARI.FaceM2 = ARI.ActualAirMCH / 3600 / TempA
                ' With only a velocity, the face is taken as 1.6 times as wide as high: area 1.6
                ' m2 gives a 1 m height, and then 1000/60 snaps to 17 tubes, or 1020 mm.
                ITemp7 = Math.Sqrt(ARI.FaceM2 / 1.6) / TempSng * 1000 - ARI.HalfTubeHeight
                ARI.QuotB = (ITemp7 + ARI.HalfTubeHeight) * TempSng
                ARI.IA = (ARI.FaceM2 / ARI.QuotB) * 1000000
            End If
            ' Length rounds to 10 below 500 and to 100 above 1000; between them it rounds to 50
            ' with a +25 bias, so 730 gives 755/50 = 15 and then 750.
            If ARI.IA < 500 Then
                ITemp = ARI.IA / 10
                ARI.IA = ITemp * 10
            ElseIf ARI.IA > 1000 Then
                ITemp = ARI.IA / 100
                ARI.IA = ITemp * 100
            Else
                ITemp = (ARI.IA + 25) / 50
                ARI.IA = ITemp * 50
            End If
        End If
    End If
    ARI.FaceM2 = ARI.IA * ARI.QuotB / 1000000

    ' Tube count uses the PASSO pitch rather than the geometry table pitch used for the snapping
    ' above.
    ARI.NT = Int(ARI.QuotB / TempSng2 - ARI.HalfTubeHeight)

    If ARI.Overall Then
        ' In overall mode the velocity is left at 0 here; FinalData computes it after the final
        ' dimensions.
        ARI.VaEffect = 0
    Else
        ARI.VaEffect = (ARI.ActualAirMCH / 3600) / ARI.FaceM2
    End If
End Sub
End Class
