' Computes air-side performance data for finned and bare tube banks, with every method reading and
' updating one Aridata record passed by reference. DATIFIX scans the text file wgeom.dat for the
' block matching the record's pitch code, fin material and fin spacing. It loads tube geometry and
' base heat-transfer and pressure-drop constants from that block, then applies turbo-fin
' multipliers. FinEffic interpolates a built-in fin-efficiency table in two directions and turns
' the result into the fin resistance RF. AriCoeffs sends unfinned coils to BareTube and finned
' coils to Coefficients, which blends power-law correlations by row count and fin spacing.
Imports TelleRix.AriType
Imports TelleRix.Calc5

''' <summary>
''' This static class contains the methods used to calculate PERFORMANCE OF FINNED TUBE BANKS.
''' </summary>
''' <remarks></remarks>
Public Class Calc4

    ''' <summary>
    ''' THIS SUBROUTINE CALCULATES THE BASE OF THE AIR HEAT TRANSFER COEFFICIENT 
    ''' AND THE PRESSURE DROP IN FINNED TUBES FOR GIVEN GEOMETRIC PARAMETERES.
    ''' THE INFLUENCE OF NR ALSO IS ACCOUNTED FOR
    ''' </summary>
    ''' <param name="ARI">Structure representing the calculation.</param>
    ''' <returns></returns>
    Public Shared Function DATIFIX(ByRef ARI As Aridata)

        ' Local Variables
        Dim I As Integer, SpacF As Single, SpacI As Single, SpacMax As Single, Du As Single
        Dim aldu As Single
        Dim RPAS As String
        Dim STRINGA1 As String, Strin As String, STRINGA2 As String

        ' The result is 0 when the data were loaded and -1 on any early exit: the pitch
        ' restriction below, or reaching the end marker without a match.
        DATIFIX = 0

        With ARI

            ' RPAS is the fin material name that is compared with the material names listed under
            ' each pitch block in the file.
            RPAS = RTrim(.FinMatNam)
            ' The alloy name is mapped to "Al", so both names share the same file entries.
            If RPAS = "AlMg2.5" Then RPAS = "Al"

            ' The empty first branch exempts one client from the check that follows. For every
            ' other client, RDT set together with this pitch code and PA of 4 or more returns -1
            ' before the file is opened.
            If RTrim(.REGISTRATION.Cliente) = "DALDENIA" Then
            ElseIf (.RDT) And (Trim(.PASSO) = "P30-16") And (.PA >= 4) Then

                DATIFIX = -1
                Exit Function
            End If

            ' Closing unit 99 first stops a unit left open by an earlier call from making FileOpen
            ' fail.
            FileClose(99)
            FileOpen(99, "wgeom.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

            STRINGA1 = ""
            Strin = ""

2000:       Input(99, Strin)

            ' The file is read one token at a time. The "fine" token marks the end of the data, so
            ' reaching it before a matching pitch header returns -1.
            If Strin = "fine" Then
                DATIFIX = -1
                Exit Function
            End If

            ' Tokens are skipped until one equals the trimmed pitch code. Each failed comparison
            ' jumps back to read the next token.
            If Not (Strin = Trim(.PASSO)) Then GoTo 2000

2005:       Input(99, STRINGA1)

            ' After the pitch header comes a list of material names. "senza-alette" accepts the
            ' block whatever the material, "*" ends this pitch's list without a match and restarts
            ' the pitch search, and "fine" ends the file.
            If STRINGA1 = "senza-alette" Then GoTo 2010
            If STRINGA1 = "*" Then GoTo 2000
            If STRINGA1 = "fine" Then
                DATIFIX = -1
                Exit Function
            End If

            ' Names other than RPAS are skipped, and the next name is read.
            If Not (STRINGA1 = RPAS) Then GoTo 2005

2010:       Input(99, STRINGA1)
            ' Tokens up to the next "*" are discarded. That marker separates the header from the
            ' numeric data.
            If STRINGA1 <> "*" Then GoTo 2010

            ' Seven numbers follow in fixed order. Du is read only to keep the stream positioned
            ' on the next value.
            Input(99, .NominalDiamIn)
            Input(99, Du)
            Input(99, .TubePitch)
            Input(99, .HalfTubeHeight)
            Input(99, .DpaMinRc)
            Input(99, .DpaVelExpo)
            Input(99, .DpaNrExpo)

            ' These four values come from CoilTubeDiamIn, not from the values just read. For
            ' CoilTubeDiamIn = 1 they give 1.845 heating, 0.0808 bend length, 0.3 collector length
            ' and 2.30625 cooling.
            .WaterDpCosHeating = 1.845 / (.CoilTubeDiamIn ^ 1.2)  ' m. c. a. / circuit in heating applications
            .BendEquLen = 0.052 + 0.0288 * (.CoilTubeDiamIn)      ' meters
            .ColleEquLen = 0.3 * (.CoilTubeDiamIn ^ 1.2)          ' meters
            .WaterDpCosCooling = .WaterDpCosHeating * 1.25  ' m. c. a. / circuit of the cooling coil

3000:       I = 0
            ' Fin-spacing records follow, each starting with a spacing value SpacF. The loop runs
            ' until one record fits PA, or a -1 sends the scan back to the pitch search.
            Do
                Input(99, SpacF)
                ' A record matches when its spacing equals PA. When ExecAriCalc is set, a
                ' difference under 0.26 is also accepted: PA = 2.1 then matches a 2.0 record.
                If (.PA = SpacF) Or ((.ExecAriCalc) And (Math.Abs(.PA - SpacF) < 0.26)) Then
                    Input(99, .HFA)
                    Input(99, .HFB)
                    Input(99, .DpaBaseCost)
                    Exit Do
                ElseIf SpacF = -1 Then
                    ' A -1 spacing ends this block's list. The scan goes back to looking for
                    ' another header equal to the pitch code, so a later block can still supply
                    ' the spacing; if none does, "fine" returns -1.
                    GoTo 2000
                ElseIf SpacF < 0 Then

                    ' Any other negative spacing marks a range record. It holds a lower and an
                    ' upper spacing, then the three coefficients, and all five values are consumed
                    ' whether or not PA falls in the range.
                    Input(99, SpacI)
                    Input(99, SpacMax)
                    Input(99, .HFA)
                    Input(99, .HFB)
                    Input(99, .DpaBaseCost)

                    ' If PA lies outside the range, the loop moves on to the next record.
                    If (.PA >= SpacI) And (.PA <= SpacMax) Then
                        ' -SpacF is a reference spacing. HFA and DpaBaseCost are scaled by its
                        ' ratio to PA, while HFB is left as read. Example: SpacF = -2.5 and PA = 2
                        ' give aldu = 1.25, so both values rise by 25%.
                        aldu = -SpacF / .PA
                        SpacF = .PA

                        .HFA = .HFA * aldu

                        .DpaBaseCost = .DpaBaseCost * aldu

                        Exit Do
                    End If

                Else
                    ' For a positive spacing that does not match, its three values are read and
                    ' discarded so the next read lands on the following record.
                    Input(99, STRINGA2)
                    Input(99, STRINGA2)
                    Input(99, STRINGA2)
                End If
            Loop

            ' Turbo fins raise both HFA and DpaBaseCost, and the factors depend on Geometria.
            ' Geometria 3 also picks a factor pair from whether T1 is below TE. Other Geometria
            ' values get no adjustment.
            If (.IsTurboFin) Then
                If (.Geometria = 1) Then
                    .HFA = .HFA * 1.25
                    .DpaBaseCost = .DpaBaseCost * 1.55
                ElseIf (.Geometria = 3) Then
                    If (.T1 < .TE) Then   'refrigerating application
                        .HFA = .HFA * 1.25
                        .DpaBaseCost = .DpaBaseCost * 1.2
                    Else                  'dehumidifying application 
                        .HFA = .HFA * 1.13
                        .DpaBaseCost = .DpaBaseCost * 1.33
                    End If
                End If
            End If
            '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

        End With

        Exit Function

    End Function

    ''' <summary>
    ''' THIS SUBROUTINE CALCULATES FIN EFFICIENCY USING INTERPOLATION.
    ''' CONSTANTS OF THE NOMOGRAMM ARE INPUT AS DATA
    ''' </summary>
    ''' <param name="ARI">Structure representing the calculation.</param>
    ''' <remarks></remarks>
    Public Shared Sub FinEffic(ByRef ARI As Aridata)
        'This structure was used as a workaround suggested in the declaration of private
        'variables in VBA (local variables in other languages).
        Dim InterpV As InterpolData 'Structure instance.

        Dim I As Integer
        Dim J As Integer
        Dim L As Integer
        Dim KMax As Integer
        Dim FIN As Single
        Dim FIN2 As Single
        Dim RQR As Single
        Dim ROS As Single
        Dim Over As Integer
        Dim KK1 As Integer
        Dim KMax1 As Integer
        ' V holds the X abscissae of the table (indices 1 to 13 used). RRMX holds the descending
        ' ratio value for each of the five table rows.
        Dim V(15) As Single
        ' NR(row, column) holds fin efficiency times 1000. The row matches RRMX and the column
        ' matches V.
        Dim NR(5, 15) As Single
        ' NF keeps the three values interpolated along the ratio direction, one for each of three
        ' adjacent V columns.
        Dim NF(3) As Single
        Dim RRMX(5) As Single

        Dim I1 As Integer
        Dim LI1 As Integer


        With ARI
            '<<<<<<<<<<<<<<<<<<<<<INTERPOLATION DATA>>>>>>>>>>>>>>>>>>>>>>>>>>>
            If (.NF = 0) Then
                .RF = 0
            Else

                ' KK1 is a local that starts at 0, so the table is filled on every call. KK1 = 5
                ' is also the row count used in the row search.
                If KK1 <> 5 Then
                    KK1 = 5      'Diamond
                    RRMX(1) = 4
                    RRMX(2) = 3
                    RRMX(3) = 2
                    RRMX(4) = 1.4
                    RRMX(5) = 1
                    ' KMax is the number of V columns. KMax1 is the first column index from which
                    ' interpolation switches to log-log form.
                    KMax = 13
                    KMax1 = 9
                    V(1) = 0.0
                    V(2) = 0.2
                    V(3) = 0.4
                    V(4) = 0.6
                    V(5) = 0.8
                    V(6) = 1.0
                    V(7) = 1.2
                    V(8) = 1.4
                    V(9) = 1.6
                    V(10) = 2.0
                    V(11) = 3.0
                    V(12) = 4.0
                    V(13) = 6.0
                    ' At X = 0 every row has efficiency 1000 (that is, 1). Values fall as X grows
                    ' and rise with the row index at the same X.
                    NR(1, 1) = 1000
                    NR(2, 1) = 1000
                    NR(3, 1) = 1000
                    NR(4, 1) = 1000
                    NR(5, 1) = 1000
                    NR(1, 2) = 963
                    NR(2, 2) = 970
                    NR(3, 2) = 974
                    NR(4, 2) = 977
                    NR(5, 2) = 980
                    NR(1, 3) = 892
                    NR(2, 3) = 915
                    NR(3, 3) = 923
                    NR(4, 3) = 933
                    NR(5, 3) = 940
                    NR(1, 4) = 801
                    NR(2, 4) = 831
                    NR(3, 4) = 855
                    NR(4, 4) = 873
                    NR(5, 4) = 892
                    NR(1, 5) = 696
                    NR(2, 5) = 734
                    NR(3, 5) = 769
                    NR(4, 5) = 802
                    NR(5, 5) = 827
                    NR(1, 6) = 608
                    NR(2, 6) = 652
                    NR(3, 6) = 686
                    NR(4, 6) = 723
                    NR(5, 6) = 757
                    NR(1, 7) = 527
                    NR(2, 7) = 569
                    NR(3, 7) = 613
                    NR(4, 7) = 654
                    NR(5, 7) = 694
                    NR(1, 8) = 458
                    NR(2, 8) = 500
                    NR(3, 8) = 546
                    NR(4, 8) = 590
                    NR(5, 8) = 632
                    NR(1, 9) = 400
                    NR(2, 9) = 443
                    NR(3, 9) = 492
                    NR(4, 9) = 540
                    NR(5, 9) = 574
                    NR(1, 10) = 306
                    NR(2, 10) = 347
                    NR(3, 10) = 391
                    NR(4, 10) = 445
                    NR(5, 10) = 480
                    NR(1, 11) = 186
                    NR(2, 11) = 218
                    NR(3, 11) = 258
                    NR(4, 11) = 298
                    NR(5, 11) = 333
                    NR(1, 12) = 129
                    NR(2, 12) = 155
                    NR(3, 12) = 189
                    NR(4, 12) = 222
                    NR(5, 12) = 253
                    NR(1, 13) = 78
                    NR(2, 13) = 93
                    NR(3, 13) = 122
                    NR(4, 13) = 149
                    NR(5, 13) = 169
                End If

                'NOW INTERPOLATES

                InterpV.X = .W * Math.Sqrt(2 * .F / (.KF * 1000 * .YF))
                ' RQR is the ratio that selects the table rows. X, set just above, selects the
                ' columns.
                RQR = .RR

                ' Finds the first I1 with RQR >= RRMX(I1+1). Example: RQR = 2.5 fails against 3,
                ' passes against 2, and stops with I1 = 2.
                Over = False
                For I1 = 1 To (KK1 - 1)
                    If RQR >= RRMX(I1 + 1) Then
                        Over = True
                        Exit For
                    End If
                Next

                ' RQR below the last row value of 1 fits no row, and RF is then set to 10000.
                If Not Over Then

                    .RF = 10000

                Else

                    ' The clamp keeps the three rows I1 to I1+2 inside the five rows. RQR = 1.2
                    ' stops at I1 = 4, which becomes 3, and uses rows 2, 1.4 and 1.
                    If (I1 > (KK1 - 2)) Then I1 = (KK1 - 2)
                    J = I1
                    '
                    InterpV.TX1 = RRMX(I1)
                    InterpV.TX2 = RRMX(I1 + 1)
                    InterpV.TX3 = RRMX(I1 + 2)

                    ' Finds the first column where X <= V(I1+1). X = 0.5 gives I1 = 3 and the
                    ' window 0.4, 0.6, 0.8. X above 6 runs the loop out at 14, which is clamped to
                    ' 11 and extrapolates over 3, 4 and 6.
                    Over = False
                    For I1 = 1 To KMax
                        If (InterpV.X <= V(I1 + 1)) Then
                            Over = True
                            Exit For
                        End If
                    Next

                    If (I1 > (KMax - 2)) Then I1 = (KMax - 2)
                    ' A window is never started at column 8. Linear windows therefore end with 1.2
                    ' to 1.6, and log-log windows begin at column 9 with 1.6 to 3.
                    If (I1 = (KMax1 - 1)) Then I1 = (KMax1 - 2)
                    I = I1
                    ' Each of the three adjacent columns gets a quadratic fitted through the three
                    ' selected rows. It is evaluated at RQR and stored in NF(L).
                    For L = 1 To 3
                        LI1 = I + L - 1
                        InterpV.T = RQR
                        InterpV.P1 = NR(J, LI1)
                        InterpV.P2 = NR(J + 1, LI1)
                        InterpV.P3 = NR(J + 2, LI1)

                        ' A quadratic through three points in T - TX2. Example: TX 1, 2, 3 with P
                        ' 1, 4, 9 gives slopes 3 and 5, C1 = 1 and B1 = 4; at 2.5, P = 4 + 2 +
                        ' 0.25 = 6.25. At T = TX2 the result is exactly P2.
                        InterpV.T = InterpV.T - InterpV.TX2
                        InterpV.A1 = InterpV.P2
                        InterpV.C1 = ((InterpV.P1 - InterpV.P2) / (InterpV.TX1 - InterpV.TX2) - (InterpV.P3 - InterpV.P2) / (InterpV.TX3 - InterpV.TX2)) / (InterpV.TX1 - InterpV.TX3)
                        InterpV.B1 = (InterpV.P3 - InterpV.P2) / (InterpV.TX3 - InterpV.TX2) - InterpV.C1 * (InterpV.TX3 - InterpV.TX2)
                        InterpV.P = InterpV.A1 + InterpV.B1 * InterpV.T + InterpV.C1 * InterpV.T * InterpV.T

                        NF(L) = InterpV.P

                    Next

                    InterpV.P1 = NF(1)
                    InterpV.P2 = NF(2)
                    InterpV.P3 = NF(3)
                    InterpV.TX1 = V(I)
                    InterpV.TX2 = V(I + 1)
                    InterpV.TX3 = V(I + 2)
                    InterpV.T = InterpV.X

                    ' From column 9 on, values and abscissae are taken as logarithms, so the curve
                    ' is fitted in log-log form. All V and table values there are positive.
                    If (I >= KMax1) Then
                        InterpV.P1 = Math.Log(InterpV.P1)
                        InterpV.P2 = Math.Log(InterpV.P2)
                        InterpV.P3 = Math.Log(InterpV.P3)
                        InterpV.TX1 = Math.Log(InterpV.TX1)
                        InterpV.TX2 = Math.Log(InterpV.TX2)
                        InterpV.TX3 = Math.Log(InterpV.TX3)
                        InterpV.T = Math.Log(InterpV.T)
                    End If

                    InterpV.T = InterpV.T - InterpV.TX2
                    InterpV.A1 = InterpV.P2
                    InterpV.C1 = ((InterpV.P1 - InterpV.P2) / (InterpV.TX1 - InterpV.TX2) - (InterpV.P3 - InterpV.P2) / (InterpV.TX3 - InterpV.TX2)) / (InterpV.TX1 - InterpV.TX3)
                    InterpV.B1 = (InterpV.P3 - InterpV.P2) / (InterpV.TX3 - InterpV.TX2) - InterpV.C1 * (InterpV.TX3 - InterpV.TX2)
                    InterpV.P = InterpV.A1 + InterpV.B1 * InterpV.T + InterpV.C1 * InterpV.T * InterpV.T

                    ' The log-log result is converted back with Exp so that P is on the same
                    ' per-mille scale as the linear case.
                    If (I >= KMax1) Then InterpV.P = Math.Exp(InterpV.P)

                    ' Table values are per mille, so dividing by 1000 gives the efficiency as a
                    ' fraction.
                    FIN = (InterpV.P) / 1000        'Interpolated fin efficiency (for single fin)
                    FIN2 = FIN                      'Interpolated fin efficiency (for single fin)

                    ' ROS weights the fin efficiency by ASUP, adds AP at full weight and divides
                    ' by AO. With FIN = 1 and ASUP + AP = AO, ROS is 1 and RF becomes 0.
                    ROS = (FIN2 * .ASUP + .AP) / .AO

                    ' RF = (1 - ROS) / (ROS * F), times a factor chosen by Geometria, ExecAriCalc
                    ' and fin material. Example: ROS = 0.8 and F = 50 give 0.005, or 0.00515 with
                    ' the 1.03 factor. Geometria values other than 10, 1, 2 and 3 leave RF
                    ' unchanged.
                    If (.Geometria = 10) Then    'Keep for compatibility with SMOLD7 for solutions integration
                        If (.ExecAriCalc) Then
                            ' Fin material codes 8 and 9 take the 1.07 factor, and every other
                            ' material takes 1.15.
                            If .FinCod.MATER = 8 Or .FinCod.MATER = 9 Then
                                .RF = ((1 - ROS) / (ROS * .F)) * (1.07)
                            Else
                                .RF = ((1 - ROS) / (ROS * .F)) * (1.15) 'plate fin experimental data
                            End If
                        Else
                            .RF = ((1 - ROS) / (ROS * .F)) * (1.03)
                        End If
                    ElseIf (.Geometria = 1 Or .Geometria = 2) Then
                        If (.ExecAriCalc) Then
                            .RF = ((1 - ROS) / (ROS * .F)) * (1.03)
                        Else
                            .RF = ((1 - ROS) / (ROS * .F))
                        End If
                    ElseIf (.Geometria = 3) Then
                        If (.ExecAriCalc) Then
                            .RF = ((1 - ROS) / (ROS * .F)) * (1.03)
                        Else
                            .RF = ((1 - ROS) / (ROS * .F))
                        End If
                    End If

                End If

            End If

        End With
        '============================================================================
    End Sub

    ''' <summary>
    ''' THIS SUBROUTINE DETERMINES THE NORMALIZZED AIR SIDE HEAT TRANSFER COEFFICIENT
    '''   AND PRESSURE DROP IN BARE TUBE AND MULTIROW TUBE BANKS 
    ''' </summary>
    ''' <param name="ARI">Structure representing the calculation.</param>
    Public Shared Sub AriCoeffs(ByRef ARI As Aridata)

        With ARI
            ' With no fins, the bare-tube routine computes the four results, and they are copied
            ' from its BTUB sub-record.
            If (.NF = 0) Then
                ' BareTube reads the air velocity from BTUB, so it must be copied in before the
                ' call.
                .BTUB.AirVel = .VA
                BareTube(ARI)
                .RaD = .BTUB.RaD
                .RaW = .BTUB.RaW
                .DPST = .BTUB.DPaNr
                .DPSW = .BTUB.dPsWNr
            Else
                Coefficients(ARI)
            End If
        End With

    End Sub

    ''' <summary>
    ''' COEFFICIENT OF HEAT TRANSFER AND PRESSURE DROP EVALUATION
    ''' </summary>
    ''' <param name="ARI">Structure representing the calculation.</param>
    Public Shared Sub Coefficients(ByRef ARI As Aridata)
        ' COMMENTS :
        ' NOW 4 CORRELATIONS ARE AVAILABLE             .GEOMETRIA =
        ' A) Serpentine plate fin (dehumidifying service)  10
        ' B) Serpentine plate fin (refrigerating service)   1
        ' C) Multiflow low finned copper tubes              2
        ' D) Single row HIGH FIN tube bundles               3
        Dim L As Integer, C As Single, NCOR As Single
        Dim AX As Single, BX As Single, FX As Single, GX As Single
        Dim CORR0(3, 2) As Single, CORRD(3, 2) As Single
        Dim CORR0W(3, 2) As Single, CORRDW(3, 2) As Single
        Dim COND0(3, 2) As Single, COND1(3, 2) As Single
        Dim COND0W(3, 2) As Single, COND1W(3, 2) As Single
        Dim I As Integer, J As Integer, K As Integer
        Dim VmX As Single, VmN As Single
        Dim VFa As Single, VFMN As Single, VFMX As Single
        Dim V As Single
        Dim SFI As Single, SFJ As Single, SFK As Single
        Dim BAD1 As Single, BBD1 As Single, BADW1 As Single, BBDW1 As Single
        Dim BAD2 As Single, BBD2 As Single, BADW2 As Single, BBDW2 As Single
        Dim VAr(4) As Single, RaD(4) As Single, DPaNr(4) As Single
        Dim VAW(4) As Single, RaW(4) As Single, dPsWNr(4) As Single
        '****************************************************************************

        With ARI

            ' V = ln(VA) is used later in Exp(C + n * V), which equals Exp(C) * VA^n. VA must be
            ' positive.
            V = Math.Log(.VA)

            ' For Geometria 10 the intercepts and exponents are not constants. Each of the six (J,
            ' K) cells is fitted from four tabulated points at the record's velocity.
            If (.Geometria = 10) Then
                'A) Serpentine plate fin (dehumidifying service)
                VmX = 2 : VmN = 5
                VFMN = 1 : VFMX = 2 : VFa = 6
                'Table 5.27	Rc = 0.5 inch, Rd = 0.1875 inch, S = 1.0 inch, Pr <> 3	
                J = 3 : K = 2
                VAr(4) = 4.8787 : VAr(3) = 2.9542 : VAr(2) = 1.7273 : VAr(1) = 1.0097
                RaD(4) = 0.0085663 : RaD(3) = 0.01122907 : RaD(2) = 0.01566916 : RaD(1) = 0.02175471
                DPaNr(4) = 51.4469 : DPaNr(3) = 20.8327 : DPaNr(2) = 6.7634 : DPaNr(1) = 2.8316
                VAW(4) = 4.5555 : VAW(3) = 2.5444 : VAW(2) = 1.7581 : VAW(1) = 1.0242
                RaW(4) = 0.01057158 : RaW(3) = 0.013803 : RaW(2) = 0.01628238 : RaW(1) = 0.0209652
                dPsWNr(4) = 56.4852 : dPsWNr(3) = 20.8382 : dPsWNr(2) = 11.4063 : dPsWNr(1) = 4.3542
                For L = 2 To 4
                    I = L
                    If (.VA < VAr(I)) Then Exit For
                Next
                AX = VAr(I - 1) : BX = VAr(I) : FX = RaD(I - 1) : GX = RaD(I)
                ' Fits y = Exp(C) * x^NCOR through the two points. Example: points (1, 2) and (2,
                ' 8) give NCOR = 2 and C = ln 2, so x = 1.5 yields 4.5.
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0(J, K) = C : COND0(J, K) = NCOR
                FX = DPaNr(I - 1) : GX = DPaNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRD(J, K) = C : COND1(J, K) = NCOR
                For L = 2 To 4
                    I = L
                    If (.VA < VAW(I)) Then Exit For
                Next
                AX = VAW(I - 1) : BX = VAW(I) : FX = RaW(I - 1) : GX = RaW(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0W(J, K) = C : COND0W(J, K) = NCOR
                FX = dPsWNr(I - 1) : GX = dPsWNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRDW(J, K) = C : COND1W(J, K) = NCOR
                '**** Pr = 3 ****
                J = 3 : K = 1
                VAr(4) = 4.6132 : VAr(3) = 2.7881 : VAr(2) = 1.8471 : VAr(1) = 1.0193
                RaD(4) = 0.00847659 : RaD(3) = 0.01134071 : RaD(2) = 0.01507115 : RaD(1) = 0.0239558
                DPaNr(4) = 77.067 : DPaNr(3) = 34.2641 : DPaNr(2) = 17.2481 : DPaNr(1) = 6.8902
                VAW(4) = 4.4967 : VAW(3) = 2.745 : VAW(2) = 1.8406 : VAW(1) = 1.0466
                RaW(4) = 0.00932874 : RaW(3) = 0.01145474 : RaW(2) = 0.01318077 : RaW(1) = 0.01950496
                dPsWNr(4) = 97.1547 : dPsWNr(3) = 40.3826 : dPsWNr(2) = 22.2043 : dPsWNr(1) = 9.6148
                For L = 2 To 4
                    I = L
                    If (.VA < VAr(I)) Then Exit For
                Next
                AX = VAr(I - 1) : BX = VAr(I) : FX = RaD(I - 1) : GX = RaD(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0(J, K) = C : COND0(J, K) = NCOR
                FX = DPaNr(I - 1) : GX = DPaNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRD(J, K) = C : COND1(J, K) = NCOR
                For L = 2 To 4
                    I = L
                    If (.VA < VAW(I)) Then Exit For
                Next
                AX = VAW(I - 1) : BX = VAW(I) : FX = RaW(I - 1) : GX = RaW(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0W(J, K) = C : COND0W(J, K) = NCOR
                FX = dPsWNr(I - 1) : GX = dPsWNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRDW(J, K) = C : COND1W(J, K) = NCOR
                ' The six blocks together set every cell of J 1 to 3 and K 1 to 2, so the blending
                ' loop below finds each cell filled. Each block refits the dry and wet
                ' heat-transfer and pressure-drop series for its own cell.
                J = 2 : K = 1
                VAr(4) = 4.6291 : VAr(3) = 2.5738 : VAr(2) = 1.7101 : VAr(1) = 0.987
                RaD(4) = 0.00827192 : RaD(3) = 0.01154889 : RaD(2) = 0.01487723 : RaD(1) = 0.01973179
                DPaNr(4) = 84.3069 : DPaNr(3) = 32.077 : DPaNr(2) = 16.0717 : DPaNr(1) = 6.1552
                VAW(4) = 4.4518 : VAW(3) = 2.5688 : VAW(2) = 1.6773 : VAW(1) = 1.0514
                RaW(4) = 0.01020866 : RaW(3) = 0.01330157 : RaW(2) = 0.01599042 : RaW(1) = 0.01895211
                dPsWNr(4) = 121.6729 : dPsWNr(3) = 59.5593 : dPsWNr(2) = 32.3898 : dPsWNr(1) = 14.8616
                For L = 2 To 4
                    I = L
                    If (.VA < VAr(I)) Then Exit For
                Next
                AX = VAr(I - 1) : BX = VAr(I) : FX = RaD(I - 1) : GX = RaD(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0(J, K) = C : COND0(J, K) = NCOR
                FX = DPaNr(I - 1) : GX = DPaNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRD(J, K) = C : COND1(J, K) = NCOR
                For L = 2 To 4
                    I = L
                    If (.VA < VAW(I)) Then Exit For
                Next
                AX = VAW(I - 1) : BX = VAW(I) : FX = RaW(I - 1) : GX = RaW(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0W(J, K) = C : COND0W(J, K) = NCOR
                FX = dPsWNr(I - 1) : GX = dPsWNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRDW(J, K) = C : COND1W(J, K) = NCOR
                J = 2 : K = 2 'I see influence of the constant "a"
                VAr(4) = 4.5944 : VAr(3) = 2.7081 : VAr(2) = 1.7227 : VAr(1) = 1.0403
                RaD(4) = 0.00900544 : RaD(3) = 0.0120802 : RaD(2) = 0.01595789 : RaD(1) = 0.02142759
                DPaNr(4) = 50.7749 : DPaNr(3) = 19.1731 : DPaNr(2) = 8.4129 : DPaNr(1) = 3.2835
                VAW(4) = 4.3668 : VAW(3) = 2.5508 : VAW(2) = 1.7835 : VAW(1) = 1.0681
                RaW(4) = 0.01121646 : RaW(3) = 0.01515605 : RaW(2) = 0.01785885 : RaW(1) = 0.0223437
                dPsWNr(4) = 67.6187 : dPsWNr(3) = 27.1215 : dPsWNr(2) = 14.4838 : dPsWNr(1) = 5.4864
                For L = 2 To 4
                    I = L
                    If (.VA < VAr(I)) Then Exit For
                Next
                AX = VAr(I - 1) : BX = VAr(I) : FX = RaD(I - 1) : GX = RaD(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0(J, K) = C : COND0(J, K) = NCOR
                FX = DPaNr(I - 1) : GX = DPaNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRD(J, K) = C : COND1(J, K) = NCOR
                For L = 2 To 4
                    I = L
                    If (.VA < VAW(I)) Then Exit For
                Next
                AX = VAW(I - 1) : BX = VAW(I) : FX = RaW(I - 1) : GX = RaW(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0W(J, K) = C : COND0W(J, K) = NCOR
                FX = dPsWNr(I - 1) : GX = dPsWNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRDW(J, K) = C : COND1W(J, K) = NCOR
                J = 1 : K = 1
                VAr(4) = 4.5882 : VAr(3) = 2.6191 : VAr(2) = 1.7388 : VAr(1) = 1.0185
                RaD(4) = 0.00995923 : RaD(3) = 0.01374407 : RaD(2) = 0.0164452 : RaD(1) = 0.01983289
                DPaNr(4) = 90.8045 : DPaNr(3) = 33.4314 : DPaNr(2) = 16.8224 : DPaNr(1) = 7.5141
                VAW(4) = 4.3762 : VAW(3) = 2.4942 : VAW(2) = 1.707 : VAW(1) = 0.9704
                RaW(4) = 0.01131746 : RaW(3) = 0.0158863 : RaW(2) = 0.01939558 : RaW(1) = 0.02285428
                dPsWNr(4) = 151.5171 : dPsWNr(3) = 73.3776 : dPsWNr(2) = 42.3729 : dPsWNr(1) = 14.451
                For L = 2 To 4
                    I = L
                    If (.VA < VAr(I)) Then Exit For
                Next
                AX = VAr(I - 1) : BX = VAr(I) : FX = RaD(I - 1) : GX = RaD(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0(J, K) = C : COND0(J, K) = NCOR
                FX = DPaNr(I - 1) : GX = DPaNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRD(J, K) = C : COND1(J, K) = NCOR
                For L = 2 To 4
                    I = L
                    If (.VA < VAW(I)) Then Exit For
                Next
                AX = VAW(I - 1) : BX = VAW(I) : FX = RaW(I - 1) : GX = RaW(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0W(J, K) = C : COND0W(J, K) = NCOR
                FX = dPsWNr(I - 1) : GX = dPsWNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRDW(J, K) = C : COND1W(J, K) = NCOR
                J = 1 : K = 2 'I see influence of the constant "c"
                VAr(4) = 4.4013 : VAr(3) = 2.6714 : VAr(2) = 1.7237 : VAr(1) = 1.0292
                RaD(4) = 0.01046611 : RaD(3) = 0.01441386 : RaD(2) = 0.01856259 : RaD(1) = 0.02476163
                DPaNr(4) = 50.6826 : DPaNr(3) = 20.3542 : DPaNr(2) = 8.2522 : DPaNr(1) = 3.2535
                VAW(4) = 4.346 : VAW(3) = 2.5332 : VAW(2) = 1.7124 : VAW(1) = 0.9772
                RaW(4) = 0.01256389 : RaW(3) = 0.01734164 : RaW(2) = 0.02090088 : RaW(1) = 0.02758778
                dPsWNr(4) = 83.0486 : dPsWNr(3) = 31.9514 : dPsWNr(2) = 14.283 : dPsWNr(1) = 4.9114
                For L = 2 To 4
                    I = L
                    If (.VA < VAr(I)) Then Exit For
                Next
                AX = VAr(I - 1) : BX = VAr(I) : FX = RaD(I - 1) : GX = RaD(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0(J, K) = C : COND0(J, K) = NCOR
                FX = DPaNr(I - 1) : GX = DPaNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRD(J, K) = C : COND1(J, K) = NCOR
                For L = 2 To 4
                    I = L
                    If (.VA < VAW(I)) Then Exit For
                Next
                AX = VAW(I - 1) : BX = VAW(I) : FX = RaW(I - 1) : GX = RaW(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORR0W(J, K) = C : COND0W(J, K) = NCOR
                FX = dPsWNr(I - 1) : GX = dPsWNr(I)
                NCOR = Math.Log(FX / GX) / Math.Log(AX / BX)
                C = Math.Log(GX) - NCOR * Math.Log(BX)
                CORRDW(J, K) = C : COND1W(J, K) = NCOR

            ElseIf (.Geometria = 1) Then
                'B) Serpentine plate fin (refrigerating service)
                VmX = 2 : VmN = 5
                VFMN = 1 : VFMX = 2 : VFa = 6
                ' For Geometria 1, 2 and 3 the log intercepts (CORR arrays) and exponents (COND
                ' arrays) are fixed constants for all six cells.
                CORR0(1, 1) = -3.5491 : CORRD(1, 1) = 1.30505 : CORR0W(1, 1) = -2.910574 : CORRDW(1, 1) = 1.98831
                CORR0(1, 2) = -3.2658 : CORRD(1, 2) = 0.4607 : CORR0W(1, 2) = -2.93942 : CORRDW(1, 2) = 0.68448
                CORR0(2, 1) = -3.5904 : CORRD(2, 1) = 1.0529 : CORR0W(2, 1) = -3.331191 : CORRDW(2, 1) = 1.63665
                CORR0(2, 2) = -3.4025 : CORRD(2, 2) = -0.079778 : CORR0W(2, 2) = -3.216495 : CORRDW(2, 2) = 0.70409
                CORR0(3, 1) = -3.4645 : CORRD(3, 1) = 1.11501 : CORR0W(3, 1) = -3.693624 : CORRDW(3, 1) = 2.10889
                CORR0(3, 2) = -3.183 : CORRD(3, 2) = 0.13526 : CORR0W(3, 2) = -3.145335 : CORRDW(3, 2) = 0.67326
                COND0(1, 1) = -0.344008 : COND1(1, 1) = 1.68435 : COND0W(1, 1) = -0.460523 : COND1W(1, 1) = 1.607873
                COND0(1, 2) = -0.457527 : COND1(1, 2) = 1.95883 : COND0W(1, 2) = -0.492045 : COND1W(1, 2) = 2.154058
                COND0(2, 1) = -0.452044 : COND1(2, 1) = 1.60922 : COND0W(2, 1) = -0.408909 : COND1W(2, 1) = 1.732688
                COND0(2, 2) = -0.564728 : COND1(2, 2) = 1.91849 : COND0W(2, 2) = -0.517149 : COND1W(2, 2) = 1.764996
                COND0(3, 1) = -0.555777 : COND1(3, 1) = 1.621 : COND0W(3, 1) = -0.294542 : COND1W(3, 1) = 1.342224
                COND0(3, 2) = -0.660659 : COND1(3, 2) = 1.76458 : COND0W(3, 2) = -0.497995 : COND1W(3, 2) = 1.776309

            ElseIf (.Geometria = 2) Then
                'C) Multiflow low finned copper tubes
                VmX = 2 : VmN = 4
                VFMN = 1 : VFMX = 2 : VFa = 6
                CORR0(1, 1) = -3.8443 : CORRD(1, 1) = 2.11936 : CORR0W(1, 1) = -3.745638 : CORRDW(1, 1) = 2.95321
                CORR0(1, 2) = -3.6562 : CORRD(1, 2) = 1.61186 : CORR0W(1, 2) = -3.582805 : CORRDW(1, 2) = 1.95031
                CORR0(2, 1) = -3.622 : CORRD(2, 1) = 1.87803 : CORR0W(2, 1) = -3.74 : CORRDW(2, 1) = 2.92396
                CORR0(2, 2) = -3.4594 : CORRD(2, 2) = 1.28397 : CORR0W(2, 2) = -3.508499 : CORRDW(2, 2) = 1.89006
                CORR0(3, 1) = -3.4154 : CORRD(3, 1) = 1.72997 : CORR0W(3, 1) = -3.705407 : CORRDW(3, 1) = 2.52437
                CORR0(3, 2) = -3.2628 : CORRD(3, 2) = 1.00819 : CORR0W(3, 2) = -3.531257 : CORRDW(3, 2) = 1.61861
                COND0(1, 1) = -0.404456 : COND1(1, 1) = 1.75335 : COND0W(1, 1) = -0.538598 : COND1W(1, 1) = 1.67325
                COND0(1, 2) = -0.49315 : COND1(1, 2) = 1.92065 : COND0W(1, 2) = -0.539767 : COND1W(1, 2) = 1.938048
                COND0(2, 1) = -0.461666 : COND1(2, 1) = 1.73007 : COND0W(2, 1) = -0.445381 : COND1W(2, 1) = 1.345104
                COND0(2, 2) = -0.673596 : COND1(2, 2) = 1.8216 : COND0W(2, 2) = -0.669153 : COND1W(2, 2) = 1.822722
                COND0(3, 1) = -0.587578 : COND1(3, 1) = 1.59792 : COND0W(3, 1) = -0.479151 : COND1W(3, 1) = 1.444971
                COND0(3, 2) = -0.781646 : COND1(3, 2) = 1.80601 : COND0W(3, 2) = -0.629608 : COND1W(3, 2) = 1.791206

            ElseIf .Geometria = 3 Then
                'D) Single row HIGH FIN tube bundles
                VmX = 1.6 : VmN = 3.5
                VFMN = 1 : VFMX = 2 : VFa = 6
                CORR0(1, 1) = -3.7883 : CORRD(1, 1) = 1.89322 : CORR0W(1, 1) = -3.520781 : CORRDW(1, 1) = 2.45083
                CORR0(1, 2) = -3.5897 : CORRD(1, 2) = 1.14933 : CORR0W(1, 2) = -3.461214 : CORRDW(1, 2) = 1.45541
                CORR0(2, 1) = -3.765 : CORRD(2, 1) = 1.81951 : CORR0W(2, 1) = -3.630217 : CORRDW(2, 1) = 2.62311
                CORR0(2, 2) = -3.603 : CORRD(2, 2) = 0.97435 : CORR0W(2, 2) = -3.480843 : CORRDW(2, 2) = 1.40779
                CORR0(3, 1) = -3.5071 : CORRD(3, 1) = 1.69611 : CORR0W(3, 1) = -3.713526 : CORRDW(3, 1) = 2.4294
                CORR0(3, 2) = -3.5411 : CORRD(3, 2) = 1.00114 : CORR0W(3, 2) = -3.521772 : CORRDW(3, 2) = 1.36304
                COND0(1, 1) = -0.389571 : COND1(1, 1) = 1.60672 : COND0W(1, 1) = -0.427355 : COND1W(1, 1) = 1.815073
                COND0(1, 2) = -0.505679 : COND1(1, 2) = 1.70059 : COND0W(1, 2) = -0.497119 : COND1W(1, 2) = 1.910384
                COND0(2, 1) = -0.478727 : COND1(2, 1) = 1.54089 : COND0W(2, 1) = -0.440179 : COND1W(2, 1) = 1.510618
                COND0(2, 2) = -0.519174 : COND1(2, 2) = 1.7551 : COND0W(2, 2) = -0.490699 : COND1W(2, 2) = 1.856089
                COND0(3, 1) = -0.644292 : COND1(3, 1) = 1.57027 : COND0W(3, 1) = -0.436468 : COND1W(3, 1) = 1.405993
                COND0(3, 2) = -0.591021 : COND1(3, 2) = 1.73755 : COND0W(3, 2) = -0.486481 : COND1W(3, 2) = 1.777304

            Else
                ' For any other Geometria, 1000 is written to all four outputs and the routine
                ' ends before any blending.
                .RaD = 1000 : .DPST = 1000 : .RaW = 1000 : .DPSW = 1000
                Exit Sub

            End If

            ' Each cell is turned from a log intercept into a value at the current velocity:
            ' Exp(intercept + exponent * ln VA).
            For J = 1 To 3
                For K = 1 To 2
                    CORR0(J, K) = Math.Exp(CORR0(J, K) + COND0(J, K) * V)
                    CORRD(J, K) = Math.Exp(CORRD(J, K) + COND1(J, K) * V)

                    CORR0W(J, K) = Math.Exp(CORR0W(J, K) + COND0W(J, K) * V)
                    CORRDW(J, K) = Math.Exp(CORRDW(J, K) + COND1W(J, K) * V)
                Next
            Next

            ' Row count picks a pair of J rows and a weight. NR = 4 uses rows 2 and 3 with SFJ =
            ' (4 - 6) / (2 - 6) = 0.5. NR = 1 gives weight 1 on row 1, and NR of 6 or more ends up
            ' entirely on row 3.
            If (.NR > VFMX) Then
                SFK = 1 : SFJ = (.NR - VFa) / (VFMX - VFa)
            Else
                SFK = 0 : SFJ = (.NR - VFMX) / (VFMN - VFMX)
            End If

            ' Fin spacing sets the weight between K columns 1 and 2. With VmX = 2 and VmN = 5,
            ' FinSpac 2 gives 1, 5 gives 0 and 3.5 gives 0.5. The weight is clamped to 0 to 1.
            SFI = (.FinSpac - VmN) / (VmX - VmN)
            If (SFJ < 0) Then SFJ = 0
            If (SFJ > 1) Then SFJ = 1
            If (SFI < 0) Then SFI = 0
            If (SFI > 1) Then SFI = 1

            ' Each row pair is first blended across K with SFI. The results are then blended
            ' across J with SFJ below, which makes a bilinear mix of four cells.
            BAD1 = CORR0(1 + SFK, 1) * SFI + CORR0(1 + SFK, 2) * (1 - SFI)
            BBD1 = CORRD(1 + SFK, 1) * SFI + CORRD(1 + SFK, 2) * (1 - SFI)
            BADW1 = CORR0W(1 + SFK, 1) * SFI + CORR0W(1 + SFK, 2) * (1 - SFI)
            BBDW1 = CORRDW(1 + SFK, 1) * SFI + CORRDW(1 + SFK, 2) * (1 - SFI)
            BAD2 = CORR0(2 + SFK, 1) * SFI + CORR0(2 + SFK, 2) * (1 - SFI)
            BBD2 = CORRD(2 + SFK, 1) * SFI + CORRD(2 + SFK, 2) * (1 - SFI)
            BADW2 = CORR0W(2 + SFK, 1) * SFI + CORR0W(2 + SFK, 2) * (1 - SFI)
            BBDW2 = CORRDW(2 + SFK, 1) * SFI + CORRDW(2 + SFK, 2) * (1 - SFI)

            .RaD = BAD1 * SFJ + BAD2 * (1 - SFJ)
            .DPST = BBD1 * SFJ + BBD2 * (1 - SFJ)
            .RaW = BADW1 * SFJ + BADW2 * (1 - SFJ)
            .DPSW = BBDW1 * SFJ + BBDW2 * (1 - SFJ)

            'June 2013 :surface factor is a money save factor => corelations SurfFact = 1;

            .RaD = .RaD / .ExtSurfFact
            ' Heat-transfer values are divided by ExtSurfFact and pressure drops multiplied by it.
            ' A factor of 1 leaves the correlation values unchanged.
            .DPST = .DPST * .ExtSurfFact
            .RaW = .RaW / .ExtSurfFact
            .DPSW = .DPSW * .ExtSurfFact

            ' Spacings outside the fitted range get an extra pressure-drop scaling by the ratio to
            ' the nearest limit. Example: FinSpac 1.6 with VmX = 2 multiplies both drops by 1.25.
            If (.FinSpac < VmX) Then
                .DPST = .DPST * (VmX / .FinSpac)
                .DPSW = .DPSW * (VmX / .FinSpac)
            ElseIf (.FinSpac > VmN) Then
                .DPST = .DPST * (VmN / .FinSpac)
                .DPSW = .DPSW * (VmN / .FinSpac)
            End If

        End With

    End Sub

    ''' <summary>
    ''' This structure was used as a workaround suggested in the declaration of private variables
    ''' in VBA (local variables in other languages).
    ''' </summary>
    Public Structure InterpolData
        ''' <summary>
        ''' P1 to P3 are the three sample values being interpolated.
        ''' </summary>
        Public P1 As Single
        Public P2 As Single
        Public P3 As Single
        ''' <summary>
        ''' A1, B1 and C1 are the quadratic coefficients in the shifted variable T - TX2.
        ''' </summary>
        Public A1 As Single
        Public B1 As Single
        Public C1 As Single
        ''' <summary>
        ''' TX1 to TX3 are the abscissae of the three samples. They are logarithms when the log-log
        ''' form is used.
        ''' </summary>
        Public TX1 As Single
        Public TX2 As Single
        Public TX3 As Single
        ''' <summary>
        ''' P is the interpolated result.
        ''' </summary>
        Public P As Single
        ''' <summary>
        ''' T is the evaluation point, shifted by TX2 before the quadratic is applied.
        ''' </summary>
        Public T As Single
        ''' <summary>
        ''' X is the fin parameter computed from W, F, KF and YF, and it selects the table columns.
        ''' </summary>
        Public X As Single
    End Structure

End Class
