''' <summary>
''' Rates and dimensions finned-tube air coils held in one AriType.Aridata record that every routine
''' takes ByRef and updates in place. BareTube derives an air-side coefficient and pressure drop
''' from tube spacing ratios. CheckInputData settles heating or cooling and fills in the missing air
''' states. CalcoloBatterie runs the Calc1/Calc2 passes for each fin spacing and then the
''' condensate. DimensCalc picks a header routine by geometry and fluid, then works out frame depth,
''' weight, internal volume, surface and centre distances. These steps also share unqualified
''' variables, chiefly CodErr, idx, Z, J and the header weights, so their call order matters.
''' </summary>
Public Class Calc5

    ''' <summary>
    ''' Picks a coefficient C and an exponent B from the spacing ratios and a row factor RC from the
    ''' row count, then writes RaD, RaW, DPaNr and dPsWNr into ARI.BTUB; nothing is returned. The
    ''' staggered tables apply only when GEO = 2 and there is more than one row, so a single
    ''' staggered row uses the in-line tables. Any ratio at or above 4 ends at L978, which picks C
    ''' and B from DIA instead. DiamE, TubeSpac - DiamE, MU, GAM and conducib all appear as
    ''' divisors.
    ''' </summary>
    Public Shared Sub BareTube(ByRef ARI As AriType.Aridata)
        '    RESTITUISCE:
        '      Ra Raggio DT vero solo su superficie(Dt = Tp - T) lato aria
        '      RaW Raggio vero su superficie bagnata
        '      DP_Nr Dp per unita f(z)*ro*(W*W) RAGGIO in unita' metriche

        Dim XI, Rm, RC, XN, DPDIP As Single
        ' NJ starts at 0 on each call and becomes -1 only on the L978 path, where it later forces
        ' XI to 1 instead of the free-area ratio XF.
        Dim NJ As Integer
        Dim A, B, C, D, DIA, B1, F, XF, Rax As Single
        ' CDB is the transverse pitch over the outer diameter and CDP the row pitch over it;
        ' TubeSpac 25, RowSpac 21.65 and DiamE 10 give 2.5 and 2.165.
        Dim CDB As Single = ARI.BTUB.TubeSpac / ARI.BTUB.DiamE
        Dim CDP As Single = ARI.BTUB.RowSpac / ARI.BTUB.DiamE

        ' Both operands of And are evaluated. Only GEO 2 with ranghi above 1 takes the staggered
        ' tables; every other combination falls to the in-line tables after Else.
        If ARI.BTUB.GEO = 2 And ARI.BTUB.ranghi > 1 Then
            'Stagg
            If CDB < 1.32 Then
                ' Each CDB band holds a ladder of CDP upper bounds, tested in rising order with a
                ' strict <, so a ratio equal to a bound moves to the next step. Worked case: CDB
                ' 2.5 and CDP 2.165 skip the 1.32, 1.75 and 2.5 bands, land in CDB < 4 and then in
                ' CDP < 2.5, giving C 0.449 and B 0.57. A CDP of 4 or more in any band jumps to
                ' L978.
                If CDP < 0.75 Then
                    C = 0.213 : B = 0.6
                    GoTo L180
                End If
                If CDP < 0.95 Then
                    C = 0.4 : B = 0.58
                    GoTo L180
                End If
                If CDP < 1.06 Then
                    C = 0.47 : B = 0.56
                    GoTo L180
                End If
                If CDP < 1.17 Then
                    C = 0.48 : B = 0.56
                    GoTo L180
                End If
                If CDP < 1.37 Then
                    C = 0.518 : B = 0.556
                    GoTo L180
                End If
                If CDP < 1.75 Then
                    C = 0.451 : B = 0.568
                    GoTo L180
                End If
                If CDP < 2.5 Then
                    C = 0.404 : B = 0.572
                    GoTo L180
                End If
                If CDP < 4 Then
                    C = 0.31 : B = 0.592
                    GoTo L180
                End If
' Fallback reached from every band when CDP is 4 or more, and from the end of the outer ladders
' when CDB is 4 or more.
L978:
                NJ = -1 '                                non piu' previsto
                ' DIA is AirVel times 1.2 times DiamE over MU. The three bands split at 4000 and
                ' 40000, so DIA 10000 gives C 0.174 and B 0.618.
                DIA = ARI.BTUB.AirVel * 1.2 * ARI.BTUB.DiamE / ARI.BTUB.MU
                If DIA < 4000 Then
                    C = 0.615 : B = 0.466
                    GoTo L180
                End If
                If DIA < 40000 Then
                    C = 0.174 : B = 0.618
                    GoTo L180
                End If
                C = 0.0239 : B = 0.805
                GoTo L180
            End If
            ' Reached only for CDB from 1.32 up to just under 1.75; the CDP ladder has the same
            ' eight bounds as the band above, with its own coefficients.
            If CDB < 1.75 Then
                If CDP < 0.75 Then
                    C = 0.213 : B = 0.6
                    GoTo L180
                End If
                If CDP < 0.95 Then
                    C = 0.4 : B = 0.58
                    GoTo L180
                End If
                If CDP < 1.06 Then
                    C = 0.497 : B = 0.558
                    GoTo L180
                End If
                If CDP < 1.17 Then
                    C = 0.497 : B = 0.558
                    GoTo L180
                End If
                If CDP < 1.37 Then
                    C = 0.505 : B = 0.554
                    GoTo L180
                End If
                If CDP < 1.75 Then
                    C = 0.46 : B = 0.562
                    GoTo L180
                End If
                If CDP < 2.5 Then
                    C = 0.416 : B = 0.568
                    GoTo L180
                End If
                If CDP < 4 Then
                    C = 0.356 : B = 0.58
                    GoTo L180
                End If
                GoTo L978
            End If
            If CDB < 2.5 Then
                If CDP < 0.75 Then
                    C = 0.213 : B = 0.6
                    GoTo L180
                End If
                If CDP < 0.95 Then
                    C = 0.446 : B = 0.571
                    GoTo L180
                End If
                If CDP < 1.06 Then
                    C = 0.446 : B = 0.571
                    GoTo L180
                End If
                If CDP < 1.17 Then
                    C = 0.478 : B = 0.565
                    GoTo L180
                End If
                If CDP < 1.37 Then
                    C = 0.519 : B = 0.556
                    GoTo L180
                End If
                If CDP < 1.75 Then
                    C = 0.452 : B = 0.568
                    GoTo L180
                End If
                If CDP < 2.5 Then
                    C = 0.482 : B = 0.556
                    GoTo L180
                End If
                If CDP < 4 Then
                    C = 0.44 : B = 0.562
                    GoTo L180
                End If
                GoTo L978
            End If
            If CDB < 4 Then
                If CDP < 0.75 Then
                    C = 0.213 : B = 0.636
                    GoTo L180
                End If
                If CDP < 0.95 Then
                    C = 0.401 : B = 0.581
                    GoTo L180
                End If
                If CDP < 1.06 Then
                    C = 0.401 : B = 0.581
                    GoTo L180
                End If
                If CDP < 1.17 Then
                    C = 0.518 : B = 0.56
                    GoTo L180
                End If
                If CDP < 1.37 Then
                    C = 0.522 : B = 0.562
                    GoTo L180
                End If
                If CDP < 1.75 Then
                    C = 0.488 : B = 0.568
                    GoTo L180
                End If
                If CDP < 2.5 Then
                    C = 0.449 : B = 0.57
                    GoTo L180
                End If
                If CDP < 4 Then
                    C = 0.421 : B = 0.574
                    GoTo L180
                End If
                GoTo L978
            End If
            GoTo L978
            '     A IN LINEA
        Else
            ' In-line ladders start at CDP 1.37, so any CDP below 1.37 takes the first entry of
            ' its CDB band. The bounds and the L978 fallback work as in the staggered part.
            If CDB < 1.32 Then
                If CDP < 1.37 Then
                    C = 0.348 : B = 0.592
                    GoTo L180
                End If
                If CDP < 1.75 Then
                    C = 0.367 : B = 0.586
                    GoTo L180
                End If
                If CDP < 2.5 Then
                    C = 0.418 : B = 0.57
                    GoTo L180
                End If
                If CDP < 4 Then
                    C = 0.29 : B = 0.601
                    GoTo L180
                End If
                GoTo L978
            End If
            If CDB < 1.75 Then
                If CDP < 1.37 Then
                    C = 0.275 : B = 0.608
                    GoTo L180
                End If
                If CDP < 1.75 Then
                    C = 0.25 : B = 0.62
                    GoTo L180
                End If
                If CDP < 2.5 Then
                    C = 0.299 : B = 0.602
                    GoTo L180
                End If
                If CDP < 4 Then
                    C = 0.357 : B = 0.584
                    GoTo L180
                End If
                GoTo L978
            End If
            If CDB < 2.5 Then
                If CDP < 1.37 Then
                    C = 0.1 : B = 0.704
                    GoTo L180
                End If
                If CDP < 1.75 Then
                    C = 0.101 : B = 0.702
                    GoTo L180
                End If
                If CDP < 2.5 Then
                    C = 0.229 : B = 0.632
                    GoTo L180
                End If
                If CDP < 4 Then
                    C = 0.374 : B = 0.581
                    GoTo L180
                End If
                GoTo L978
            End If
            If CDB < 4 Then
                If CDP < 1.37 Then
                    C = 0.0633 : B = 0.752
                    GoTo L180
                End If
                If CDP < 1.75 Then
                    C = 0.0678 : B = 0.744
                    GoTo L180
                End If
                If CDP < 2.5 Then
                    C = 0.198 : B = 0.648
                    GoTo L180
                End If
                If CDP < 4 Then
                    C = 0.286 : B = 0.608
                    GoTo L180
                End If
                GoTo L978
            End If
            GoTo L978
        End If
' Every path above arrives here with C and B set.
L180:
        ' RC scales the coefficient for shallow banks: 2 to 9 staggered rows give 0.73 up to 0.99,
        ' and 10 or more give 1. The test repeats the one at the top on unchanged data, so it
        ' always matches the branch that chose C and B.
        If ARI.BTUB.GEO = 2 And ARI.BTUB.ranghi > 1 Then
            If ARI.BTUB.ranghi = 2 Then
                RC = 0.73
            ElseIf ARI.BTUB.ranghi = 3 Then
                RC = 0.82
            ElseIf ARI.BTUB.ranghi = 4 Then
                RC = 0.88
            ElseIf ARI.BTUB.ranghi = 5 Then
                RC = 0.91
            ElseIf ARI.BTUB.ranghi = 6 Then
                RC = 0.94
            ElseIf ARI.BTUB.ranghi = 7 Then
                RC = 0.96
            ElseIf ARI.BTUB.ranghi = 8 Then
                RC = 0.98
            ElseIf ARI.BTUB.ranghi = 9 Then
                RC = 0.99
            Else
                RC = 1
            End If
        Else
            ' In-line and single-row banks use their own ladder, starting at 0.64 for one row; a
            ' row count of 0 or below also falls to the Else and gets 1.
            If ARI.BTUB.ranghi = 1 Then
                RC = 0.64
            ElseIf ARI.BTUB.ranghi = 2 Then
                RC = 0.8
            ElseIf ARI.BTUB.ranghi = 3 Then
                RC = 0.87
            ElseIf ARI.BTUB.ranghi = 4 Then
                RC = 0.9
            ElseIf ARI.BTUB.ranghi = 5 Then
                RC = 0.92
            ElseIf ARI.BTUB.ranghi = 6 Then
                RC = 0.94
            ElseIf ARI.BTUB.ranghi = 7 Then
                RC = 0.96
            ElseIf ARI.BTUB.ranghi = 8 Then
                RC = 0.98
            ElseIf ARI.BTUB.ranghi = 9 Then
                RC = 0.99
            Else
                RC = 1
            End If
        End If
        ' With TubeSpac 25 and DiamE 10, XF = 25/15 ≈ 1.667. It multiplies the diameter term of A
        ' when the normal tables chose C and B, and it enters the pressure drop term on every
        ' path.
        XF = ARI.BTUB.TubeSpac / (ARI.BTUB.TubeSpac - ARI.BTUB.DiamE) '   rapp interasse su diam vuoto
        If NJ <> 0 Then
            XI = 1
        Else
            XI = XF
        End If
        ' A combines C, the conductivity-over-diameter scale, the B power of GAM*DiamE*XI/MU and
        ' RC. The Rax line multiplies it by (AirVel*1.2/GAM)^B, so GAM cancels and the coefficient
        ' depends on (AirVel*1.2*DiamE*XI/MU)^B.
        A = C * (1000 * ARI.BTUB.conducib / ARI.BTUB.DiamE) * ((ARI.BTUB.GAM * ARI.BTUB.DiamE * XI / ARI.BTUB.MU) ^ B) * RC
        ' A is scaled by the cube root of Rm/0.7, so Rm equal to 0.7 leaves A unchanged and Rm 1.4
        ' raises it by about 26%.
        Rm = 3.6 * ARI.BTUB.MU * ARI.BTUB.CP / ARI.BTUB.conducib
        A = A * ((Rm / 0.7) ^ 0.33333)
        ' The friction factor F and the exponent D depend on the layout. Staggered: CDB 2.5 gives
        ' 0.25 + 0.1175/1.549 ≈ 0.326. In-line: the exponent XN = 0.43 + 1.13/CDP grows as the
        ' rows get closer. Both forms divide by a power of CDB - 1, so CDB must exceed 1.
        If ARI.BTUB.GEO = 2 And ARI.BTUB.ranghi > 1 Then
            F = 0.25 + 0.1175 / (CDB - 1) ^ 1.08
            D = 0.16
        Else
            D = 0.15
            XN = 0.43 + 1.13 / CDP
            F = 0.044 + 0.08 * CDP / (CDB - 1) ^ XN
        End If
        ' B1 = 2 - D is the velocity exponent of the pressure drop: 1.84 staggered and 1.85
        ' in-line. DPDIP holds the geometric part, with XF raised to B1 and (MU/DiamE)^D.
        B1 = 2 - D
        DPDIP = 0.24 * F * (XF ^ B1) * (ARI.BTUB.MU / ARI.BTUB.DiamE) ^ D
        ' Rax is the coefficient at the actual air velocity, with the same exponent B that entered
        ' A.
        Rax = A * (ARI.BTUB.AirVel * 1.2 / ARI.BTUB.GAM) ^ B
        ' RaD is 0.86 over the coefficient Rax; RaW gets the same value, so the wetted-surface
        ' figure equals the dry one here.
        ARI.BTUB.RaD = 0.86 / Rax
        ARI.BTUB.RaW = ARI.BTUB.RaD
        ' DPaNr multiplies DPDIP by (AirVel*1.2/GAM)^B1 and by 9.81; dPsWNr is twice that.
        ARI.BTUB.DPaNr = DPDIP * ((ARI.BTUB.AirVel * 1.2 / ARI.BTUB.GAM) ^ B1) * 9.81
        ARI.BTUB.dPsWNr = ARI.BTUB.DPaNr * 2
    End Sub

    Public Shared Sub PrintErMsg(ByRef ARI As AriType.Aridata)
    End Sub

    ' Gestione generica laddove posso forzare per controllo qualita' e Norme Americane Ahri
    Public Shared Sub CalcoloBatterie(ByRef ARI As AriType.Aridata)

        ' Client AHRI or option 9 sets TOLER to VirgP(-6), but only when T1 is below TE and PA is
        ' exactly 4. Client EUROVENT or option 8 sets FC and TOLER only for Geometria 1. The AHRI
        ' test comes first, so a record matching both never gets the EUROVENT settings.
        If RTrim(ARI.REGISTRATION.Cliente) = "AHRI" Or ARI.Dati.ConstrOpt1 = "9" Then
            If ARI.T1 < ARI.TE And ARI.PA = 4 Then ' AHRI v.8.52
                ARI.Dati.TOLER = VirgP(-6)
            End If
        Else
            ' rev. 8.71 EuroVent Certification v.1.9. scheda CAP
            If RTrim(ARI.REGISTRATION.Cliente) = "EUROVENT" Or ARI.Dati.ConstrOpt1 = "8" Then
                If ARI.Geometria = 1 Then ' velocita' facciale standard 1.6
                    ARI.Dati.FC = VirgP(1.1)
                    ' tolleranza come da Esempio di Scheda CAP al 3.3
                    ARI.Dati.TOLER = VirgP(-5)
                End If
            End If
        End If

        ' From here on, any run-time error, including one raised inside the called routines and
        ' not handled there, jumps to L1. L1 sets ErCode 032 with a generic message and resumes at
        ' L0 to leave; the tolerance settings above stay applied.
        On Error GoTo L1
        'FATTO QUI PER i controlli con restituzione del secondo valore tubo 
        Call AirUt3.FinSpacingValues(ARI)

        ' CicloFinSpac loops over FinSpcs.IDX1 to IDX2, so these must be set before it is called.
        ' Condensato runs after the loop and reads RC, T2Reqrd, UR2 and DryKGH as the last pass
        ' left them.
        Call CicloFinSpac(ARI)

        ' Full Dry
        Call Condensato(ARI)

L0:
        Exit Sub
' Reached only through the On Error jump; Resume L0 clears the error state before Exit Sub.
L1:
        ARI.ErCode = "032"
        ARI.ErMesg = "CHECK INPUT DATA"
        Resume L0

    End Sub

    ''' <summary>
    ''' Runs after each fin spacing: velocity and circuit checks, then FinalData. When the circuit
    ''' check reports CircNotPossib, the current PA is added to ErMesg in brackets, and FinalData
    ''' still runs. Str keeps a leading space for positive numbers, so PA 4 appends "( 4 Pa)".
    ''' </summary>
    Public Shared Sub MoreOneFinSpCalc(ByRef ARI As AriType.Aridata)

        Call Calc2.ChechVelocity(ARI)
        Call Calc2.ChechCircuits(ARI)
        If ARI.CircNotPossib Then
            ARI.ErMesg = ARI.ErMesg & "(" & Str(ARI.PA) & " Pa)"
            PrintErMsg(ARI)
        End If
        ' Occorre dimensionare la batteria
        Call Calc1.FinalData(ARI)

    End Sub


    ''' <summary>
    ''' Runs the full rating chain once for each fin-spacing index from IDX1 to IDX2 inclusive; if
    ''' IDX2 is below IDX1 the body never runs. A non-blank ErMesg after any Calc1 or Calc2 step
    ''' stops the whole loop, so later spacings are not computed. ErMesg is not cleared in this
    ''' loop, so text left by MoreOneFinSpCalc reaches the first check of the next pass unless a
    ''' called routine resets it.
    ''' </summary>
    Public Shared Sub CicloFinSpac(ByRef ARI As AriType.Aridata)

        ' peril momento gestione tubi 001 e 002 in 5/8

        Dim FinSpac1, FinSpac, FinSpac2 As Integer

        FinSpac1 = ARI.FinSpcs.IDX1
        FinSpac2 = ARI.FinSpcs.IDX2

        For FinSpac = FinSpac1 To FinSpac2

            ' FinSpacIDX is zero-based: IDX1 3 and IDX2 5 give 0, 1 and 2.
            ARI.FinSpacIDX = FinSpac - ARI.FinSpcs.IDX1

            Call Calc2.IntroductiveSection(ARI)

            If ARI.ErMesg.Trim() <> "" Then Exit Sub

            Call Calc1.CoilOperationCalc(ARI)

            If ARI.ErMesg.Trim() <> "" Then Exit Sub

            Call Calc2.ConclusiveSection(ARI)

            If ARI.ErMesg.Trim() <> "" Then Exit Sub

            ' Fatto cosi' va due passate l altra e' di ritorno
            ' Primo passaggio Nc Da calcolo PaCoil UW 

            If ARI.ResaMax And DecP(ARI.Dati.KCALH) = 0 And DecP(ARI.Dati.NCI) = 0 Then
                ' The second pass happens only in maximum-output mode with neither KCALH nor NCI
                ' given, and only when the required rows exceed the current NR by more than 0.5%;
                ' NR 4 gives a threshold of 4.02. The circuit count of the first pass is fixed in
                ' PrefixedCirc, and CoilOperationCalc and ConclusiveSection run again without
                ' IntroductiveSection.
                If ARI.NrReq > (ARI.NR * 1.005) Then
                    ARI.PrefixedCirc = ARI.NC
                    Call Calc1.CoilOperationCalc(ARI)
                    If ARI.ErMesg.Trim() <> "" Then Exit Sub
                    Call Calc2.ConclusiveSection(ARI)
                    ' A failed second pass leaves like the other steps; a clean one goes on to
                    ' MoreOneFinSpCalc.
                    If ARI.ErMesg.Trim() <> "" Then Exit Sub
                End If
            End If


            ' Called for every spacing that passed the error checks, including after a second
            ' pass.
            Call MoreOneFinSpCalc(ARI)

        Next

    End Sub

    ''' <summary>
    ''' Condensate is computed only when RC lies strictly between 0 and 1; any other RC leaves
    ''' CondAcqua at 0. The inlet moisture uses the raw input T1 through DecP with UmidRel1, and the
    ''' outlet uses T2Reqrd with UR2. The inlet-minus-outlet difference times DryKGH is the result.
    ''' </summary>
    Public Shared Sub Condensato(ByRef ARI As AriType.Aridata)

        Dim PV1, TV1, UR1, KCal As Single

        TV1 = DecP(ARI.Dati.T1)
        UR1 = ARI.UmidRel1

        If ARI.RC > 0 And ARI.RC < 1 Then

            ' Partial vapour pressure is the saturation pressure at the temperature times the
            ' relative humidity in percent, divided by 100.
            PV1 = (VapPress(TV1) * UR1) / 100

            ' Moisture content is 0.622*Pv/(P - Pv): with PRESS 1013 and Pv 20 it is 0.622*20/993
            ' ≈ 0.01253. PRESS and the vapour pressure must be in the same unit, and Pv must stay
            ' below PRESS.
            KCal = (0.622 * PV1) / (ARI.PRESS - PV1)

            PV1 = (VapPress(ARI.T2Reqrd) * ARI.UR2) / 100

            KCal = KCal - (0.622 * PV1) / (ARI.PRESS - PV1)

            ' KCal holds inlet minus outlet moisture, so a drier outlet gives a positive amount:
            ' DryKGH 5000 times a difference of 0.004 gives CondAcqua 20.
            ARI.CondAcqua = ARI.DryKGH * KCal

        Else

            ARI.CondAcqua = 0

        End If


    End Sub

    ''' <summary>
    ''' Reads the raw DecP inputs, converts SI values and copies them to the working fields. It then
    ''' decides heating or cooling and fills whichever of relative humidity, wet bulb, enthalpy and
    ''' required power were left at zero, since zero means not given. With no required power and
    ''' ResaMax off, the mode comes from T1 against T2; otherwise from the fluid type and TE/TU
    ''' comparisons. Errors set ErCode and ErMesg and leave at once; the final TE/TU plausibility
    ''' test sets only ErMesg.
    ''' </summary>
    Public Shared Sub CheckInputData(ByRef ARI As AriType.Aridata)

        '    VERIFICA DATI DI INPUT
        Dim XMCAA As Single
        Dim QC As Single
        Dim T1, UR1, T2, UR2 As Single
        Dim TBU11, J11, XX As Single
        Dim TBU22, XJ, J22, TBBj As Single
        '
        '        ASPIRAZIONENE       SECONDARIO    *********************
        T1 = DecP(ARI.Dati.T1)
        UR1 = DecP(ARI.Dati.UR1)
        TBU11 = DecP(ARI.Dati.TBU1)
        J11 = DecP(ARI.Dati.J1)

        '
        '        MANDATA  SECONDARIO    *********************
        T2 = DecP(ARI.Dati.T2)
        UR2 = DecP(ARI.Dati.UR2)
        TBU22 = DecP(ARI.Dati.TBU2)
        J22 = DecP(ARI.Dati.J2)

        QC = DecP(ARI.Dati.KCALH)

        ' A negative J1 is read as a moisture content, not an enthalpy: J1 -10 becomes
        ' AirEnthal(T1, 0.010).
        If J11 < 0 Then J11 = AirEnthal(T1, (-J11) / 1000)

        ' TBU1 -2 is a marker that clears both wet bulbs. Any other negative TBU1 is taken as the
        ' humid-air specific heat and the wet bulb is cleared. Later the default Cp 0.24 +
        ' 0.44*X1gg is computed only when the raw TBU1 is -2 or non-negative, so a supplied Cp
        ' survives.
        If TBU11 = -2 Then
            TBU11 = 0
            TBU22 = 0
        Else
            If TBU11 < 0 Then
                ARI.CpAriaUmid = -TBU11
                TBU11 = 0
            End If
        End If

        ' The factors 860/3600 and 860 are the kJ-to-kcal and kW-to-kcal/h conversions. This runs
        ' after the negative-J1 conversion above, so that result is rescaled too.
        If ARI.SIUnits Then

            J11 = J11 * 860 / 3600
            J22 = J22 * 860 / 3600
            QC = QC * 860

        End If

        ' From here the working fields hold the converted inputs, while the locals keep the
        ' given/not-given pattern that the tests below rely on.
        ARI.T1 = T1
        ARI.UmidRel1 = UR1
        ARI.EnteringWB = TBU11
        ARI.J1AirIn = J11
        ARI.AirT2 = T2
        ARI.UmidRel2 = UR2
        ARI.LeavingWB = TBU22
        ARI.J2AirIn = J22
        ARI.ReqPowerKcalh = QC

        '
        ' Aggiunto controllo si e' lasciato T1=0 quando si deve calcolare solo Temperatura poi viene calcolata successivamente 
        ' SE E' STATA LASCIATA INPUT T1=0 E il test precedente e' attivo oppure 
        ' c'e' la richiesta di calcolo T, in alternativa manca ingresso Ur1 e Umidita'

        If ARI.TE > ARI.AirT2 And ARI.T1 = 0 And ARI.ReqPowerKcalh > 0 Then
            ' Inlet temperature back-solved when T1 was left at 0 with TE above AirT2: T1 = T2 -
            ' Q/(DryKGH*0.24). Q 12000, DryKGH 5000 and T2 35 give 35 - 10 = 25. The local T1 is
            ' updated so the mode test below sees it.
            ARI.T1 = ARI.AirT2 - (ARI.ReqPowerKcalh / (ARI.DryKGH * 0.24))

            T1 = ARI.T1

        End If


        ' Taken only when QC is 0 and ResaMax is off, so the direction comes from T1 against T2
        ' alone. Equal temperatures, including both zero, end in error 033.
        If Not (QC <> 0 Or ARI.ResaMax) Then
            If T1 > T2 Then ' Caso Cool
                ARI.HeatOrCool = 2
                ' Inlet state from whichever of RH, wet bulb or enthalpy was given. The blocks run
                ' in that order and each later one overwrites X1gg and the derived values, so
                ' enthalpy wins when several were entered.
                If T1 <> 0 And UR1 <> 0 Then
                    ARI.X1gg = AbsHumid(ARI.T1, ARI.UmidRel1, ARI.PRESS)
                    ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                    ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                End If
                If T1 <> 0 And TBU11 <> 0 Then
                    ARI.X1gg = AbsHumid1(ARI.T1, ARI.EnteringWB, ARI.PRESS)
                    ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                    ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                End If
                If T1 <> 0 And J11 <> 0 Then
                    ARI.X1gg = AbsHumid2(ARI.T1, ARI.J1AirIn)
                    ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                    TBBj = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                    ARI.EnteringWB = TBBj
                End If
                If DecP(ARI.Dati.TBU1) = -2 Or DecP(ARI.Dati.TBU1) >= 0 Then
                    ARI.CpAriaUmid = 0.24 + 0.44 * ARI.X1gg
                End If

                ' A cooling case with T1 at 0 gets here only with a negative T2, and it is
                ' rejected before any outlet work.
                If T1 = 0 Then
                    ARI.ErCode = "037"
                    ARI.ErMesg = "ATTENTION : missing T1"
                    Exit Sub
                End If
                If ARI.ResaMax Then Exit Sub
                ' Outlet state is filled the same way from RH, wet bulb or enthalpy, with the same
                ' overwrite order.
                If T2 <> 0 And UR2 > 0 Then
                    ARI.X2gg = AbsHumid(ARI.AirT2, ARI.UmidRel2, ARI.PRESS)
                    ARI.J2AirIn = AirEnthal(ARI.AirT2, ARI.X2gg)
                    ARI.LeavingWB = WetBulb(ARI.J2AirIn, ARI.AirT2, ARI.X2gg, ARI.PRESS)
                End If
                If T2 <> 0 And TBU22 <> 0 Then
                    ARI.X2gg = AbsHumid1(ARI.AirT2, ARI.LeavingWB, ARI.PRESS)
                    ARI.J2AirIn = AirEnthal(ARI.AirT2, ARI.X2gg)
                    ARI.UmidRel2 = RelUmid(ARI.AirT2, ARI.X2gg, ARI.PRESS)
                End If
                If T2 <> 0 And J22 <> 0 Then
                    ARI.X2gg = AbsHumid2(ARI.AirT2, ARI.J2AirIn)
                    ARI.UmidRel2 = RelUmid(ARI.AirT2, ARI.X2gg, ARI.PRESS)
                    ARI.LeavingWB = WetBulb(ARI.J2AirIn, ARI.AirT2, ARI.X2gg, ARI.PRESS)
                End If

                ' Without T2, power or outlet enthalpy, nothing fixes the outlet.
                If T2 = 0 And QC = 0 And J22 = 0 Then
                    ARI.ErCode = "038"
                    ARI.ErMesg = "ATTENTION : missing T2"
                    Exit Sub
                End If

                ' Pure sensible case: both temperatures given, no humidity data on either side,
                ' and RC 0. Power is DryKGH*Cp*(T1 - T2), for example 5000*0.24*10 = 12000. All
                ' humidity fields are zeroed and RC becomes 1 before leaving.
                If ARI.RC = 0 And T1 <> 0 And T2 <> 0 And UR1 = 0 And TBU11 = 0 And J11 = 0 And UR2 = 0 And TBU22 = 0 And J22 = 0 Then
                    ARI.ReqPowerKcalh = ARI.DryKGH * ARI.CpAriaUmid * (ARI.T1 - ARI.AirT2)
                    ARI.UmidRel1 = 0
                    ARI.EnteringWB = 0
                    ARI.J1AirIn = 0
                    ARI.UmidRel2 = 0
                    ARI.LeavingWB = 0
                    ARI.J2AirIn = 0
                    ARI.RC = 1
                    Exit Sub
                End If

                '
                ' se cala RC sensibile KCALH a freddo
                '
                If T1 <> 0 And T2 <> 0 And ARI.RC > 0 Then ARI.ReqPowerKcalh = ARI.DryKGH * ARI.CpAriaUmid * (ARI.T1 - ARI.AirT2) / ARI.RC

                ' The power just computed as sensible over RC (12000 sensible with RC 0.75 gives
                ' 16000) is replaced by DryKGH*(J1 - J2) whenever an outlet enthalpy is known.
                If QC = 0 Then
                    If ARI.J2AirIn <> 0 Then ARI.ReqPowerKcalh = ARI.DryKGH * (ARI.J1AirIn - ARI.J2AirIn)
                End If
                '
                If T2 = 0 And UR2 <= 0 And TBU22 = 0 And J22 = 0 And T1 <> 0 And UR1 <> 0 Then
                    ' T2 missing and humidity given at the inlet only: the outlet temperature
                    ' starts equal to T1 and the outlet humidity fields are cleared.
                    ARI.ReqPowerKcalh = QC
                    ARI.AirT2 = ARI.T1
                    ARI.UmidRel2 = 0
                    ARI.LeavingWB = 0
                    ARI.X2gg = 0

                End If
                If T1 <> 0 And DecP(ARI.Dati.RC) <> 0 Then ARI.AirT2 = ARI.T1 - ((QC * ARI.RC) / (ARI.CpAriaUmid * ARI.DryKGH))
                ' No inlet humidity and T2 missing: the outlet comes from T1 - Q/Cp/DryKGH, so
                ' 12000/0.24/5000 puts it 10 below T1. Humidity fields are zeroed and RC is forced
                ' to 1.
                If T1 <> 0 And UR1 = 0 And TBU11 = 0 And J11 = 0 And T2 = 0 Then
                    ARI.AirT2 = ARI.T1 - (ARI.ReqPowerKcalh / ARI.CpAriaUmid / ARI.DryKGH)
                    ARI.UmidRel1 = 0
                    ARI.EnteringWB = 0
                    ARI.J1AirIn = 0
                    ARI.UmidRel2 = 0
                    ARI.LeavingWB = 0
                    ARI.J2AirIn = 0
                    ARI.RC = 1
                End If
                ' Mirror case: T1 is T2 plus the same temperature difference, also forcing RC 1.
                If T2 <> 0 And UR2 <= 0 And TBU22 = 0 And J22 = 0 And T1 = 0 Then
                    ARI.T1 = ARI.AirT2 + (ARI.ReqPowerKcalh / ARI.CpAriaUmid / ARI.DryKGH)
                    ARI.UmidRel1 = 0
                    ARI.EnteringWB = 0
                    ARI.J1AirIn = 0
                    ARI.UmidRel2 = 0
                    ARI.LeavingWB = 0
                    ARI.J2AirIn = 0
                    ARI.RC = 1
                End If
                ' With both temperatures and an inlet humidity, the outlet enthalpy is J1 -
                ' Q/DryKGH; moisture, RH and wet bulb then follow at AirT2. XJ and XX hold the
                ' values passed to WetBulb.
                If T1 <> 0 And T2 <> 0 And (UR1 <> 0 Or TBU11 <> 0 Or J11 <> 0) Then
                    ARI.J2AirIn = ARI.J1AirIn - (ARI.ReqPowerKcalh / ARI.DryKGH)
                    ARI.X2gg = AbsHumid2(ARI.AirT2, ARI.J2AirIn)
                    ARI.UmidRel2 = RelUmid(ARI.AirT2, ARI.X2gg, ARI.PRESS)
                    XJ = ARI.AirT2
                    XX = ARI.X2gg
                    TBBj = WetBulb(ARI.J2AirIn, XJ, XX, ARI.PRESS)
                    ARI.LeavingWB = TBBj
                End If

                ' Outlet humidity given together with T2 is rejected here, after the outlet values
                ' above were already filled.
                If T2 <> 0 And (UR2 > 0 Or TBU22 <> 0 Or J22 <> 0) Then
                    ARI.ErCode = "039"
                    ARI.ErMesg = "DEFECTIVE LAY-OUT / 6"
                    Exit Sub
                End If

                ' Reached only by a cooling layout that passed every check above.
                Call AirUt3.AcquaFredda(ARI)
            Else
                ' Heating: RC is fixed at 1 and the inlet state is filled as in cooling. Required
                ' power is ActualAirMCH*Cp*KGM3*(T2 - T1), for example 2000*0.24*1.2*20 = 11520.
                If T1 < T2 Then ' Caso Heat

                    ARI.HeatOrCool = 1
                    ARI.RC = 1
                    If (T1 <> 0) And (UR1 <> 0) Then
                        ARI.X1gg = AbsHumid(ARI.T1, ARI.UmidRel1, ARI.PRESS)
                        ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                        ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                    End If
                    If (T1 <> 0) And (TBU11 <> 0) Then
                        ARI.X1gg = AbsHumid1(ARI.T1, ARI.EnteringWB, ARI.PRESS)
                        ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                        ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                    End If
                    If (T1 <> 0) And (J11 <> 0) Then
                        ARI.X1gg = AbsHumid2(ARI.T1, ARI.J1AirIn)
                        ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                        ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                    End If
                    If DecP(ARI.Dati.TBU1) = -2 Or DecP(ARI.Dati.TBU1) >= 0 Then
                        ARI.CpAriaUmid = 0.24 + 0.44 * ARI.X1gg
                    End If

                    If ARI.ResaMax Then Exit Sub

                    ' forzatura su kcalh il salto di entalpia utile
                    If T1 <> 0 And T2 <> 0 Then ARI.ReqPowerKcalh = ARI.ActualAirMCH * ARI.CpAriaUmid * ARI.KGM3 * (ARI.AirT2 - ARI.T1)

                    If T1 <> 0 And QC <> 0 Then ARI.AirT2 = ((ARI.ReqPowerKcalh / ARI.KGM3) / ARI.CpAriaUmid) / ARI.ActualAirMCH + ARI.T1
                    If T2 <> 0 And QC <> 0 Then ARI.T1 = ARI.AirT2 - ((ARI.ReqPowerKcalh / ARI.KGM3) / ARI.CpAriaUmid) / ARI.ActualAirMCH

                    Exit Sub

                Else

                    ' Reached when T1 equals T2.
                    ARI.ErCode = "033"
                    ARI.ErMesg = "ATTENTION : MISSING AIR TEMPERATURE"
                    Exit Sub

                End If

            End If
        Else

            ' Se Fluido con sbrinamento gas caldo attivo forza
            If ARI.FluidoInt = 3 Or ARI.FluidoInt = 4 And ARI.T1 < ARI.TE Then

                ' And binds tighter than Or, so FluidoInt 3 always takes this heating branch while
                ' FluidoInt 4 also needs T1 below TE. The steps inside match the heating case
                ' above: RC 1, inlet state, Cp, then power or the missing temperature.
                ARI.HeatOrCool = 1
                ARI.RC = 1
                If (T1 <> 0) And (UR1 <> 0) Then
                    ARI.X1gg = AbsHumid(ARI.T1, ARI.UmidRel1, ARI.PRESS)
                    ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                    ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                End If
                If (T1 <> 0) And (TBU11 <> 0) Then
                    ARI.X1gg = AbsHumid1(ARI.T1, ARI.EnteringWB, ARI.PRESS)
                    ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                    ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                End If
                If (T1 <> 0) And (J11 <> 0) Then
                    ARI.X1gg = AbsHumid2(ARI.T1, ARI.J1AirIn)
                    ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                    ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                End If
                ' Se le due colonne di Bulbo Secco e Bulbo Umido termometrico son vuote 
                ' occupo conversione in bs e bu della passata colonna di entalpia
                If DecP(ARI.Dati.TBU1) = -2 Or DecP(ARI.Dati.TBU1) >= 0 Then
                    ARI.CpAriaUmid = 0.24 + 0.44 * ARI.X1gg
                End If

                If ARI.ResaMax Then Exit Sub

                ' forzatura su kcalh il salto di entalpia utile
                If T1 <> 0 And T2 <> 0 Then ARI.ReqPowerKcalh = ARI.ActualAirMCH * ARI.CpAriaUmid * ARI.KGM3 * (ARI.AirT2 - ARI.T1)

                ' With a given power, the missing temperature follows from Q/KGM3/Cp/ActualAirMCH:
                ' 11520/1.2/0.24/2000 is a 20 K rise. When both T1 and T2 are non-zero, the power
                ' line above runs first and replaces the given QC.
                If T1 <> 0 And QC <> 0 Then ARI.AirT2 = ((ARI.ReqPowerKcalh / ARI.KGM3) / ARI.CpAriaUmid) / ARI.ActualAirMCH + ARI.T1
                If T2 <> 0 And QC <> 0 Then ARI.T1 = ARI.AirT2 - ((ARI.ReqPowerKcalh / ARI.KGM3) / ARI.CpAriaUmid) / ARI.ActualAirMCH

            Else
                ' With only T2 and TU known, the direction cannot be decided, so error 034 is
                ' raised.
                If T1 = 0 And T2 <> 0 And ARI.TE = 0 And ARI.TU <> 0 Then
                    ARI.ErCode = "034"
                    ARI.ErMesg = "PLS CHANGE LAY-OUT: CANNOT FIX HEATING OR COOLING"
                    Exit Sub
                End If

                ' Heating is recognised when T1 or T2 is below TE, when T1 is below TU, or when TE
                ' exceeds TU; a zero value never counts in a comparison. AcquaCalda runs before
                ' the mode fields are set here.
                If (T1 <> 0 And ARI.TE <> 0 And T1 < ARI.TE) Or (T1 <> 0 And ARI.TU <> 0 And T1 < ARI.TU) Or (T2 <> 0 And ARI.TE <> 0 And T2 < ARI.TE) Or (ARI.TE <> 0 And ARI.TU <> 0 And ARI.TE > ARI.TU) Then ' Caso Heat GASC

                    Call AirUt3.AcquaCalda(ARI)
                    ARI.HeatOrCool = 1
                    ARI.RC = 1
                    If T1 <> 0 And UR1 <> 0 Then
                        ARI.X1gg = AbsHumid(ARI.T1, ARI.UmidRel1, ARI.PRESS)
                        ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                        ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                    End If
                    If T1 <> 0 And TBU11 <> 0 Then
                        ARI.X1gg = AbsHumid1(ARI.T1, ARI.EnteringWB, ARI.PRESS)
                        ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                        ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                    End If
                    If T1 <> 0 And J11 <> 0 Then
                        ARI.X1gg = AbsHumid2(ARI.T1, ARI.J1AirIn)
                        ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                        ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                    End If
                    If DecP(ARI.Dati.TBU1) = -2 Or DecP(ARI.Dati.TBU1) >= 0 Then
                        ARI.CpAriaUmid = 0.24 + 0.44 * ARI.X1gg
                    End If

                    If ARI.ResaMax Then Exit Sub

                    ' forzatura su kcalh il salto di entalpia utile
                    If T1 <> 0 And T2 <> 0 Then ARI.ReqPowerKcalh = ARI.ActualAirMCH * ARI.CpAriaUmid * ARI.KGM3 * (ARI.AirT2 - ARI.T1)
                    If (T1 <> 0 And QC <> 0) Then ARI.AirT2 = ((ARI.ReqPowerKcalh / ARI.KGM3) / ARI.CpAriaUmid) / ARI.ActualAirMCH + ARI.T1
                    If (T2 <> 0 And QC <> 0) Then ARI.T1 = ARI.AirT2 - ((ARI.ReqPowerKcalh / ARI.KGM3) / ARI.CpAriaUmid) / ARI.ActualAirMCH

                ElseIf (T1 <> 0 And ARI.TE <> 0 And T1 > ARI.TE) Or (T1 <> 0 And ARI.TU <> 0 And T1 > ARI.TU) Or (T2 <> 0 And ARI.TE <> 0 And T2 > ARI.TE) Or (ARI.TE <> 0 And ARI.TU <> 0 And ARI.TE < ARI.TU) Then

                    ' Cooling, decided by the opposite comparisons. The steps repeat the cooling
                    ' branch above, but here ResaMax and QC may be set, so the ResaMax exit and
                    ' the QC-based outlet temperature can take effect.
                    Call AirUt3.AcquaFredda(ARI)

                    ARI.HeatOrCool = 2
                    If T1 <> 0 And UR1 <> 0 Then
                        ARI.X1gg = AbsHumid(ARI.T1, ARI.UmidRel1, ARI.PRESS)
                        ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                        ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                    End If
                    If T1 <> 0 And TBU11 <> 0 Then
                        ARI.X1gg = AbsHumid1(ARI.T1, ARI.EnteringWB, ARI.PRESS)
                        ARI.J1AirIn = AirEnthal(ARI.T1, ARI.X1gg)
                        ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                    End If
                    If T1 <> 0 And J11 <> 0 Then
                        ARI.X1gg = AbsHumid2(ARI.T1, ARI.J1AirIn)
                        ARI.UmidRel1 = RelUmid(ARI.T1, ARI.X1gg, ARI.PRESS)
                        ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1, ARI.X1gg, ARI.PRESS)
                    End If
                    If DecP(ARI.Dati.TBU1) = -2 Or DecP(ARI.Dati.TBU1) >= 0 Then
                        ARI.CpAriaUmid = 0.24 + 0.44 * ARI.X1gg
                    End If

                    '
                    If T1 = 0 Then
                        ARI.ErCode = "037"
                        ARI.ErMesg = "MISSING T1"
                        Exit Sub
                    End If

                    If ARI.ResaMax Then Exit Sub

                    If T2 <> 0 And UR2 > 0 Then
                        ARI.X2gg = AbsHumid(ARI.AirT2, ARI.UmidRel2, ARI.PRESS)
                        ARI.J2AirIn = AirEnthal(ARI.AirT2, ARI.X2gg)
                        ARI.LeavingWB = WetBulb(ARI.J2AirIn, ARI.AirT2, ARI.X2gg, ARI.PRESS)
                    End If
                    If T2 <> 0 And TBU22 <> 0 Then
                        ARI.X2gg = AbsHumid1(ARI.AirT2, ARI.LeavingWB, ARI.PRESS)
                        ARI.J2AirIn = AirEnthal(ARI.AirT2, ARI.X2gg)
                        ARI.UmidRel2 = RelUmid(ARI.AirT2, ARI.X2gg, ARI.PRESS)
                    End If
                    If T2 <> 0 And J22 <> 0 Then
                        ARI.X2gg = AbsHumid2(ARI.AirT2, ARI.J2AirIn)
                        ARI.UmidRel2 = RelUmid(ARI.AirT2, ARI.X2gg, ARI.PRESS)
                        ARI.LeavingWB = WetBulb(ARI.J2AirIn, ARI.AirT2, ARI.X2gg, ARI.PRESS)
                    End If

                    If T2 = 0 And QC = 0 And J22 = 0 Then
                        ARI.ErCode = "038"
                        ARI.ErMesg = "MISSING T2"
                        Exit Sub
                    End If

                    If ARI.RC = 0 And T1 <> 0 And T2 <> 0 And UR1 = 0 And TBU11 = 0 And J11 = 0 And UR2 = 0 And TBU22 = 0 And J22 = 0 Then
                        ARI.ReqPowerKcalh = ARI.DryKGH * ARI.CpAriaUmid * (ARI.T1 - ARI.AirT2)
                        ARI.UmidRel1 = 0
                        ARI.EnteringWB = 0
                        ARI.J1AirIn = 0
                        ARI.UmidRel2 = 0
                        ARI.LeavingWB = 0
                        ARI.J2AirIn = 0
                        ARI.RC = 1
                        Exit Sub
                    End If

                    ' principio A
                    If T1 <> 0 And T2 <> 0 And ARI.RC > 0 Then ARI.ReqPowerKcalh = ARI.DryKGH * ARI.CpAriaUmid * (ARI.T1 - ARI.AirT2) / ARI.RC
                    If QC = 0 Then
                        If ARI.J2AirIn <> 0 Then ARI.ReqPowerKcalh = ARI.DryKGH * (ARI.J1AirIn - ARI.J2AirIn)
                    End If
                    '
                    If T2 = 0 And UR2 <= 0 And TBU22 = 0 And J22 = 0 And T1 <> 0 And UR1 <> 0 Then
                        ARI.ReqPowerKcalh = QC
                        ARI.AirT2 = ARI.T1
                        ARI.UmidRel2 = 0
                        ARI.LeavingWB = 0

                        ARI.X2gg = 0
                    End If
                    If T1 <> 0 And DecP(ARI.Dati.RC) <> 0 Then ARI.AirT2 = ARI.T1 - ((QC * ARI.RC) / (ARI.CpAriaUmid * ARI.DryKGH))
                    If T1 <> 0 And UR1 = 0 And TBU11 = 0 And J11 = 0 And T2 = 0 Then
                        ARI.AirT2 = ARI.T1 - (ARI.ReqPowerKcalh / ARI.CpAriaUmid / ARI.DryKGH)
                        ARI.UmidRel1 = 0
                        ARI.EnteringWB = 0
                        ARI.J1AirIn = 0
                        ARI.UmidRel2 = 0
                        ARI.LeavingWB = 0
                        ARI.J2AirIn = 0
                        ARI.RC = 1
                    End If
                    If T2 <> 0 And UR2 <= 0 And TBU22 = 0 And J22 = 0 And T1 = 0 Then
                        ARI.T1 = ARI.AirT2 + (ARI.ReqPowerKcalh / ARI.CpAriaUmid / ARI.DryKGH)
                        ARI.UmidRel1 = 0
                        ARI.EnteringWB = 0
                        ARI.J1AirIn = 0
                        ARI.UmidRel2 = 0
                        ARI.LeavingWB = 0
                        ARI.J2AirIn = 0
                        ARI.RC = 1
                    End If
                    If T1 <> 0 And T2 <> 0 And (UR1 <> 0 Or TBU11 <> 0 Or J11 <> 0) Then
                        ARI.J2AirIn = ARI.J1AirIn - (ARI.ReqPowerKcalh / ARI.DryKGH)
                        ARI.X2gg = AbsHumid2(ARI.AirT2, ARI.J2AirIn)
                        ARI.UmidRel2 = RelUmid(ARI.AirT2, ARI.X2gg, ARI.PRESS)
                        XJ = ARI.AirT2
                        XX = ARI.X2gg
                        TBBj = WetBulb(ARI.J2AirIn, XJ, XX, ARI.PRESS)
                        ARI.LeavingWB = TBBj
                    End If
                    If T2 <> 0 And (UR2 > 0 Or TBU22 <> 0 Or J22 <> 0) Then
                        ARI.ErCode = "039"
                        ARI.ErMesg = "DEFECTIVE LAY-OUT / 6"
                        Exit Sub
                    End If

                Else
                    ' No comparison decided the direction, for instance when TE and TU are both
                    ' zero.
                    ARI.ErCode = "035"
                    ARI.ErMesg = "DEFECTIVE LAY-OUT/9"
                    Exit Sub
                End If
            End If
        End If

        ' Plausibility check against the fluid temperatures. It is skipped in ResaMax mode and by
        ' every earlier Exit Sub.
        If Not ARI.ResaMax Then

            ' TE below TU: an outlet air below TE, or an inlet below TU, is rejected.
            If ARI.TE < ARI.TU And ARI.AirT2 <> 0 And (ARI.AirT2 < ARI.TE Or ARI.T1 < ARI.TU) Then
                GoTo L1051
            End If

            ' With no outlet temperature, the enthalpy drop down to Enthalpy(TE, 1, PRESS), times
            ' DryKGH and a 0.98 margin, must cover the required power. J1 30, a limit of 20 and
            ' DryKGH 1000 allow 9800.
            If ARI.AirT2 = 0 And ARI.T1 > ARI.TE Then
                ' Salto entalpia richiesto superiore a massimo gestibile di 0.2 gr/Kg
                XMCAA = Enthalpy(ARI.TE, 1, ARI.PRESS)
                If ((ARI.J1AirIn - XMCAA) * ARI.DryKGH * 0.98) < ARI.ReqPowerKcalh Then GoTo L1051
            End If

            ' TE above TU: an outlet above TE, or an inlet above TU, is rejected.
            If ARI.TE > ARI.TU And (ARI.AirT2 > ARI.TE Or ARI.T1 > ARI.TU) Then GoTo L1051

            Exit Sub
' Sets ErMesg only; ErCode keeps whatever it held.
L1051:
            ARI.ErMesg = "WRONG kcal/h "
            Exit Sub

        End If

    End Sub


    ''' <summary>
    ''' Rejects layouts the header and frame tables cannot serve and resets the geometric outputs.
    ''' It then dispatches to the header routines by Geometria and FluidoInt, followed by surface,
    ''' centre distances and overall sizes. CodErr is cleared here, every helper returns early once
    ''' it is set, and a non-empty CodErr at the end blanks the outputs through NonCalcolato.
    ''' Warnings 072 are written only when no earlier ErCode or ErMesg exists, so the first problem
    ''' found is the one reported.
    ''' </summary>
    Public Shared Sub DimensCalc(ByRef ARI As AriType.Aridata)

        ' For client STA in function ED, an impossible circuiting is still dimensioned unless
        ' CircEDOk is 0 and there are more than 36 circuits per gas header: NC 40 with NCGas 1
        ' stops, NC 40 with NCGas 2 does not. For everyone else, CircNotPossib stops at once.
        If (RTrim(ARI.REGISTRATION.Cliente) = "STA" And Trim(ARI.FunctionString) = "ED") And ARI.CircNotPossib Then
            If ARI.CircEDOk = 0 And ARI.NC / ARI.NCGas > 36 Then
                Call NonCalcolato(ARI)
                Exit Sub
            End If
        Else
            If ARI.CircNotPossib Then
                Call NonCalcolato(ARI)
                Exit Sub
            End If
        End If

        ' limite di potenza 140 000
        If (ARI.QW) > 140000 Then
            ' Power above 140000 is blanked without sizing.
            Call NonCalcolato(ARI)
            Exit Sub
        End If

        ' Defaults before the header routines: QuotaCurve 65, side frame 40, connection length 150
        ' and pack height from QuotB. The frame top and bottom start from the given borders, and
        ' the header routines may replace them.
        ARI.jDiam = 0
        ARI.Volint = 0
        ARI.Superf = 0
        ARI.CoilWeight = 0
        ' CodErr is shared by every helper below, and clearing it here is what lets them run.
        CodErr = ""
        ARI.QuotaCurve = 65
        ARI.AltTelaioSup = ARI.BordoSup : ARI.AltTelaioInf = ARI.BordoInf : ARI.AltTelaioLat = 40
        ARI.LungAttacchi = 150
        ARI.EffectiveFaceHi = ARI.QuotB : ARI.AltezzaPacco = ARI.EffectiveFaceHi
        ARI.QuotaD = 0
        ARI.QuotaG = 0
        ARI.QuotaE = 0 : ARI.QuotaF = 0 : ARI.QuotaH = 0

        If Not (ARI.FluidoInt = 3 And ARI.PosizVap < 6) Then

            If (Not (ARI.HalfRow = 0)) Then
                ' Warns when the circuits exceed the tubes divided by 1.8, with half-row coils
                ' using RealTotNT. NT 20 and NR 4 give 80/1.8 ≈ 44.4, so NC 45 warns. Steam coils
                ' with PosizVap below 6 skip this check.
                If (ARI.NC > (ARI.RealTotNT / 1.8)) Then
                    If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                        ARI.ErCode = "072"

                        ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                    End If
                End If
            Else
                If (ARI.NC > ((ARI.NT * ARI.NR) / 1.8)) Then
                    If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                        ARI.ErCode = "072"

                        ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                    End If
                End If
            End If

        End If

        '      ********** CALCOLO DISTI **********
        If ARI.Geometria = 4 Or ARI.Geometria = 8 Then
            ' Geometria 4 and 8 skip the header routines, so CalcoloPesi and CalcVolint read
            ' DiamAttac, PesoColl and PesoCollUsc as they stand. FluidoInt 4 gets no volume on
            ' this path.
            Call CalcoloPesi(ARI)

            If (ARI.FluidoInt = 4) Then
            ElseIf Not (ARI.FluidoInt = 3 And ARI.PosizVap < 6) Then
                ' idx tells CalcVolint which headers to add: 1 for two inlet-size headers, 2 for
                ' inlet plus outlet, 3 for inlet only.
                idx = 1
                Call CalcVolint(ARI)
            End If
        ElseIf ARI.Geometria <= 3 Or ARI.Geometria = 10 Then
            ' Fluid 4 with a feed other than 2: T1 below TE takes the P60Cond header pair with idx
            ' 2, otherwise P60Evap with a single header, idx 3. SpessTelaio and CalcoloPesi come
            ' after because they read the jDiam, QuotaD and PesoColl set here.
            If (ARI.FluidoInt = 4 And ARI.CoilFeedCode <> 2) Then 'cond
                If (ARI.T1 < ARI.TE) Then
                    Call P60Cond(ARI)
                    idx = 2
                    Call CalcVolint(ARI)
                Else
                    Call P60Evap(ARI)
                    idx = 3
                    Call CalcVolint(ARI)
                End If
                Call SpessTelaio(ARI)
                Call CalcoloPesi(ARI)
            Else

                If (ARI.FluidoInt = 3 And ARI.PosizVap < 6) Then
                    ' calcolo pesi anche se solo vapore
                    ' PESO BATTERIA AD ACQUA PIU PESO COLLETTORI VAPORE
                    Call P60Acqua(ARI)
                    ' Steam coils use the water header sizing first; then P60Vapore sets the
                    ' outlet header and the D, E and F quotas and fixes the overall sizes through
                    ' PosizVap14. SpessTelaio is not called on this path.
                    Call P60Vapore(ARI)
                    Call CalcoloPesi(ARI)
                    idx = 2
                    Call CalcVolint(ARI)
                Else
                    ' FLUIDO OTHER
                    ' Il test deve essere verificato prima poi tutto ad acqua
                    Call P60Acqua(ARI)
                    ' gestione quota S con ingresso manuale
                    Call SpessTelaio(ARI)
                    ' calcolo pesi illimitati con o senza input FINCOD
                    Call CalcoloPesi(ARI)
                    idx = 1
                    Call CalcVolint(ARI)
                End If
            End If
        Else
            ' Any other geometry sets CodErr. SuperfCalc and InterassiXY still run, and
            ' NonCalcolato at the end zeroes their results.
            CodErr = "Geometria"

        End If

        ' Supa supimp comune per NS e Fe/Cu
        Call SuperfCalc(ARI)

        ' InterassiXY needs the jDiam set by the header routines; a jDiam of 0 gives zero centre
        ' distances.
        Call InterassiXY(ARI)
        ' Overall steam coils in positions 1 and 2 get their sizes again from QuotB, using the
        ' same formulas PosizVap14 applies to EffectiveFaceHi. Position 3 swaps the A and B sizes.
        If ARI.FluidoInt = 3 And (ARI.PosizVap = 1 Or ARI.PosizVap = 2) Then
            If ARI.Overall Then
                ARI.CoilFTA = ARI.IA + ARI.QuotaD + ARI.QuotaCurve
                ARI.QuotaH = Fix(40 + 0.02 * ARI.IA)
                ARI.CoilFTB = ARI.QuotB + ARI.QuotaF + ARI.QuotaH + 40 + 10
                If ARI.PosizVap = 2 Then ARI.CoilFTB = ARI.QuotB + ARI.QuotaH + 40
            End If
        ElseIf ARI.FluidoInt = 3 And ARI.PosizVap = 3 Then
            If ARI.Overall Then
                ARI.CoilFTB = ARI.IA + ARI.QuotaD + ARI.QuotaCurve
                ARI.CoilFTA = ARI.EffectiveFaceHi + ARI.BordoSup + ARI.BordoInf
                ARI.AltTelaioSup = ARI.BordoSup : ARI.AltTelaioInf = ARI.BordoInf
            End If
        Else
            If ARI.Overall Then

                If Trim(ARI.FunctionString) = "ED" Then
                    If ARI.QuotaG > 0 Then ARI.CoilFTA = ARI.CoilFTA + 0

                Else
                    If ARI.QuotaD > 0 Then ARI.CoilFTA = ARI.CoilFTA + 0

                End If

            End If
        End If

        ' Facciata oltera la dimensione dipende da overall
        If ARI.Overall Then
            If ARI.FluidoInt = 3 And ARI.PosizVap = 1 Then ' Non ritocco battera a vapore verticale
            Else
                ' CALCOLO CON OVERALL
                ' calco ad acqua e in caso vapore per tutto ma non se vapore con fintubo aggiunto
                If Not (ARI.FluidoInt = 3 And ARI.PosizVap < 6) Then
                    ' Overall non-steam coils end with CoilFTB = QuotB + BordoSup + BordoInf,
                    ' frame top and bottom equal to the borders, and EffectiveFaceHi reset to
                    ' QuotB.
                    ARI.EffectiveFaceHi = ARI.QuotB : ARI.CoilFTB = ARI.OverallB
                    ARI.AltTelaioSup = Int((ARI.CoilFTB - ARI.AltezzaPacco) / 2)
                    ARI.AltTelaioInf = ARI.AltTelaioSup
                    ARI.CoilFTB = ARI.QuotB + ARI.BordoSup + ARI.BordoInf
                    ARI.AltTelaioSup = ARI.BordoSup
                    ARI.AltTelaioInf = ARI.BordoInf
                End If

            End If
        End If

        If Not ARI.CircEDOk Then
            If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                ARI.ErCode = "072"

                ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
            End If
        End If

        ' A CodErr set by any helper, or by an unknown geometry, blanks the results.
        If (CodErr <> "") Then
            Call NonCalcolato(ARI)
        End If

    End Sub


    ''' <summary>
    ''' Blanks the dimensional results after a rejected layout; CoilFTA and CoilFTB are kept when
    ''' Overall is set. Connection strings become six spaces, the same width the connection tables
    ''' use.
    ''' </summary>
    Public Shared Sub NonCalcolato(ByRef ARI As AriType.Aridata)

        If Not ARI.Overall Then
            ARI.CoilFTA = 0
            ARI.CoilFTB = 0
        End If
        ARI.FrameDepth = 0
        ARI.CoilWeight = 0 : ARI.DiamAttac = 0 : ARI.Volint = 0
        ARI.QuotaD = 0 : ARI.QuotaG = 0 : ARI.QuotaE = 0 : ARI.QuotaF = 0 : ARI.QuotaH = 0
        PesoColl = 0
        PesoCollUsc = 0
        ARI.InletConnection = "      " : ARI.OutConnection = "      " : ARI.Superf = 0 : ARI.jDiam = 0 : Z = 0 : ARI.IntX = 0 : ARI.IntY = 0
    End Sub

    ''' <summary>
    ''' Picks the water header index Z4 by circuits, and for FreoNum 0 also by power QW, then reads
    ''' connection diameter, QuotaD, header weight and connection names for that index. Geometria 3
    ''' uses ten-entry tables and the others nine, so the same Z4 selects different entries in the
    ''' two. For non-steam coils it sets jDiam, CoilFTA and CoilFTB; for steam coils it leaves the
    ''' overall sizes to P60Vapore.
    ''' </summary>
    Public Shared Sub P60Acqua(ByRef ARI As AriType.Aridata)

        'ATTENZIONE : TUTTI I COLLETTORI IN RAME POSSONO OGGI MONTARE TUB 001 DIAM. 22*28
        'ARRIVATI AL MX 4 FATTI SEMPRE 36/33 VERIFICARE SE ADATTO
        '" 1" TUB 36/33 e 1 1/4" TUB 50/43 VA BENE ELEGGERE QUESTO PRIMO BEL COLLETTORE AL NUMERO CIRCUITI PIU BASSO
        '*** NOME VECCHIO PROGR = ACQUA
        '*** MaxVal( 1 1/2" e 15 Circ.
        '*** MinVal= 1/4" e 1 Circ.
        Dim Z4 As Single

        ' Returns at once when an earlier helper has set CodErr.
        If (CodErr <> "") Then Exit Sub

        ARI.jDiam = 0
        'Geometrie A facciata: Attenzione Collettore per 8 circuiti !!!
        If (ARI.Geometria = 3) Then
            For Z4 = 1 To 10
                ' A size is accepted only when both tests pass: with FreoNum 0 the power QW must
                ' not exceed the size's power entry, and NC must not exceed its circuit entry.
                ' Otherwise the next size is tried. Running past the last size warns 072 and
                ' returns with jDiam still 0.
                If Not (ARI.FreoNum = 0 And ARI.QW > fng(Z4, "600   2400  3500  6500  10000 20000 32000 54000 90000 140000      ", 6)) Then
                    If ARI.NC <= fng(Z4, "  1  5 10 15 20 30 55 80130168", 3) Then Exit For
                End If
                If Z4 = 10 Then
                    If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                        ARI.ErCode = "072"

                        ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                    End If
                    Exit Sub
                End If

                ' CircEDOk becomes -1 each time a size is passed over, so after the loop it is -1
                ' whenever the chosen index is above 1.
                ARI.CircEDOk = -1
            Next
        Else
            For Z4 = 1 To 9
                If Not (ARI.FreoNum = 0 And ARI.QW > fng(Z4, "3000  3500  6500  10000 20000 32000 54000 90000 140000      ", 6)) Then
                    If ARI.HeaderSizeIdx = 1 And ARI.FluidoInt <> 3 Then
                        If ARI.NC <= fng(Z4, "  1  2  5  7 12 19 30 50", 3) Then Exit For
                    Else
                        If ARI.NC <= fng(Z4, "  1  3  6 13 22 38 54 90140", 3) Then Exit For
                    End If
                End If
                If Z4 = 9 Then
                    If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                        ARI.ErCode = "072"

                        ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                    End If
                    Exit Sub
                End If

                ARI.CircEDOk = -1
            Next
        End If

        ' Header material 2 stops above index 8 with error 087, and jDiam stays 0.
        If (ARI.InDataCollMat = 2) Then
            If (Z4 > 8) Then
                If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                    ARI.ErCode = "087"
                    ARI.ErMesg = "ATTENTION : Copper headers with  diameter >  4 '  -  PLEASE CHECK INPUT DATA "
                End If
                Exit Sub
            End If
        End If

        ' jDiam records the index before the TubMat adjustment below, so the dimensions can come
        ' from index 5 while jDiam, used later for frame depth and centre distances, keeps the
        ' smaller value. Example: NC above NT, Z4 3 and TubMat 5 read the tables at 5 and leave
        ' jDiam at 3.
        ARI.jDiam = Z4

        ' ARI.TubMat=5 e 6 1" 50/43 su 5 circ. (ARI.NC > nT e Z4 < 5 )
        If (ARI.Geometria <> 3) Then
            If (ARI.TubMat = 9) Then

            Else
                If ((ARI.TubMat > 4) And ((ARI.NC > ARI.NT) And (Z4 < 5))) Then Z4 = 5
            End If
        End If

        If (ARI.Geometria = 3) Then
            ' Table entries are fixed-width fields passed to fng together with their width. The
            ' connection names use Mid with 6-character fields starting at 6*Z4-5, so Z4 4 reads
            ' characters 19 to 24.
            ARI.DiamAttac = fng(Z4, "21 27 33 42 48 60 76 89 114140", 3)
            ARI.QuotaD = fng(Z4, "65 95 100110115125140155180230", 3)
            PesoColl = fng(Z4, "1.151.852.102.703.304.206.006.7011.516.1", 4)
            ARI.InletConnection = Mid(" 1/2'  3/4'   1'  1 1/4'1 1/2'  2'  2 1/2'  3'    4'    5'  ", 6 * Z4 - 5, 6)
            ARI.OutConnection = Mid(" 1/2'  3/4'   1'    1'  1 1/4'1 1/2'  2'  2 1/2'  3'    4'  ", 6 * Z4 - 5, 6)

            'ATTENZIONE : GLI INGOMBRI IN ALTEZZA POSSONO VARIARE IN CASO DI BATTERIA STANDARD NON TROPICALIZZATA

        Else
            ARI.DiamAttac = fng(Z4, "21 33 42 48 60 76 89 114140", 3)
            ARI.QuotaD = fng(Z4, "65 100110115125140155180230", 3)
            PesoColl = fng(Z4, "1.152.102.703.304.206.006.7011.516.1", 4)
            ARI.InletConnection = Mid(" 1/2'   1'  1 1/4'1 1/2'  2'  2 1/2'  3'    4'    5'  ", 6 * Z4 - 5, 6)
            ARI.OutConnection = Mid(" 1/2'   1'    1'  1 1/4'1 1/2'  2'  2 1/2'  3'    4'  ", 6 * Z4 - 5, 6)
        End If

        ' TubMat above 4 lengthens QuotaD by 25, sets it to 80 for a single circuit, and raises
        ' the bend allowance to 80; the largest index also gets 80.
        If (ARI.TubMat > 4) Then
            ARI.QuotaD = ARI.QuotaD + 25
            If (ARI.NC = 1) Then ARI.QuotaD = 80
            ARI.QuotaCurve = 80
        End If
        If (ARI.Geometria = 3) Then
            If (ARI.jDiam = 10) Then ARI.QuotaCurve = 80
        Else
            If (ARI.jDiam = 9) Then ARI.QuotaCurve = 80
        End If

        ' Steam coils with PosizVap 1 to 4 leave the outlet and overall sizes to P60Vapore; any
        ' other position below 6 sets CodErr.
        If (ARI.FluidoInt = 3 And ARI.PosizVap < 6) Then

            If (ARI.PosizVap = 1 Or ARI.PosizVap = 2 Or ARI.PosizVap = 3 Or ARI.PosizVap = 4) Then

            Else
                CodErr = "Posiz. Vapore"
            End If

        Else
            If (ARI.Geometria <= 3 Or ARI.Geometria = 10) Then
                ' QUOTA curve grandi collettori oltre 15 circuiti ai fp sup.15
                If (ARI.NR > 5) Then
                    ' Deep coils with many circuits get the larger bend allowance: NR 6 and NT 20
                    ' give a limit of 30, so NC 31 sets QuotaCurve 80.
                    If (ARI.NC > ((ARI.NR * ARI.NT) / 4)) Then
                        If (ARI.QuotaCurve <= 65) Then ARI.QuotaCurve = 80
                    End If
                End If
            End If

            ' Water headers are symmetric: the outlet weight, diameter and name copy the inlet,
            ' replacing the outlet name read above.
            PesoCollUsc = PesoColl
            ARI.DiamAttacUsc = ARI.DiamAttac
            ARI.OutConnection = ARI.InletConnection
            ' Overall length is the active length IA plus the bend allowance plus the header
            ' allowance; the height is the face height plus the two frame heights.
            ARI.CoilFTA = ARI.IA + ARI.QuotaCurve + ARI.QuotaD
            ARI.CoilFTB = ARI.EffectiveFaceHi + ARI.AltTelaioSup + ARI.AltTelaioInf

        End If


    End Sub


    ''' <summary>
    ''' Header sizing for the fluid 4 case that DimensCalc sends here when T1 is not below TE. One
    ''' circuit, or at least as many gas headers as circuits, uses the tube diameter with fixed
    ''' quotas and weight, and jDiam is not set on that branch. Otherwise the index comes from power
    ''' per gas header for FreoNum 1, 2, 3 and 6, or from circuits per gas header for the rest.
    ''' QuotaG then grows stepwise with circuits per header.
    ''' </summary>
    Public Shared Sub P60Evap(ByRef ARI As AriType.Aridata)

        '
        ' uso i valori presi dall'estensione* il ramo di destra comprende
        ' anche i valori uguali al tubaggio,ampliando il diametro a monte e a val
        ' suo di due misure,l'estensione prende le misure dal dato previsto in estensione

        ' *TIPG, BRAZ, SUND
        '
        ' MinVal=1/8",1circ,1god,per 1 circ.1 coll a 1/8"
        ' MaxVal=5/8",3circ.3god,e per 2 a 1/4",per 3 acollo a 1/8",per 4 acoll 1/4"
        '

        Dim Z7F As Single
        Dim Z3F As Single

        If (CodErr <> "") Then Exit Sub

        ' For example NC 4 with NCGas 4 takes this branch: DiamAttac is the integer part of the
        ' tube outer diameter.
        If (ARI.NC = 1 Or ARI.NCGas >= ARI.NC) Then
            ARI.DiamAttac = Int(ARI.CoilTubeOutDiam)

            ARI.QuotaD = 65
            ARI.QuotaG = 65

            PesoColl = 0.184
            ARI.Capil.DiamOut = 0
            Z7F = 1

        Else

            If (ARI.FreoNum = 1 Or ARI.FreoNum = 2 Or ARI.FreoNum = 3 Or ARI.FreoNum = 6) Then
                ' Power per gas header in thousands, scaled by refrigerant: Q 30000 over NCGas 2
                ' gives 15, times 1.92 for FreoNum 1 gives 28.8, and times 2.7 more with TE below
                ' -12 gives 77.76. FreoNum 2 keeps the unscaled value.
                Z3F = ARI.ReqPowerKcalh / ARI.NCGas / 1000
                If (ARI.FreoNum = 1) Then
                    Z3F = Z3F * 1.92
                ElseIf (ARI.FreoNum = 3 Or ARI.FreoNum = 6) Then
                    Z3F = Z3F * 1.21
                End If
                If (ARI.TE < -12) Then Z3F = Z3F * 2.7

                Z7F = 1
                ' Steps up while the value reaches or passes the entry (>=), so a value equal to
                ' an entry moves to the next size. Passing the seventh entry sets CodErr and
                ' returns.
                Do While Z3F >= fng(Z7F, "21 38 60 124290460880", 3)
                    If Z7F = 7 Then

                        CodErr = "Troppa potenza"
                        Exit Sub
                    End If
                    Z7F = Z7F + 1
                Loop
                ARI.jDiam = Z7F
            Else


                '*********************** CALCOLA COLLETTORE in rapporto al numero circuiti
                Z3F = ARI.NC / ARI.NCGas
                ' Circuits per header rounded by adding 1 to a fractional quotient: 24/2 stays 12,
                ' while 25/2 = 12.5 becomes 13.5. The ladders then compare with a strict >, and
                ' running past the seventh entry warns 072 and returns without setting CodErr.
                If (Int(Z3F) = (ARI.NC / ARI.NCGas)) Then

                Else
                    Z3F = Z3F + 1
                End If

                Z7F = 1
                If (ARI.Geometria = 3) Then ' A FACCIATA
                    Do While Z3F > fng(Z7F, "  5 11 24 41 70100168", 3)
                        If (Z7F = 7) Then
                            '

                            If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                                ARI.ErCode = "072"

                                ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                            End If
                            '
                            Exit Sub
                        End If

                        Z7F = Z7F + 1
                    Loop
                Else
                    Do While Z3F > fng(Z7F, "  3  6 13 22 38 54 90", 3)
                        If (Z7F = 7) Then
                            '
                            If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                                ARI.ErCode = "072"

                                ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                            End If

                            '
                            Exit Sub
                        End If

                        Z7F = Z7F + 1
                    Loop
                End If

                ARI.jDiam = Z7F
            End If

            If (CodErr <> "") Then Exit Sub
            ' The tables start with a placeholder field, so index n reads field n+1.
            Z7F = Z7F + 1
            If (ARI.TubMat > 4) Then

                '  ********************* INGOMBRI ***************
                ARI.DiamAttac = fng(Z7F, "***27 33 42 60 76 89 114", 3)
                ARI.QuotaD = fng(Z7F, "***95 100110125140155180", 3)
            Else
                ARI.DiamAttac = fng(Z7F, "***28 36 42 54 76 89 108", 3)
                ARI.QuotaD = fng(Z7F, "***95 100110120140155180", 3)
            End If


            ' QuotaG is QuotaD plus 50, 70, 90 or 120 for at most 15, up to 21, up to 30 and above
            ' 30 circuits per header; 25/2 = 12.5 takes +50.
            If (ARI.NC / ARI.NCGas <= 15) Then
                ARI.QuotaG = ARI.QuotaD + 50
            ElseIf (ARI.NC / ARI.NCGas > 15 And ARI.NC / ARI.NCGas <= 21) Then
                ARI.QuotaG = ARI.QuotaD + 70
            ElseIf (ARI.NC / ARI.NCGas > 21 And ARI.NC / ARI.NCGas <= 30) Then
                ARI.QuotaG = ARI.QuotaD + 90
            ElseIf (ARI.NC / ARI.NCGas > 30) Then
                ARI.QuotaG = ARI.QuotaD + 120
            End If

            PesoColl = fng(Z7F, "*****.75  .95  1.14 3.24 5.06 7.3  11.84", 5)

        End If

        ' TubMat above 4 adds 45 to QuotaG and 25 to QuotaD (QuotaD becomes 80 for a single
        ' circuit), on both branches above.
        If (ARI.TubMat > 4) Then
            ARI.QuotaG = ARI.QuotaG + 45
            ARI.QuotaD = ARI.QuotaD + 25
            If (ARI.NC = 1) Then ARI.QuotaD = 80 ' ATTACCO PER 1 CIRC
            ARI.QuotaCurve = 80

        End If

        ARI.InletConnection = "      "
        ' Str gives a leading space for positive numbers: DiamAttac 28 becomes " 28", padded, cut
        ' to five characters and prefixed with a space, six in all. The inlet stays blank unless
        ' there is one circuit.
        ARI.OutConnection = " " & Left(Str(ARI.DiamAttac) & "  ", 5)

        If (ARI.NC = 1) Then ARI.InletConnection = ARI.OutConnection

        ' The overall length uses QuotaG here instead of QuotaD.
        ARI.CoilFTA = ARI.IA + ARI.QuotaCurve + ARI.QuotaG
        ARI.CoilFTB = ARI.EffectiveFaceHi + ARI.AltTelaioSup + ARI.AltTelaioInf

    End Sub


    ''' <summary>
    ''' Header pair for the fluid 4 case with T1 below TE: inlet and outlet diameters, QuotaD and
    ''' both weights from one index. A single circuit, or NCGas at least NC, uses the tube diameter
    ''' for both with fixed weights. Otherwise CollByPower or CollByCirc sets jDiam, and Z = jDiam +
    ''' 1 skips the placeholder field of the tables.
    ''' </summary>
    Public Shared Sub P60Cond(ByRef ARI As AriType.Aridata)

        ' MinVal=1/4",1circ,1/2,per 1 circ.1 coll a 1/4"
        ' MaxVal=1 1/4",3circ.per 2 a 5/8"

        If (CodErr <> "") Then Exit Sub

        If (ARI.NC = 1 Or ARI.NCGas >= ARI.NC) Then

            ARI.DiamAttac = Int(ARI.CoilTubeOutDiam)
            ARI.DiamAttacUsc = ARI.DiamAttac
            ARI.QuotaD = 65
            PesoColl = 0.184

            PesoCollUsc = PesoColl
            Z = 1
        Else
            ' Refrigerants 1, 2, 3 and 6 are sized by power, the rest by circuits per gas header.
            If (ARI.FreoNum = 1 Or ARI.FreoNum = 2 Or ARI.FreoNum = 3 Or ARI.FreoNum = 6) Then
                Call CollByPower(ARI)
            Else
                Call CollByCirc(ARI)
            End If

            ' A power overflow in CollByPower sets CodErr and ends here.
            If (CodErr <> "") Then Exit Sub

            Z = ARI.jDiam + 1

            ARI.DiamAttac = fng((Z), "***22 22 28 36 42 54 76 89 114", 3)
            ARI.DiamAttacUsc = fng((Z), "***16 16 22 22 28 36 54 54 76 ", 3)
            ARI.QuotaD = fng((Z), "***95.95.95.100110120140155180", 3)
            PesoColl = fng((Z), "****.59 .59 .75 .95 1.143.245.067.3 11.8", 4)
            PesoCollUsc = fng((Z), "****.42 .42 .59 .59 .75 .95 3.243.245.06", 4)

        End If

        If (ARI.TubMat > 4) Then
            ARI.QuotaD = ARI.QuotaD + 25
            If (ARI.NC = 1) Then ARI.QuotaD = 80
            ARI.QuotaCurve = 80
        End If
        ' The inlet name is cut to five characters after the leading space; the outlet name keeps
        ' the full Str text plus two trailing spaces.
        ARI.InletConnection = " " & Left(Str(ARI.DiamAttac) & "  ", 5)
        ARI.OutConnection = " " & Str(ARI.DiamAttacUsc) & "  "
        ARI.CoilFTA = ARI.IA + ARI.QuotaCurve + ARI.QuotaD
        ARI.CoilFTB = ARI.EffectiveFaceHi + ARI.AltTelaioSup + ARI.AltTelaioInf

    End Sub

    ''' <summary>
    ''' Power per gas header in thousands, times 1.77 for FreoNum 1 and times 1.21 for 3 and 6,
    ''' stepped up with &gt;= through nine entries; passing the ninth sets CodErr. Q 20000, NCGas 2
    ''' and FreoNum 1 give 10 × 1.77 = 17.7. The working value lives in the shared AriType.Z7.
    ''' </summary>
    Public Shared Sub CollByPower(ByRef ARI As AriType.Aridata)
        Dim Z4 As Integer


        ' Values above 3 other than 6 set CodErr; the caller in this class passes only 1, 2, 3 or
        ' 6.
        If (ARI.FreoNum <> 6) Then
            If (ARI.FreoNum > 3) Then
                CodErr = "refrigerante non previsto"
                Exit Sub
            End If
        End If

        AriType.Z7 = ARI.ReqPowerKcalh / ARI.NCGas / 1000
        If (ARI.FreoNum = 1) Then ' freo 22
            AriType.Z7 = AriType.Z7 * 1.77
        ElseIf (ARI.FreoNum = 3 Or ARI.FreoNum = 6) Then ' 134 e genetron
            AriType.Z7 = AriType.Z7 * 1.21
        End If

        Z4 = 1
        Do While AriType.Z7 >= fng(Z4, "7  13 27 47 74 169369600999", 3)
            If (Z4 = 9) Then
                '
                CodErr = "Troppa potenza"
                Exit Sub
            End If
            Z4 = Z4 + 1
        Loop

        ARI.jDiam = Z4

    End Sub

    ''' <summary>
    ''' Circuits per gas header are rounded as in P60Evap, with 1 added to a fractional quotient,
    ''' then stepped up with a strict &gt; through nine entries; Geometria 3 has its own ladder. An
    ''' overflow warns 072 and returns without setting jDiam.
    ''' </summary>
    Public Shared Sub CollByCirc(ByRef ARI As AriType.Aridata)
        Dim Z4 As Integer

        AriType.Z7 = ARI.NC / ARI.NCGas
        If (Int(AriType.Z7) = (ARI.NC / ARI.NCGas)) Then
        Else
            AriType.Z7 = AriType.Z7 + 1
        End If

        Z4 = 1
        If (ARI.Geometria = 3) Then ' A FACCIATA
            Do While AriType.Z7 > fng(Z4, "  2  3  5 11 24 41 70100168", 3)
                If (Z4 = 9) Then
                    '
                    If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                        ARI.ErCode = "072"

                        ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                    End If
                    '
                    Exit Sub
                End If

                Z4 = Z4 + 1
            Loop
        Else
            Do While AriType.Z7 > fng(Z4, "  1  2  3  6 13 22 38 54 90", 3)
                If (Z4 = 9) Then
                    '
                    If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                        ARI.ErCode = "072"

                        ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                    End If
                    '
                    Exit Sub
                End If

                Z4 = Z4 + 1
            Loop
        End If
        ARI.jDiam = Z4

    End Sub

    ''' <summary>
    ''' Steam header sizing added on top of the water sizing. It checks tube material and row count,
    ''' picks an index by circuits, and reads the outlet diameter and the E, F and D quotas by row
    ''' count. It then sets the frame depth and the overall sizes through PosizVap14. The
    ''' frame-depth test reads DiamAttac as P60Acqua left it.
    ''' </summary>
    Public Shared Sub P60Vapore(ByRef ARI As AriType.Aridata)

        Dim Z4 As Integer
        Dim Z5 As Single

        If (CodErr <> "") Then Exit Sub

        ' PER VAPORE FERRO INOX NON VALE IL DESPLAN SI RICALCA DAL VERTIC

        If (Trim(ARI.REGISTRATION.Cliente) = "STA" And ARI.TubMat = 1) Then

        ElseIf (ARI.TubMat < 5) Then
            ' Client STA with TubMat 1 is let through; any other TubMat below 5 sets CodErr and
            ' error 027.
            CodErr = "Vapore con Cu o Cuni"

            If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                ARI.ErCode = "027"

                ARI.ErMesg = "ATTENTION : STEAM FLUID -  copper tubes material not suitable -  PLEASE CHECK INPUT DATA "
            End If
            '
            Exit Sub
        End If

        ' More than three rows sets CodErr without an ErCode.
        If (ARI.NR > 3) Then
            CodErr = "MaxVal Š 3 ranghi"
            Exit Sub
        End If

        ' Same circuit ladders as the water branch for geometries other than 3, but without the
        ' power filter; CircEDOk is set the same way as there.
        For Z4 = 1 To 9
            If ARI.HeaderSizeIdx = 1 And ARI.FluidoInt <> 3 Then
                If ARI.NC <= fng(Z4, "  1  2  5  7 12 19 30 50", 3) Then Exit For
            Else
                If ARI.NC <= fng(Z4, "  1  3  6 13 22 38 54 90140", 3) Then Exit For
            End If
            If (Z4 = 9) Then
                If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                    ARI.ErCode = "072"

                    ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                End If
                '
                Exit Sub
            End If

            ARI.CircEDOk = -1
        Next

        ' One and two rows read the E, F and D quotas by index; three or more use a fixed 205 for
        ' E and D, with only QuotaF from a table.
        ARI.DiamAttacUsc = fng(Z4, "17 33 33 42 48 60 76 89 ", 3)
        If (ARI.NR = 1) Then
            ARI.QuotaE = fng(Z4, "065125125135140150165180", 3)
            ARI.QuotaF = fng(Z4, "00 05 05 15 20 30 45 60 ", 3)
            ARI.QuotaD = fng(Z4, "065125135140150165180205", 3)
        ElseIf (ARI.NR = 2) Then
            ARI.QuotaE = fng(Z4, "065150150150150150165180", 3)
            ARI.QuotaF = fng(Z4, "00 15 15 25 30 30 45 60 ", 3)
            ARI.QuotaD = fng(Z4, "065150150150150165180205", 3)
        Else
            ARI.QuotaE = 205
            ARI.QuotaF = fng(Z4, "00 15 15 25 30 40 55 70 ", 3)
            ARI.QuotaD = 205
        End If
        PesoCollUsc = fng(Z4, "1.12.12.12.73.34.26.06.7", 3)

        ' Frame depth is 100, or 130 for DiamAttac of 89 and above or for three rows.
        ARI.FrameDepth = 100
        If (ARI.DiamAttac >= 89) Then ARI.FrameDepth = 130
        If (ARI.NR = 3) Then ARI.FrameDepth = 130
        If (ARI.PosizVap = 1) Then ' VERTICALE
            ' Vertical position: the depth must exceed Z5 + 10, where Z5 = 0.02*IA + QuotaF + 50.
            ' IA 2000 and QuotaF 15 give Z5 105; depth 100 is not above 105, so it steps by 30 to
            ' 130, the first value above 115. A depth already above Z5 but by less than 10 gets a
            ' single +30.
            Z5 = 0.02 * ARI.IA + (ARI.QuotaF + 40 + 10)
            If (ARI.FrameDepth > Z5) Then
                If (ARI.FrameDepth - Z5 < 10) Then ARI.FrameDepth = ARI.FrameDepth + 30
            Else
                GoTo L9819
' L9818 and L9819 form a loop that adds 30 until the depth exceeds Z5 + 10.
L9818:
                ARI.FrameDepth = ARI.FrameDepth + 30
L9819:
                If (Not (ARI.FrameDepth > (Z5 + 10))) Then GoTo L9818
            End If
        End If

        '
        ' Se ferro per fp e' piu' basso quotaD - 25 se lato manipolazione per collettori a fp
        '
        If (ARI.TubMat < 5) Then
            ' A TubMat below 5 reaches here only through the STA TubMat 1 exception above; for
            ' user 3STC or client STA, both the D and E quotas drop by 25.
            If (Trim(ARI.REGISTRATION.User) = "3STC" Or RTrim(ARI.REGISTRATION.Cliente) = "STA") Then
                ARI.QuotaD = ARI.QuotaD - 25
                ARI.QuotaE = ARI.QuotaE - 25
            End If
        End If

        ' The bend allowance PosizVap14 uses is QuotaE.
        ARI.QuotaCurve = ARI.QuotaE

        Call PosizVap14(ARI)

    End Sub


    ''' <summary>
    ''' Estimated weight: tubes, frame sheet, fins, bends and headers summed into CoilWeight, with
    ''' PesoPacco taking tubes, fins and bends. Only Geometria 1 to 3 and 10 keep the total; any
    ''' other value ends with CoilWeight 0 while PesoPacco keeps its value.
    ''' </summary>
    Public Shared Sub CalcoloPesi(ByRef ARI As AriType.Aridata)
        '
        ' problema con i tubi inox in quanto c' e' una abbassamento del modulo
        ' di yong nei pressi della temperatura di 500 Š
        ' nel calcolo della resistenza meccanica interviene un form che ne
        ' definisce la  resistenza in rapporto alla pressione occorrente.

        If (CodErr <> "") Then Exit Sub

        ' Tubo independente da valore di ArI.FinCod.Thicknes
        If (ARI.TubMat = 9) Then
            ' Density factor by tube material: 2.74 for TubMat 9, 7.9 above 4, 8.9 otherwise.
            AriType.Z9 = 2.74
        ElseIf (ARI.TubMat > 4) Then
            AriType.Z9 = 7.9
        Else
            AriType.Z9 = 8.9
        End If
        ' Mass per metre is 3.14·(OD - t)/1000·factor·t: OD 16, t 0.5 and 8.9 give
        ' 0.0155·3.14·8.9·0.5 ≈ 0.217.
        AriType.Z9 = ((ARI.CoilTubeOutDiam - ARI.TubThick) / 1000) * 3.14 * AriType.Z9 * ARI.TubThick ' Peso al metro
        ' Total tube length in metres is (IA + 50)·1.025·NR·NT/1000: IA 1000, NR 4 and NT 20 give
        ' 86.1 m, about 18.7 with the figure above.
        AriType.Z9 = ((ARI.IA + 50) * 1.025 * ARI.NR * ARI.NT / 1000) * AriType.Z9

        ' Frame sheet: (FrameDepth + 93) wide around a perimeter of 2·(face + 80 + IA), converted
        ' to m² and times 12. FrameDepth 130, face 600 and IA 1000 give 223·3360/1e6·12 ≈ 8.99.
        AriType.Z8 = ARI.FrameDepth + 80 + 25 - 12
        AriType.Z8 = (ARI.EffectiveFaceHi + 80 + ARI.IA) * 2 * AriType.Z8 / 1000000 * 12

        ARI.CoilWeight = AriType.Z8 + AriType.Z9
        ARI.PesoPacco = AriType.Z9

        ' In base al diametro effettivo
        ' foglio di alluminio LLC Sheet material thickness from 0.009 to 0.012 in
        '
        If (ARI.PA >= 1) Then
            ' Fin thickness comes from a 4-character field picked by Mid at FinCod.MATER*4-3, so
            ' MATER 3 reads characters 9 to 12. The whole fin term is skipped when PA is below 1.
            AriType.Z8 = Val(Mid("9.0 24.324.39.9 9.0 25.925.925.925.9", ARI.FinCod.MATER * 4 - 3, 4)) / 1000
            ' The fin term is IA/PA·NT/12·NR·thickness, scaled by YF over 0.15 for MATER 1 and 4,
            ' or over 0.12 for MATER 2 and 3; other MATER values keep the raw term. Geometry
            ' factors follow: half for 2 and 3, times 1.7 for 4 and 8, divided by 1.236 for 10.
            AriType.Z9 = (ARI.IA / ARI.PA * ARI.NT / 12 * ARI.NR * AriType.Z8)
            If ARI.FinCod.MATER = 1 Or ARI.FinCod.MATER = 4 Then
                AriType.Z9 = AriType.Z9 / 0.15 * ARI.YF
            ElseIf ARI.FinCod.MATER <= 3 Then
                AriType.Z9 = AriType.Z9 / 0.12 * ARI.YF
            End If
            ' sfasate per time extrusion
            If (ARI.Geometria = 2 Or ARI.Geometria = 3) Then AriType.Z9 = AriType.Z9 / 2
            ' uniti per time extrusion
            If (ARI.Geometria = 4 Or ARI.Geometria = 8) Then AriType.Z9 = AriType.Z9 * 1.7
            ' impacchettate
            If (ARI.Geometria = 10) Then AriType.Z9 = AriType.Z9 / 1.236

            ARI.CoilWeight = ARI.CoilWeight + AriType.Z9
            ARI.PesoPacco = ARI.PesoPacco + AriType.Z9
        End If


        ' Bends weigh 0.02 per tube position over NR + 1 rows: NR 4 and NT 20 give 2.
        AriType.Z9 = ((ARI.NR + 1) * ARI.NT) * 0.02
        ARI.CoilWeight = ARI.CoilWeight + AriType.Z9
        ARI.PesoPacco = ARI.PesoPacco + AriType.Z9

        ' Peso metallo collettori
        If (ARI.TubMat = 9) Then
            ' TubMat 9 halves both header weights before they are added.
            PesoColl = PesoColl / 2
            PesoCollUsc = PesoCollUsc / 2
        End If

        ' Header weight is the length QuotB + 150 times the sum of the two header weight factors,
        ' divided by 1000.
        ARI.CoilWeight = ARI.CoilWeight + (ARI.QuotB + 150) * (PesoColl + PesoCollUsc) / 1000 ' kg
        AriType.Z9 = (ARI.QuotB + 150) * (PesoColl + PesoCollUsc) / 1000

        If (ARI.Geometria <= 3) Then

        ElseIf (ARI.Geometria = 10) Then

        Else
            ARI.CoilWeight = 0 ' VALOREMEZZO ESPEDIENTE IN ATTESA DI VALORE MEDIO CALCOLATO SULA BASE DI PREJET GEOMETRIA
        End If

    End Sub


    ''' <summary>
    ''' Internal volume in litres: NR·NT tube lengths of IA + 100 at the inner diameter, plus the
    ''' header volume chosen by the shared idx, in mm³ divided by 1e6. The caller must set idx right
    ''' before the call.
    ''' </summary>
    Public Shared Sub CalcVolint(ByRef ARI As AriType.Aridata)
        Dim VOLINT1, VOLINT2 As Single

        ' Header volume is 0.785·d² over a length of face height + 100: d 42 and face 600 give
        ' 1385·700 ≈ 969,000 mm³, about 0.97 l.
        VOLINT1 = (ARI.DiamAttac ^ 2) * 0.785 * (ARI.EffectiveFaceHi + 100)
        VOLINT2 = (ARI.DiamAttacUsc ^ 2) * 0.785 * (ARI.EffectiveFaceHi + 100)

        ' NR 4, NT 20, IA 1000 and inner diameter 15 give 80·1100·176.6 ≈ 15.5 million mm³, or
        ' 15.5 l.
        ARI.Volint = ARI.NR * ARI.NT * (ARI.IA + 100) * (ARI.CoilTubeDiamIn ^ 2) * 0.785

        ' An idx other than 1, 2 or 3 adds no header volume.
        If idx = 1 Then
            ARI.Volint = ARI.Volint + (2 * VOLINT1) ' COLLETTORE 2
        ElseIf idx = 2 Then
            ARI.Volint = ARI.Volint + (VOLINT1) + (VOLINT2) ' COLLETTORE 2 e 3
        ElseIf idx = 3 Then
            ARI.Volint = ARI.Volint + (VOLINT1) ' COLLETTORE 2
        End If

        ARI.Volint = ARI.Volint / 1000000

    End Sub

    ''' <summary>
    ''' Sets the overall sizes and frame heights for steam header positions 1 to 4; any other
    ''' position leaves everything unchanged. QuotaH is 40 plus 2% of IA, truncated, so IA 2000
    ''' gives 80.
    ''' </summary>
    Public Shared Sub PosizVap14(ByRef ARI As AriType.Aridata)

        If (ARI.PosizVap = 1) Then '   * VERTICALE
            ' Vertical: A = IA + QuotaD + QuotaCurve and B = face + QuotaF + QuotaH + 50; the
            ' borders become QuotaH on top and QuotaF + 50 below.
            ARI.CoilFTA = ARI.IA + ARI.QuotaD + ARI.QuotaCurve '    *ingI
            ARI.QuotaH = Fix(40 + 0.02 * ARI.IA) '     QUOTA SOSPENSIONE
            ARI.CoilFTB = ARI.EffectiveFaceHi + ARI.QuotaF + ARI.QuotaH + 40 + 10 '   ingH
            ARI.BordoSup = Int(ARI.QuotaH) : ARI.BordoInf = Int(ARI.QuotaF + 40 + 10)
            ARI.AltTelaioSup = ARI.BordoSup : ARI.AltTelaioInf = ARI.BordoInf

        ElseIf (ARI.PosizVap = 2) Then  ' ORIZZONTALE
            ' Horizontal: QuotaF is forced to 0 and the bottom border is 40.
            ARI.CoilFTA = ARI.IA + ARI.QuotaD + ARI.QuotaCurve '     *ingI
            ARI.QuotaH = Fix(40 + 0.02 * ARI.IA) '      QUOTA SOSPENSIONE
            ARI.CoilFTB = ARI.EffectiveFaceHi + ARI.QuotaH + 40  '     *ingH
            ARI.QuotaF = 0
            ARI.BordoSup = Int(ARI.QuotaH) : ARI.BordoInf = Int(ARI.QuotaF + 40)
            ARI.AltTelaioSup = ARI.BordoSup : ARI.AltTelaioInf = ARI.BordoInf

        ElseIf (ARI.PosizVap = 3) Then '  *** Posiz.Libera 1

            ' In caso di spessore disposizione Telai/C curve rimangono come al Disotto della z
            ARI.CoilFTB = ARI.IA + ARI.QuotaD + ARI.QuotaCurve ' ' ingH
            ' Position 3 swaps the roles: B carries the length and header quotas, and A the face
            ' height plus the existing borders.
            ARI.CoilFTA = ARI.EffectiveFaceHi + ARI.BordoSup + ARI.BordoInf '  *ingI
            ARI.QuotaF = 0
            ARI.AltTelaioSup = ARI.BordoSup : ARI.AltTelaioInf = ARI.BordoInf
        ElseIf (ARI.PosizVap = 4) Then '  *** Posiz.Libera 2
            ' Nel caso di Spessore e collettori a sinistra rimangono come al disoppra della Z
            ARI.CoilFTA = ARI.IA + ARI.QuotaD + ARI.QuotaCurve '  ' *ingI
            ' Position 4 sets FrameDepth by IA bands up to 1000, 2000, 3000 and 4500; IA above
            ' 4500 sets CodErr and returns before CoilFTB is set.
            If ARI.IA <= 1000 Then

                ARI.FrameDepth = 160
            ElseIf ARI.IA <= 2000 Then

                ARI.FrameDepth = 190
            ElseIf ARI.IA <= 3000 Then

                ARI.FrameDepth = 220
            ElseIf ARI.IA <= 4500 Then

                ARI.FrameDepth = 250
            Else

                CodErr = "Non c'e quota S"
                Exit Sub
            End If
            ARI.CoilFTB = ARI.EffectiveFaceHi + 80 + ARI.QuotaF '               INGH=A+QUOTAF+40
        End If

    End Sub


    ''' <summary>
    ''' Frame depth for the header side. Geometria 10 and 3 always use StandardDepth. Other
    ''' geometries read row and jDiam tables when TubMat is above 4 or ExtFrame is set, and use
    ''' StandardDepth otherwise. Geometria 10 with TubMat above 4 may then widen QuotaD, and
    ''' CheckDepthMinFeInox raises the depth to its row minimum.
    ''' </summary>
    Public Shared Sub SpessTelaio(ByRef ARI As AriType.Aridata)
        ' * geom.con facce a collett.sfasati e per  time extr.
        ' Solo per FE
        Dim Z5, Z8 As Single

        If (CodErr <> "") Then Exit Sub
        ' per la geometria a facciata occorre inserire un valore pari alla distanza
        ' tra i tubi in piu' qualcosina ed alla profondita parziale del packaggio
        ' altezza programmabile
        If ARI.Geometria = 10 Or ARI.Geometria = 3 Then

            Call StandardDepth(ARI)

        Else

            If (ARI.TubMat > 4) Then

                Z = ARI.jDiam
                ' More than twice as many circuits as tubes warns 072 and returns before any depth
                ' is set.
                If (ARI.NC > (ARI.NT * 2)) Then
                    If (ARI.ErCode.Trim() = "" And ARI.ErMesg.Trim() = "") Then
                        ARI.ErCode = "072"

                        ARI.ErMesg = "ATTENTION : High number of circuits -  PLEASE CHECK INPUT DATA "
                    End If
                    Exit Sub
                End If

                '        *********************** CALCOLO profondita telaio inox raccordi davanti
                ' *******************   e un solo passo interno

                If ((ARI.NR < 3)) Then
                    ' Depth comes from the row count and the shared Z = jDiam. Eight rows and more
                    ' share one table, and each row beyond 8 then adds 30, less 10 overall, so NR
                    ' 10 adds 50.
                    ARI.FrameDepth = fng(Z, "100100130130160190220280", 3)
                ElseIf ((ARI.NR = 3)) Then
                    ARI.FrameDepth = fng(Z, "130130130160160190220280", 3)
                ElseIf (ARI.NR = 4) Then
                    ARI.FrameDepth = fng(Z, "160160160190190190220280", 3)
                ElseIf (ARI.NR = 5) Then
                    ARI.FrameDepth = fng(Z, "190190190220220250250280", 3)
                ElseIf (ARI.NR = 6) Then
                    ARI.FrameDepth = fng(Z, "220220250250250280280320", 3)
                ElseIf (ARI.NR = 7) Then
                    ARI.FrameDepth = fng(Z, "250250280280280320320350", 3)
                Else
                    ARI.FrameDepth = fng(Z, "320320320320320350350380", 3)
                    If (ARI.NR > 8) Then
                        ARI.FrameDepth = ARI.FrameDepth + ((ARI.NR - 8) * 30) - 10
                    End If
                End If

            Else
                If (ARI.ExtFrame) Then

                    Z = ARI.jDiam
                    ' *********************** CALCOLO profondita telaio raccordi  e imbocco

                    If (ARI.FluidoInt = 4 And ARI.CoilFeedCode <> 2) Then ' 'COND
                        ' HeatOrCool 1 uses ten-entry tables; HeatOrCool 2 uses eight-entry tables
                        ' and then, for two gas headers, replaces the table value by a formula,
                        ' while more than two gas headers set the depth to 0.
                        If ARI.HeatOrCool = 1 Then

                            If ((ARI.NR < 3)) Then
                                ARI.FrameDepth = fng(Z, "100130130130130130160190220280", 3)
                            ElseIf ((ARI.NR = 3)) Then
                                ARI.FrameDepth = fng(Z, "130130130130130160160190190280", 3)
                            ElseIf (ARI.NR = 4) Then
                                ARI.FrameDepth = fng(Z, "160160160160160190190220220280", 3)
                            ElseIf (ARI.NR = 5) Then
                                ARI.FrameDepth = fng(Z, "190190190190190220220250250280", 3)
                            ElseIf (ARI.NR = 6) Then
                                ARI.FrameDepth = fng(Z, "220220220220220250250280280320", 3)
                            ElseIf (ARI.NR = 7) Then
                                ARI.FrameDepth = fng(Z, "250250250250250280280320320350", 3)
                            Else
                                ARI.FrameDepth = fng(Z, "320320320320320320320320350380", 3)
                                If (ARI.NR > 8) Then
                                    ARI.FrameDepth = ARI.FrameDepth + ((ARI.NR - 8) * 30) - 10
                                End If
                            End If

                        ElseIf ARI.HeatOrCool = 2 Then
                            If ((ARI.NR < 3)) Then
                                ARI.FrameDepth = fng(Z, "100130130130160190220280", 3)
                            ElseIf ((ARI.NR = 3)) Then
                                ARI.FrameDepth = fng(Z, "130130130160160190220280", 3)
                            ElseIf (ARI.NR = 4) Then
                                ARI.FrameDepth = fng(Z, "160160160190190220220280", 3)
                            ElseIf (ARI.NR = 5) Then
                                ARI.FrameDepth = fng(Z, "190190190220220250250280", 3)
                            ElseIf (ARI.NR = 6) Then
                                ARI.FrameDepth = fng(Z, "220220220250250280280320", 3)
                            ElseIf (ARI.NR = 7) Then
                                ARI.FrameDepth = fng(Z, "250250250280280320320350", 3)
                            Else
                                ARI.FrameDepth = fng(Z, "320320320320320320350380", 3)
                                If (ARI.NR > 8) Then
                                    ARI.FrameDepth = ARI.FrameDepth + ((ARI.NR - 8) * 30) - 10
                                End If
                            End If

                            If (ARI.NCGas = 2) Then
                                ' Val reads the leading number of OutConnection. An outlet of 16
                                ' with NR 3 gives (51·2 + 60 + 35)/10 = 19.7; Int gives 19, so the
                                ' depth is 190.
                                ARI.FrameDepth = Int(((20 + Val(ARI.OutConnection) + 15) * 2 + ((ARI.NR - 1) * 30) + 35) / 10) * 10
                                ' altro totale ingresso
                            ElseIf (ARI.NCGas > 2) Then
                                ARI.FrameDepth = 0
                            End If
                        End If
                    Else
                        If (ARI.NR < 3) Then
                            ARI.FrameDepth = fng(Z, "100130130160160190220280", 3)
                        ElseIf ((ARI.NR = 3)) Then
                            ARI.FrameDepth = fng(Z, "130130130160160190220280", 3)
                        ElseIf (ARI.NR = 4) Then
                            ARI.FrameDepth = fng(Z, "160160160190190220220280", 3)
                        ElseIf (ARI.NR = 5) Then
                            ARI.FrameDepth = fng(Z, "190190190220220250250280", 3)
                        ElseIf (ARI.NR = 6) Then
                            ARI.FrameDepth = fng(Z, "220220220250250280280320", 3)
                        ElseIf (ARI.NR = 7) Then
                            ARI.FrameDepth = fng(Z, "250250250280280320320350", 3)
                        Else
                            ARI.FrameDepth = fng(Z, "320320320320320320350380", 3)
                            If (ARI.NR > 8) Then
                                ARI.FrameDepth = ARI.FrameDepth + ((ARI.NR - 8) * 30) - 10
                            End If
                        End If
                    End If

                Else
                    ' Without ExtFrame, TubMat up to 4 uses the standard depth rules.
                    Call StandardDepth(ARI)

                End If
            End If

        End If

        If (ARI.Geometria = 10 And ARI.TubMat > 4) Then
            ' geometria quota D non deve essere inferiore a 90 mm.
            If ((ARI.NR = 7 And ARI.NC > (ARI.NT * 1.6)) Or ARI.NC = (ARI.NT * 2) Or ARI.NC > (ARI.NT * 1.55) And ARI.NC < (ARI.NT * 2)) Then
                If (ARI.QuotaD > 0) Then
                    ' Applies for NR 7 with more than 1.6·NT circuits, for exactly 2·NT, or for
                    ' between 1.55·NT and 2·NT, since And binds before Or. Z5 is half the depth
                    ' left after the row pitch 34.64: depth 190 with NR 3 gives 60.36. That rounds
                    ' to Int(69.86/10)·10 = 60, which becomes 70, so QuotaD grows by 10; a Z5 of
                    ' 60 or less also adds 10. QuotaCurve becomes 90.
                    Z5 = (ARI.FrameDepth - ((ARI.NR - 1) * 34.64)) / 2
                    '
                    If (Z5 <= 60) Then
                        ARI.QuotaD = ARI.QuotaD + 10
                    Else
                        Z8 = Int((Z5 + 9.5) / 10) * 10
                        If (Z8 = 60) Then Z8 = 70
                        ARI.QuotaD = ARI.QuotaD + (Z8 - 60)
                    End If
                    ARI.QuotaCurve = 90
                End If
            End If
        End If

        ' modificata sulle doppie serpentine 13/04/2011
        Call CheckDepthMinFeInox(ARI)
    End Sub

    ''' <summary>
    ''' Outer surface per metre of tube: a fin term (a constant over PA) plus a tube term, both per
    ''' geometry, then times NR·NT·IA/1000. Geometria 1, 2, 3 and 10 drop the fin term when PA is 1
    ''' or less; 4 to 8 divide by PA without that test; any other value gives 0.
    ''' </summary>
    Public Shared Sub SuperfCalc(ByRef ARI As AriType.Aridata)

        Dim SupaT As Single
        Dim SUPFIM As Single


        If ARI.Geometria = 1 Then
            SUPFIM = 0.0518364
            If ARI.PA > 1 Then
                SupaT = 3.1723497 / ARI.PA
            Else
                SupaT = 0
            End If
            ARI.Superf = SupaT + SUPFIM

        ElseIf ARI.Geometria = 2 Then
            SUPFIM = 0.0518364
            If ARI.PA > 1 Then
                SupaT = 1.3723497 / ARI.PA
            Else
                SupaT = 0
            End If
            ARI.Superf = SupaT + SUPFIM

        ElseIf ARI.Geometria = 3 Then
            SUPFIM = 0.03989832
            If ARI.PA > 1 Then
                SupaT = 1.3054456680000002 / ARI.PA
            Else
                SupaT = 0
            End If
            ARI.Superf = SupaT + SUPFIM


        ElseIf ARI.Geometria = 4 Then       ' capigliatura
            SUPFIM = 0.06817272
            SupaT = 5.500325988 / ARI.PA
            ARI.Superf = SupaT + SUPFIM

        ElseIf ARI.Geometria = 5 Then
            SUPFIM = 0.05403552
            SupaT = 1.7090304000000005 / ARI.PA
            ARI.Superf = SupaT + SUPFIM

        ElseIf ARI.Geometria = 6 Then
            SUPFIM = 0.06691608
            SupaT = 2.468213748 / ARI.PA
            ARI.Superf = SupaT + SUPFIM

        ElseIf ARI.Geometria = 7 Then
            SUPFIM = 0.06691608
            SupaT = 2.468213748 / ARI.PA
            ARI.Superf = SupaT + SUPFIM

        ElseIf ARI.Geometria = 8 Then   '  capigliatura come geo1 +fin=19 sup=42
            SUPFIM = 0.0518364
            SupaT = 3.1723497 / ARI.PA
            ARI.Superf = SupaT + SUPFIM

        ElseIf ARI.Geometria = 10 Then
            SUPFIM = 0.0518364
            If ARI.PA > 1 Then
                SupaT = 2.3435496999999996 / ARI.PA
            Else
                SupaT = 0
            End If

            ARI.Superf = SupaT + SUPFIM

        Else
            ARI.Superf = 0

        End If
        ' Geometria 1 with PA 2.5: 3.1723497/2.5 + 0.0518364 = 1.3207763; with NR 4, NT 20 and IA
        ' 1000 that is times 80, about 105.66.
        ARI.Superf = ARI.Superf * ARI.NR * ARI.NT * ARI.IA / 1000

    End Sub

    ''' <summary>
    ''' Frame depth from header size and rows. Fluid 4 with feed other than 2 comes first: heating
    ''' with more than one gas header, or cooling with more than two, gives 0, and cooling with
    ''' exactly two uses the OutConnection formula and leaves. Otherwise NR 8 (or NR 7 with
    ''' DiamAttac 114) gives 320 outside Geometria 10 and 3; small headers use NR·30 + 40, and
    ''' larger ones round up to 100 plus a multiple of 30.
    ''' </summary>
    Public Shared Sub StandardDepth(ByRef ARI As AriType.Aridata)
        '
        ' superata geometria dove calcolava profonditao telaio come assiari

        ' Aumento per sgocciolmento condensa collat.
        If (ARI.FluidoInt = 4) And (ARI.CoilFeedCode <> 2) Then
            If ARI.HeatOrCool = 1 Then ' TOP E COLLETTORI A UN LATO 
                If ARI.NCGas > 1 Then
                    ARI.FrameDepth = 0

                    Exit Sub
                End If
            ElseIf (ARI.HeatOrCool = 2) Then
                ' profondita collettore che sporge per larghezza DiamAttacUsc passaggio tubi
                ' modifica DiamAttacUsc per collettori 1"
                If (ARI.NCGas = 2) Then
                    ' collettori standard di uscita diam 16
                    If ARI.Geometria = 10 Then
                        ' Row pitch is 34.64 for Geometria 10, 26 for 3 and 30 otherwise. An
                        ' outlet of 16 with NR 3 at pitch 34.64 gives (102 + 69.28 + 5)/10 = 17.6,
                        ' so the depth is 170.
                        ARI.FrameDepth = Int(((20 + Val(ARI.OutConnection) + 15) * 2 + ((ARI.NR - 1) * 34.64) + 5) / 10) * 10
                        ' check mensole solo overall
                        If ARI.NC / ARI.NCGas > 24 And ARI.NC / ARI.NCGas < 31 Then
                            ' With 25 to 30 circuits per gas header the depth is raised when below
                            ' 2·(35 + outlet) + 200, and with 31 to 36 when below + 250. For
                            ' outlet 16 a depth below 302 becomes Int(30.2)·10 = 300.
                            If ARI.FrameDepth < (Int(20 + Val(ARI.OutConnection) + 15) * 2) + 200 Then
                                ARI.FrameDepth = (Int(((20 + Val(ARI.OutConnection) + 15) * 2 + 200) / 10) * 10)
                            End If
                        ElseIf ARI.NC / ARI.NCGas > 30 And ARI.NC / ARI.NCGas < 37 Then
                            If ARI.FrameDepth < (Int(20 + Val(ARI.OutConnection) + 15) * 2) + 250 Then
                                ARI.FrameDepth = (Int(((20 + Val(ARI.OutConnection) + 15) * 2 + 250) / 10) * 10)
                            End If
                        End If

                    ElseIf (ARI.Geometria = 3) Then
                        ' profondita collettore che sporge per larghezza
                        'a facciata
                        ARI.FrameDepth = Int(((20 + Val(ARI.OutConnection) + 15) * 2 + ((ARI.NR - 1) * 26) + 5) / 10) * 10
                        ' check mensole solo overall
                        If ARI.NC / ARI.NCGas > 24 And ARI.NC / ARI.NCGas < 31 Then
                            If ARI.FrameDepth < (Int(20 + Val(ARI.OutConnection) + 15) * 2) + 200 Then
                                ARI.FrameDepth = (Int(((20 + Val(ARI.OutConnection) + 15) * 2 + 200) / 10) * 10)
                            End If
                        ElseIf ARI.NC / ARI.NCGas > 30 And ARI.NC / ARI.NCGas < 37 Then
                            If ARI.FrameDepth < (Int(20 + Val(ARI.OutConnection) + 15) * 2) + 250 Then
                                ARI.FrameDepth = (Int(((20 + Val(ARI.OutConnection) + 15) * 2 + 250) / 10) * 10)
                            End If
                        End If

                    Else
                        ARI.FrameDepth = Int(((20 + Val(ARI.OutConnection) + 15) * 2 + ((ARI.NR - 1) * 30) + 5) / 10) * 10
                        ' check mensole solo overall
                        If ARI.NC / ARI.NCGas > 24 And ARI.NC / ARI.NCGas < 31 Then
                            If ARI.FrameDepth < (Int(20 + Val(ARI.OutConnection) + 15) * 2) + 200 Then
                                ARI.FrameDepth = (Int(((20 + Val(ARI.OutConnection) + 15) * 2 + 200) / 10) * 10)
                            End If
                        ElseIf ARI.NC / ARI.NCGas > 30 And ARI.NC / ARI.NCGas < 37 Then
                            If ARI.FrameDepth < (Int(20 + Val(ARI.OutConnection) + 15) * 2) + 250 Then
                                ARI.FrameDepth = (Int(((20 + Val(ARI.OutConnection) + 15) * 2 + 250) / 10) * 10)
                            End If
                        End If

                    End If
                    Exit Sub
                Else
                    If ARI.NCGas > 2 Then
                        ARI.FrameDepth = 0

                        Exit Sub
                    End If

                End If
            End If
        End If

        If Not (ARI.Geometria = 10 Or ARI.Geometria = 3) Then
            ' Applies only outside Geometria 10 and 3; those reach the rules below only from the
            ' non-fluid-4 or single-gas-header paths.
            If ARI.NR = 8 Or (ARI.NR = 7 And ARI.DiamAttac = 114) Then
                ARI.FrameDepth = 320
                Exit Sub
            End If
        End If

        'E' OK sino al 42 basta l'interasse dei rami per stare nei 110/115
        If ARI.DiamAttac <= 42 And ARI.Geometria <> 10 And ARI.Geometria <> 3 Then
            ' DiamAttac up to 42 gives NR·30 + 40 with a floor of 100: NR 2 gives 100, NR 4 gives
            ' 160.
            ARI.FrameDepth = (ARI.NR * 30) + 40
            If ARI.FrameDepth < 100 Then ARI.FrameDepth = 100
        Else ' oltre il 42 sara'  nelle 135/145
            ' Larger headers: depth is the rows times the pitch plus DiamAttac. The pitch is 30,
            ' except Geometria 10 (34.64, DiamAttac counted as at least 66.64) and Geometria 3
            ' (26, at least 52). Z8 is twice DiamAttac, and J is a shared variable.
            Z8 = ARI.DiamAttac * 2
            ARI.FrameDepth = ((ARI.NR - 1) * 30) + ARI.DiamAttac

            If ARI.Geometria = 10 Then
                J = ARI.DiamAttac
                If J < 66.64 Then J = 66.64
                ARI.FrameDepth = ((ARI.NR - 1) * 34.64) + J
            ElseIf ARI.Geometria = 3 Then
                J = ARI.DiamAttac
                If J < 52 Then J = 52
                ARI.FrameDepth = ((ARI.NR - 1) * 26) + J
            End If

            ' When twice DiamAttac fits within the depth, the depth moves up to the next 100 + 30k
            ' strictly above it: DiamAttac 60 and NR 4 give 150, (150 - 100)/30 = 1.67, Fix(2.67)
            ' = 2, so 160. An exact 130 also moves up to 160. A depth under 100 becomes 100.
            If Z8 <= ARI.FrameDepth Then
                If ARI.FrameDepth < 100 Then
                    ARI.FrameDepth = 100

                    Exit Sub
                Else
                    Z8 = (ARI.FrameDepth - 100) / 30
                    ARI.FrameDepth = (Fix(Z8 + 1) * 30) + 100
                End If
            Else
                ' Otherwise twice DiamAttac sets the size: DiamAttac 76 with NR 1 gives Z8 152,
                ' (152 - 100)/30 = 1.73, Fix(2.73) = 2, so the depth is 160. A Z8 under 95 gives
                ' 100.
                If Z8 + 5 < 100 Then
                    ARI.FrameDepth = 100

                    Exit Sub
                Else
                    Z8 = (Z8 - 100) / 30
                    Z8 = Fix(Z8 + 1)
                    If Z8 < 1 Then Z8 = 1
                    ARI.FrameDepth = (Z8 * 30) + 100
                End If
            End If
        End If

        ' Function ED with two gas headers: the minimum is 35 + outlet + 200 for 25 to 30 circuits
        ' per header and + 250 for 31 to 36, without the doubling used above.
        If Trim(ARI.FunctionString) = "ED" Then
            If ARI.NCGas = 2 Then
                ' collettori standard di uscita diam 16
                If ARI.NC / ARI.NCGas > 24 And ARI.NC / ARI.NCGas < 31 Then
                    If ARI.FrameDepth < Int((20 + Val(ARI.OutConnection) + 15)) + 200 Then
                        ARI.FrameDepth = Int(((20 + Val(ARI.OutConnection) + 15) + 200) / 10) * 10
                    End If
                ElseIf ARI.NC / ARI.NCGas > 30 And ARI.NC / ARI.NCGas < 37 Then
                    If ARI.FrameDepth < Int((20 + Val(ARI.OutConnection) + 15)) + 250 Then
                        ARI.FrameDepth = Int(((20 + Val(ARI.OutConnection) + 15) + 250) / 10) * 10
                    End If
                End If
            End If
        End If

        ' A depth of 310, reachable through the 100 + 30k rounding, becomes 320.
        If ARI.FrameDepth = 310 Then ARI.FrameDepth = 320

    End Sub

    ''' <summary>
    ''' For TubMat above 4, raises FrameDepth to the minimum for the row count: (NR - 1)·34.64 + 106
    ''' for Geometria 10, (NR - 1)·30 + 100 for Geometria 1 and 2, and 0 for the others. The minimum
    ''' rounds up to the next of 130, 160, 190, 220, 250, 280 and 320, or to the nearest 10 above
    ''' 320. NR 4 on Geometria 10 gives 209.92, stored as 220. A minimum of 100 or less changes
    ''' nothing.
    ''' </summary>
    Public Shared Sub CheckDepthMinFeInox(ByRef ARI As AriType.Aridata)
        '
        ' Verifica minimum Frame Depth in base al numero ranghi
        '
        If ARI.TubMat > 4 Then
            If ARI.Geometria = 10 Then
                MinFrameDepth = ((ARI.NR - 1) * 34.64) + 106

            ElseIf ARI.Geometria = 1 Or ARI.Geometria = 2 Then
                MinFrameDepth = ((ARI.NR - 1) * 30) + 100
            Else
                MinFrameDepth = 0
            End If
            If MinFrameDepth > ARI.FrameDepth Then

                If MinFrameDepth > 320 Then
                    ' Above 320 the minimum is rounded to the nearest 10: 417.76 gives RR 42 and a
                    ' depth of 420. MinFrameDepth and RR are shared variables.
                    RR = Int(MinFrameDepth / 10 + 0.5)
                    ARI.FrameDepth = RR * 10
                ElseIf MinFrameDepth > 100 And MinFrameDepth <= 130 Then
                    ARI.FrameDepth = 130
                ElseIf MinFrameDepth > 130 And MinFrameDepth <= 160 Then
                    ARI.FrameDepth = 160
                ElseIf MinFrameDepth > 160 And MinFrameDepth <= 190 Then
                    ARI.FrameDepth = 190
                ElseIf MinFrameDepth > 190 And MinFrameDepth <= 220 Then
                    ARI.FrameDepth = 220
                ElseIf MinFrameDepth > 220 And MinFrameDepth <= 250 Then
                    ARI.FrameDepth = 250
                ElseIf MinFrameDepth > 250 And MinFrameDepth <= 280 Then
                    ARI.FrameDepth = 280
                ElseIf MinFrameDepth > 280 And MinFrameDepth <= 320 Then
                    ARI.FrameDepth = 320
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Centre distances IntX and IntY: IntX from per-row tables indexed by jDiam, IntY from the
    ''' pack height minus the header diameter. Both are zero outside Geometria 1, 2, 3 and 10,
    ''' outside TubMat 1 and 2, above 12 rows, for a single circuit, outside FluidoInt 1, 2 and 7,
    ''' and when jDiam is 0.
    ''' </summary>
    Public Shared Sub InterassiXY(ByRef ARI As AriType.Aridata)

        Dim Q As Single

        If Not (ARI.Geometria = 10 Or ARI.Geometria = 1 Or ARI.Geometria = 2 Or ARI.Geometria = 3) Then
            ARI.IntX = 0
            ARI.IntY = 0
        ElseIf (Not (ARI.TubMat = 1 Or ARI.TubMat = 2)) Then ' IN Fe non ancora inserito
            ARI.IntX = 0
            ARI.IntY = 0
        ElseIf (ARI.NR > 12) Then 'Facciate rette mantengono 12
            ARI.IntX = 0
            ARI.IntY = 0
        ElseIf (ARI.NC = 1) Then
            ARI.IntX = 0
            ARI.IntY = 0
        ElseIf (Not (ARI.FluidoInt = 1 Or ARI.FluidoInt = 2 Or ARI.FluidoInt = 7)) Then
            ARI.IntX = 0
            ARI.IntY = 0
        ElseIf (ARI.jDiam = 0) Then
            ' Se c'e stato errore geometria 34
            ARI.IntX = 0
            ARI.IntY = 0
        Else

            Z = ARI.jDiam
            If (ARI.Geometria = 10) Then
                ' One table per row count, field width 4, indexed by the shared Z = jDiam; row
                ' counts above 12 were excluded above.
                Q = ARI.NR
                If (Q = 1) Then
                    ARI.IntX = fng(Z, "0   44  52  58  70  85  100 125 0   ", 4)
                ElseIf (Q = 2) Then
                    ARI.IntX = fng(Z, "35  44  52  58  70  85  100 125 0   ", 4)
                ElseIf (Q = 3) Then
                    ARI.IntX = fng(Z, "70  70  70  70  70  85  100 125 0   ", 4)
                ElseIf (Q = 4) Then
                    ARI.IntX = fng(Z, "104 104 104 104 104 104 104 125 0   ", 4)
                ElseIf (Q = 5) Then
                    ARI.IntX = fng(Z, "139 139 139 139 139 139 139 138 0   ", 4)
                ElseIf (Q = 6) Then
                    ARI.IntX = fng(Z, "173 173 173 173 173 173 173 173 0   ", 4)
                ElseIf (Q = 7) Then
                    ARI.IntX = fng(Z, "208 208 208 208 208 208 208 208 0   ", 4)
                ElseIf (Q = 8) Then
                    ARI.IntX = fng(Z, "242 242 242 242 242 242 242 242 0   ", 4)
                ElseIf (Q = 9) Then
                    ARI.IntX = fng(Z, "278 278 278 278 278 278 278 278 0   ", 4)
                ElseIf (Q = 10) Then
                    ARI.IntX = fng(Z, "312 312 312 312 312 312 312 312 0   ", 4)
                ElseIf (Q = 11) Then
                    ARI.IntX = fng(Z, "346 346 346 346 346 346 346 346 0   ", 4)
                ElseIf (Q = 12) Then
                    ARI.IntX = fng(Z, "381 381 381 381 381 381 381 381 0   ", 4)
                End If
            ElseIf (ARI.Geometria = 3) Then
                Q = ARI.NR
                If (Q = 1) Then
                    ARI.IntX = fng(Z, "0   35  40  50  58  70  85  100 125 0   ", 4)
                ElseIf (Q = 2) Then
                    ARI.IntX = fng(Z, "30  40  40  50  58  70  85  100 125 0   ", 4)
                ElseIf (Q = 3) Then
                    ARI.IntX = fng(Z, "52  52  52  52  60  70  85  100 125 0   ", 4)
                ElseIf (Q = 4) Then
                    ARI.IntX = fng(Z, "78  78  78  78  78  78  90  100 125 0   ", 4)
                ElseIf (Q = 5) Then
                    ARI.IntX = fng(Z, "104 104 104 104 104 104 104 104 125 0   ", 4)
                ElseIf (Q = 6) Then
                    ARI.IntX = fng(Z, "130 130 130 130 130 130 130 130 130 0   ", 4)
                ElseIf (Q = 7) Then
                    ARI.IntX = fng(Z, "156 156 156 156 156 156 156 156 156 0   ", 4)
                ElseIf (Q = 8) Then
                    ARI.IntX = fng(Z, "182 182 182 182 182 182 182 182 182 0   ", 4)
                ElseIf (Q = 9) Then
                    ARI.IntX = fng(Z, "208 208 208 208 208 208 208 208 208 0   ", 4)
                ElseIf (Q = 10) Then
                    ARI.IntX = fng(Z, "234 234 234 234 234 234 234 234 234 0   ", 4)
                ElseIf (Q = 11) Then
                    ARI.IntX = fng(Z, "260 260 260 260 260 260 260 260 260 0   ", 4)
                ElseIf (Q = 12) Then
                    ARI.IntX = fng(Z, "286 286 286 286 286 286 286 286 286 0   ", 4)
                End If
            Else
                Q = ARI.NR
                If (Q = 1) Then
                    ARI.IntX = fng(Z, "0   40  50  58  70  85  100 125 0   ", 4)
                ElseIf (Q = 2) Then
                    ARI.IntX = fng(Z, "30  40  50  58  70  85  100 125 0   ", 4)
                ElseIf (Q = 3) Then
                    ARI.IntX = fng(Z, "60  60  60  60  70  85  100 125 0   ", 4)
                ElseIf (Q = 4) Then
                    ARI.IntX = fng(Z, "90  90  90  90  90  90  100 125 0   ", 4)
                ElseIf (Q = 5) Then
                    ARI.IntX = fng(Z, "120 120 120 120 120 120 120 125 0   ", 4)
                ElseIf (Q = 6) Then
                    ARI.IntX = fng(Z, "150 150 150 150 150 150 150 150 0   ", 4)
                ElseIf (Q = 7) Then
                    ARI.IntX = fng(Z, "180 180 180 180 180 180 180 180 0   ", 4)
                ElseIf (Q = 8) Then
                    ARI.IntX = fng(Z, "210 210 210 210 210 210 210 180 0   ", 4)
                ElseIf (Q = 9) Then
                    ARI.IntX = fng(Z, "240 240 240 240 240 240 240 240 0   ", 4)
                ElseIf (Q = 10) Then
                    ARI.IntX = fng(Z, "270 270 270 270 270 270 270 270 0   ", 4)
                ElseIf (Q = 11) Then
                    ARI.IntX = fng(Z, "300 300 300 300 300 300 300 300 0   ", 4)
                ElseIf (Q = 12) Then 'A fianco lato aria 12 ranghi
                    ARI.IntX = fng(Z, "330 330 330 330 330 330 330 330 0   ", 4)
                End If

            End If

            ' Da qui per definizione fori n0 per staffe su D > 15 solo con interass Y

            If (ARI.NC = 1) Then
                If (ARI.Geometria = 10) Then
                    If (ARI.NR = 1) Then
                        If (ARI.NT / 2 = Int(ARI.NT / 2)) Then
                            ARI.Psup = 10 : ARI.Pinf = 30
                        Else
                            ARI.Psup = 50 : ARI.Pinf = 30
                        End If
                    ElseIf (ARI.NR = 2) Then
                        ARI.Psup = 10 : ARI.Pinf = 10
                    ElseIf (ARI.NR = 3) Then
                        If (ARI.NT / 2 = Int(ARI.NT / 2)) Then
                            ARI.Psup = 50 : ARI.Pinf = 10
                        Else
                            ARI.Psup = 10 : ARI.Pinf = 10
                        End If
                    Else
                        ARI.Psup = 10 : ARI.Pinf = 10
                    End If

                ElseIf (ARI.Geometria = 1) Then
                    If (ARI.NR = 1) Then
                        If (ARI.NT / 2 = Int(ARI.NT / 2)) Then
                            ARI.Psup = 15 : ARI.Pinf = 45
                        Else
                            ARI.Psup = 75 : ARI.Pinf = 45
                        End If
                    ElseIf (ARI.NR = 2) Then
                        ARI.Psup = 15 : ARI.Pinf = 15
                    ElseIf (ARI.NR = 3) Then
                        If (ARI.NT / 2 = Int(ARI.NT / 2)) Then
                            ARI.Psup = 15 : ARI.Pinf = 15
                        Else
                            ARI.Psup = 75 : ARI.Pinf = 15
                        End If
                    Else
                        ARI.Psup = 15 : ARI.Pinf = 15
                    End If
                ElseIf (ARI.Geometria = 2) Then
                    ARI.Psup = 15 : ARI.Pinf = 15
                ElseIf (ARI.Geometria = 3) Then
                    If (ARI.NR = 1) Then
                        If (ARI.NT / 2 = Int(ARI.NT / 2)) Then
                            ARI.Psup = 7 : ARI.Pinf = 22
                        Else
                            ARI.Psup = 37 : ARI.Pinf = 22
                        End If
                    ElseIf (ARI.NR = 2) Then
                        ARI.Psup = 12 : ARI.Pinf = 12
                    ElseIf (ARI.NR = 3) Then
                        If (ARI.NT / 2 = Int(ARI.NT / 2)) Then
                            ARI.Psup = 37 : ARI.Pinf = 12
                        Else
                            ARI.Psup = 12 : ARI.Pinf = 12
                        End If
                    Else
                        ARI.Psup = 12 : ARI.Pinf = 12
                    End If

                End If
                ARI.IntY = ARI.AltezzaPacco - ARI.Psup - ARI.Pinf

                ' Case B il collettore copre tutte le attaccature
            Else
                ' Multi-circuit coils: no top or bottom allowance, and IntY is AltezzaPacco minus
                ' the header diameter, plus 10 for Geometria 10. AltezzaPacco 600 with DiamCol 42
                ' gives 558.
                ARI.Psup = 0 : ARI.Pinf = 0


                ' The header diameter depends on the header material and is again indexed by Z:
                ' material up to 1 uses one table, and material 2 has separate tables for
                ' Geometria 3 and the others.
                If (ARI.InDataCollMat <= 1) Then
                    DiamCol = fng(Z, "21  33  42  48  60  76  89  114 139 ", 4)
                ElseIf (ARI.InDataCollMat = 2) Then
                    If (ARI.Geometria = 3) Then
                        DiamCol = fng(Z, "22  28  36  42  48  60  76  89  108     ", 4)
                    Else
                        DiamCol = fng(Z, "22  36  42  48  60  76  89  108     ", 4)
                    End If
                End If

                If (ARI.Geometria = 10) Then
                    ARI.IntY = ARI.AltezzaPacco + 10 - DiamCol
                Else
                    ARI.IntY = ARI.AltezzaPacco - DiamCol

                End If
            End If
        End If

    End Sub
End Class
