' Sizes a finned or bare-tube coil by passing one AriType.Aridata record ByRef through shared
' routines, each reading fields that earlier steps filled and writing its results back into the
' same record. CalcHf chains ConvGeoData, BareTubeParm, AirUtl.AriGeomCalc and the Calc4 routines
' to reach the air-side coefficient. The circuit routines call MinCircuitNum, which for
' refrigerants reads the TempDiffer that HeatingDTM writes. Problems are reported through the
' ErCode and ErMesg string fields, or as a numeric code from ConvGeoData, rather than by
' exceptions, so later steps test those fields.
Imports System.Math

Public Class Calc2


#Region "Hf Calculation"

    ''' <summary>
    ''' Computes HfExternal: it copies the inputs into working fields, converts the geometry,
    ''' computes the geometry and air coefficients, then combines the air resistance RaD with the
    ''' fin and tube resistances RF and RT.
    ''' </summary>
    Public Shared Sub CalcHf(ByRef ARI As AriType.Aridata)

        ARI.LT = ARI.IA
        ARI.H = ARI.QuotB
        ARI.DI = ARI.CoilTubeDiamIn
        ARI.F4 = 4.1868
        ARI.PI = 3.1416
        ARI.SPIR = 0

        ' On any nonzero geometry code the routine returns without touching HfExternal, so the
        ' caller keeps whatever value was there before.
        If ConvGeoData(ARI) <> 0 Then Exit Sub

        ' ConvGeoData sets FinSpac to 0 for a bare tube, so this branch fills BTUB for bare-tube
        ' coils only.
        If ARI.FinSpac < 0.1 Then
            Call BareTubeParm(ARI)
        End If

        Call AirUtl.AriGeomCalc(ARI)

        ' Scales the standard air velocity by the fixed ratio 1.225/1.2; e.g. VaStd 2.4 gives VA
        ' 2.45.
        ARI.VA = ARI.VaStd * 1.225 / 1.2

        Calc4.AriCoeffs(ARI)


        ' FA and F both receive the reciprocal of RaD before Calc4.FinEffic runs; e.g. RaD 0.02
        ' gives 50.
        ARI.FA = 1 / ARI.RaD
        ARI.F = ARI.FA
        Calc4.FinEffic(ARI)
        ARI.RMD = ARI.RF + ARI.RT

        ' Worked case: B 10, RaD 0.02 and RMD 0.03 give 10 / 0.05 * 0.86 = 172.
        ARI.HfExternal = ARI.B / (ARI.RaD + ARI.RMD) * 0.86

    End Sub
#End Region

    ''' <summary>
    ''' Fills the ARI.BTUB block with the coil geometry and the properties of the gas across the
    ''' tubes. Those properties come either from numbers in CommandArgs or from Calc3.glycolARI run
    ''' with "AIR" between T1 and T2.
    ''' </summary>
    Public Shared Sub BareTubeParm(ByRef ARI As AriType.Aridata)
        Dim i As Integer
        Dim inptf As Integer

        If ARI.Geometria = 2 Then
            ARI.BTUB.GEO = 1
        Else
            ARI.BTUB.GEO = 2
        End If

        ARI.BTUB.ranghi = ARI.NR
        ARI.BTUB.TubeSpac = ARI.TubeSpac
        ARI.BTUB.RowSpac = ARI.RowSpac

        ARI.BTUB.DI = ARI.DI
        ARI.BTUB.DiamE = ARI.DiamE

        ' InStr returns 0 when the text is absent, so inptf is 1 without "SPECGAS" and points just
        ' past its first character when it is present.
        inptf = InStr(ARI.CommandArgs, "SPECGAS") + 1

        If inptf > 1 Then

            ' solo provvisorio

            ARI.IsSpecialGas = -1

            ' i becomes the absolute position just after the next "="; e.g. with SPECGAS at 1,
            ' inptf is 2, a "=" at position 9 is found at 8 in the substring, and i = 10. Val then
            ' reads the number there and yields 0 if none is found.
            i = InStr(Mid(ARI.CommandArgs, inptf), "=") + inptf

            ARI.BTUB.GAM = Val(Mid(ARI.CommandArgs, i))

            ' Each later search starts at the previous value, so the four numbers are read in the
            ' order GAM, CP, conducib, MU. With no further "=" InStr gives 0, i is unchanged, and
            ' the previous number is read again.
            i = InStr(Mid(ARI.CommandArgs, i), "=") + i

            ARI.BTUB.CP = Val(Mid(ARI.CommandArgs, i))

            i = InStr(Mid(ARI.CommandArgs, i), "=") + i

            ARI.BTUB.conducib = Val(Mid(ARI.CommandArgs, i))

            i = InStr(Mid(ARI.CommandArgs, i), "=") + i

            ARI.BTUB.MU = Val(Mid(ARI.CommandArgs, i))


            ' Only density and specific heat are copied to the SpecGas fields.
            ARI.SpecGasGam = ARI.BTUB.GAM
            ARI.SpecGasCP = ARI.BTUB.CP


        Else

            ARI.glycEr = "AIR"
            ARI.glycTE = ARI.T1
            ARI.glycTU = ARI.T2
            ARI.glycPERC = 1
            Calc3.glycolARI(ARI)
            ' glycolARI returns its results in the glyc* fields, and these are copied into BTUB
            ' before the unit conversions below.
            ARI.BTUB.GAM = ARI.glycPS
            ARI.BTUB.CP = ARI.glycCS
            ARI.BTUB.conducib = ARI.glycCON
            ARI.BTUB.MU = ARI.glycVIS

            ' CONDUCIBILITA' IN Kcal/ (CM2 SEC °C/CM) 
            ' CALOR SPECIFICO IN KCAL/ (KG °C)
            ' VISCOSITA' in Poise

            ARI.BTUB.GAM = ARI.BTUB.GAM * 1000
            ARI.BTUB.conducib = ARI.BTUB.conducib * 0.86
            ARI.BTUB.CP = ARI.BTUB.CP / 4.186 ' From J/(kg K) to kcal/(kg8C) rough convertion

        End If

    End Sub

    ''' <summary>
    ''' Returns 0 when geometry and materials are accepted. It returns 1 for an unknown geometry, or
    ''' for geometry 4 or 5 with fins, and 2 for a fin and tube material pairing it refuses. Every
    ''' field set after the failing test keeps its old value.
    ''' </summary>
    Public Shared Function ConvGeoData(ByRef ARI As AriType.Aridata)

        ConvGeoData = 0

        ' A fin spacing parsed as 0 from Dati.PA falls back to ARI.PA.
        ARI.FinSpac = AirUt2.DecP(ARI.Dati.PA)

        If ARI.FinSpac = 0 Then
            ARI.FinSpac = ARI.PA
        End If

        ' Row spacing defaults to 30 and only geometries 10, 3, 4 and 5 override it; geometries 4
        ' and 5 are accepted only as bare tubes.
        ARI.RowSpac = 30
        If ARI.Geometria = 1 Then
            ARI.TubeSpac = 60
        ElseIf ARI.Geometria = 2 Then
            ARI.TubeSpac = 30
        ElseIf ARI.Geometria = 10 Then
            ARI.TubeSpac = 40
            ARI.RowSpac = 34.64

        ElseIf ARI.Geometria = 3 Then
            ARI.TubeSpac = 30

            ARI.RowSpac = 25.98


        ElseIf ARI.Geometria = 4 Then
            If ARI.FinSpac < 0.1 Then
                ARI.TubeSpac = 60
                ARI.RowSpac = 52
            Else
                ConvGeoData = 1 '  Geo:Bare Tube not allowed code 1
                Exit Function
            End If

        ElseIf ARI.Geometria = 5 Then
            If ARI.FinSpac < 0.1 Then
                ARI.TubeSpac = 38
                ARI.RowSpac = 33
            Else
                ConvGeoData = 1 '  Bare Tube not allowed code 1
                Exit Function
            End If
        Else
            ConvGeoData = 1 '  Unknown Geometry code 1
            Exit Function
        End If

        ARI.LD = ARI.NR * ARI.RowSpac
        ARI.LF = ARI.H
        ARI.L = ARI.LT
        ' Int truncates, so a partial tube is dropped; e.g. H 1000 with TubeSpac 30 gives 33 tubes
        ' per row.
        ARI.NtPerRow = Int(ARI.H / ARI.TubeSpac)
        ARI.TotNT = ARI.NtPerRow * ARI.NR

        ARI.RealTotNT = ARI.TotNT
        ' With HalfRow, half the tubes are kept, rounded up to an even count: TotNT 66 gives 33
        ' and then 34, while 68 gives 34 unchanged.
        If ARI.HalfRow Then

            ARI.RealTotNT = Int(ARI.TotNT / 2)

            If ARI.RealTotNT Mod 2 <> 0 Then
                ARI.RealTotNT = ARI.RealTotNT + 1
            End If

        End If

        ARI.KT = ARI.TubCod.ConducTub(ARI.TubMat)

        ARI.FinMat = Val(ARI.Dati.MatAlet)
        ARI.KF = ARI.FinCod.ConducFin(ARI.FinMat)

        ' The outer diameter is the inner one plus two wall thicknesses; e.g. 9 + 2 * 0.35 = 9.7.
        ARI.DiamE = ARI.TubThick * 2 + ARI.DI


        ' Material compatibility is checked only for finned coils; bare tubes skip it.
        If Not (ARI.FinSpac < 0.1) Then

            ' Stainless fins are accepted only on geometry 1 or 10 and only with stainless tubes.
            If ARI.FinMat = ARI.FinCod.Aisi304 Or ARI.FinMat = ARI.FinCod.Aisi316 Then

                If Not (ARI.Geometria = 1 Or ARI.Geometria = 10) Then

                    ConvGeoData = 2 '  Only Cu or AlCuSn Aisi steel not compatible comb. code 2
                    Exit Function

                ElseIf Not (ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316) Then

                    ConvGeoData = 2 '  Only Cu or AlCuSn Aisi steel not compatible comb. code 2
                    Exit Function

                End If
            End If

            ' On geometries other than 1 and 10, any finned coil needs Cu or CuSn tubes, including
            ' one that passed the stainless test above.
            If Not (ARI.Geometria = 1 Or ARI.Geometria = 10) Then

                If Not (ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn) Then

                    ConvGeoData = 2 '  Only Cu or AlCuSn Aluminium not compatible comb. code 2
                    Exit Function

                End If
            End If
        End If

        If ARI.FinSpac < 0.1 Then  ' this is a bare tube coil
            ARI.NF = 0
            ARI.FinSpac = 0
            ARI.YF = 0
        Else
            ' CInt rounds to the nearest integer, with halves going to even; e.g. LT 1000 and
            ' FinSpac 2.1 give 476.19 and then 476 fins.
            ARI.NF = CInt(ARI.LT / ARI.FinSpac)
        End If

        ARI.YN = ARI.YF
        ARI.YE = ARI.YF
        ' LF is recomputed from whole tubes, replacing the H assigned earlier; with 33 tubes at 30
        ' it becomes 990 rather than 1000.
        ARI.LF = ARI.TubeSpac * ARI.NtPerRow ' prv/fk
        ARI.NH = ARI.TotNT ' number of hairpin
        ARI.LS = ARI.LT + 100 ' water length
        ARI.LC = ARI.FinSpac - ARI.YF
        ARI.FattDpw = 1
        ARI.FattSicu = 1

        ARI.SPIR = 0 '/rf

    End Function

    Public Shared Sub PrintErMsg(ByRef ARI As AriType.Aridata)

    End Sub
    ''' <summary>
    ''' Sets ExecAriCalc and WithFactors from bits in the character code of Dati.ConstrOpt1, after
    ''' clearing some of those bits when the run is not permitted.
    ''' </summary>
    Public Shared Sub DecodeCalcMethod(ByRef ARI As AriType.Aridata)
        Dim BlockCalc As Integer = 0
        'ARI410A BARI
        '
        ' BBOOOOOO
        'B = deny access for Big chasis
        'o = Option di costruzio
        ' BARI = deny Ari410
        '
        ' ARI url reserved for the registered client (no Factor - warning from web function)
        '
        If Trim$(ARI.REGISTRATION.User) = "3STC" Then
            'nothing to do 
        Else
            ' Apart from one fixed registration user, a zero ARI410 permission blocks the
            ' calculation; a ProgVersion other than "3" also blocks it, whoever the user is.
            If Val(ARI.PERM.ARI410) = 0 Then
                BlockCalc = -1
            End If
        End If

        If ARI.Dati.ProgVersion <> "3" Then
            BlockCalc = -1
        End If

        If BlockCalc Then
            ' Masking with 243 clears the bits worth 4 and 8 and keeps the rest; e.g. code 15
            ' becomes 3. The character is written back, so the tests below see the reduced code.
            BlockCalc = Asc(ARI.Dati.ConstrOpt1) And 243
            ARI.Dati.ConstrOpt1 = Chr(BlockCalc)
        End If
        '
        '  se ARI.Dati.ConstrOpt1 bit 4 set calcola con fattori
        '
        If (Asc(ARI.Dati.ConstrOpt1) And Asc(ARI.COpt.ARIWithFactors)) Then
            ' The with-factors test comes first, so when the code shares bits with both option
            ' characters, factors win.
            ARI.ExecAriCalc = -1
            ARI.WithFactors = -1
        ElseIf (Asc(ARI.Dati.ConstrOpt1) And Asc(ARI.COpt.ARIWithoutFactors)) Then
            '
            '  se ARI.Dati.ConstrOpt1 bit 2 set calcola senza fattore
            '
            ARI.ExecAriCalc = -1
            ARI.WithFactors = 0
        Else
            ARI.ExecAriCalc = 0
            ARI.WithFactors = 0
        End If

    End Sub
    ''' <summary>
    ''' Returns the plain sum of the character codes, so it does not depend on order: "AB" and "BA"
    ''' both give 131, and an empty string gives 0.
    ''' </summary>
    Public Shared Function crcCalc(ByVal a As String)
        Dim crc As Long = 0

        For i = 1 To Len(a)
            crc = crc + Asc(Mid$(a, i, 1))
        Next i
        crcCalc = crc
    End Function
    Public Shared Sub PrelimCoolingCircNum(ByRef ARI As AriType.Aridata)
        '
        '*******************************************
        '*******************************************
        '*******************************************
        '* INIZIO SEZIONE CALCOLO DEL NUMERO CIRCUITI
        '  debug: attenzione il sansone calcola un circuito in meno.
        '   93.04.27
        '   code error by ari complex logic: skip check velocity and circuints limit
        '**********************************************************

        ARI.MaxTubInSer = ARI.RealTotNT
        ' A prefixed value between 0 and 1 is a fraction of all tubes, rounded half up; e.g. NT
        ' 20, NR 4 and 0.25 give 20 circuits. A value of 1 or more is used directly as the count.
        If ARI.PrefixedCirc > 0 Then
            If ARI.PrefixedCirc < 1 Then
                ARI.NC = Int(ARI.NT * ARI.NR * ARI.PrefixedCirc + 0.5)
                ARI.BestCircuit = ARI.NC
            Else
                ARI.NC = ARI.PrefixedCirc
                ARI.BestCircuit = ARI.NC
            End If
        Else
            ' Without a prefixed count, the search state is seeded here: BestCircuit 1, PrecPower
            ' -1 and PrecCircNum 0.
            Call MinCircuitNum(ARI)
            ARI.BestCircuit = 1
            ARI.PrecPower = -1
            ARI.DtPrec = 0
            If ARI.MinCircNum > 1 Then
                ' This is a near-ceiling of tubes per circuit; e.g. 80 tubes over 6 circuits gives
                ' 13.33 + 0.99, which becomes 14, while an exact 80/5 stays 16.
                ARI.MaxTubInSer = Int((ARI.RealTotNT / ARI.MinCircNum) + 0.99)
            End If
            ARI.PrecCircNum = 0
        End If

    End Sub
    Public Shared Sub PrelimHeatingCircNum(ByRef ARI As AriType.Aridata)

        ' For refrigerant 5, with PosizVap not 6 and no circuit count given, each tube becomes its
        ' own circuit (RealTotNT of them with HalfRow), and that count is then treated as
        ' prefixed.
        If ARI.FreoNum = 5 And ARI.PosizVap <> 6 And AirUt2.DecP(ARI.Dati.NCI) = 0 Then ' deve calcolare temperature e numero tubi e quindi il circuito
            ARI.NC = ARI.NT * ARI.NR

            If ARI.HalfRow Then ARI.NC = ARI.RealTotNT

            ARI.PrefixedCirc = ARI.NC
        End If

        If ARI.PrefixedCirc > 0 Then
            ' Unlike the cooling version, any prefixed count here forces MaxTubInSer to 1.
            ARI.MaxTubInSer = 1
            If ARI.PrefixedCirc < 1 Then
                ARI.NC = Int(ARI.NT * ARI.NR * ARI.PrefixedCirc + 0.5)
                ARI.BestCircuit = ARI.NC
            Else
                ARI.NC = ARI.PrefixedCirc
                ARI.BestCircuit = ARI.NC
            End If
        Else
            Call MinCircuitNum(ARI)
            ARI.BestCircuit = 1
            ' The heating search starts from PrecPower 0 and CalcPower -1, whereas cooling seeds
            ' PrecPower with -1.
            ARI.PrecPower = 0   ' Initialize
            ARI.CalcPower = -1
            ARI.DtPrec = 0

            If ARI.MinCircNum <= 1 Then
                ARI.MaxTubInSer = ARI.RealTotNT
            Else
                ARI.MaxTubInSer = Int((ARI.RealTotNT / ARI.MinCircNum) + 0.99)
            End If
            ARI.PrecCircNum = 0
        End If

    End Sub
    ''' <summary>
    ''' Resets the revision counters, loads the price codes only when CPRZ is set, and then fetches
    ''' the tube and fin codes.
    ''' </summary>
    Public Shared Sub PrelimDefs(ByRef ARI As AriType.Aridata)
        ' calculate first estimated TE TU of the air

        ARI.revisinput = 0
        ARI.revisione = 0

        If ARI.CPRZ Then
            publicPrezzi.LetturaCod(ARI)
        End If

        Call AirUtl.GetTubFinCodes(ARI)
    End Sub

    ''' <summary>
    ''' Computes the two-phase refrigerant pressure drop FreonDPW and converts it to a saturation
    ''' temperature drop.
    ''' </summary>
    Public Shared Sub FreonTubeSideParms(ByRef ARI As AriType.Aridata)
        Dim mdws As Single
        Dim swDPW As Single
        Dim NbDpw As Single
        Dim DpwB As Single
        Dim DpwG As Single
        Dim AdmFw As Single

        ' The total flow section is one tube section per circuit, so VW is the velocity in each
        ' tube.
        mdws = ARI.TubeSection * ARI.NC
        ARI.evapoXK = ARI.FreonPX * ARI.NC / ARI.NR
        ARI.VW = ARI.QW / mdws

        ARI.NumOfRey = ARI.TubParmP1 * ARI.VW

        '21/03 LO STESSO PER FREON EVAPORATION

        Dim VelWL As Single = ARI.VW * ARI.MeanLiqFract
        ' Gas velocity is the liquid-based velocity scaled by the liquid to gas density ratio.
        ARI.GasVelocity = ARI.VW * ARI.LiqDensity / ARI.GasDensity
        Dim VelWV As Single = ARI.GasVelocity * ARI.MeanGasFract
        ARI.MeanLiqRey = ARI.TubParmP1 * VelWL
        ARI.MeanGasRey = ARI.TubParmP2 * VelWV

        DpwB = ARI.TubParmPL * VelWL   'placeholder for DPW per liquido
        DpwG = ARI.DpParmP8 * VelWV    'ADMDPW  get DPW/M for gas
        NbDpw = 0
        ' Above a Reynolds number of 5000 each phase switches from the linear law to the 1.8-power
        ' law, and NbDpw counts how many phases did (0 to 2).
        If ARI.MeanLiqRey > 5000 Then
            DpwB = ARI.TubParmPT * VelWL ^ 1.8
            NbDpw = NbDpw + 1
        End If

        If ARI.MeanGasRey > 5000 Then
            DpwG = ARI.DpParmP9 * VelWV ^ 1.8
            NbDpw = NbDpw + 1
        End If

        swDPW = Sqrt(DpwG / DpwB)                         '29-10-97 
        ' Multiplier example: DpwG/DpwB of 4 gives swDPW 2, and with NbDpw 2, AdmFw = 1 + 2 + 2.5
        ' * 1.414, about 6.54, which is applied squared.
        AdmFw = 1 + swDPW + (0.5 + NbDpw) * Sqrt(swDPW)   '29-10-97

        ARI.FreonDPW = DpwB * AdmFw * AdmFw * ARI.TotEquivLen / ARI.NC

        If ARI.IsTurboFin Then
            If ARI.Geometria = 3 Then
                ARI.FreonDPW = ARI.FreonDPW * 1.05
            End If
        End If

        ' A term in velocity squared is added after the turbo-fin uplift, so that uplift does not
        ' scale it.
        ARI.FreonDPW = ARI.FreonDPW + ARI.DpParmP7 * ARI.VW * ARI.VW

        ARI.DeltaTDrop = ARI.FreonDPW / ARI.mH2oPerGrado


    End Sub
    ''' <summary>
    ''' Computes the log mean temperature difference DTM and also sets TempDiffer, which
    ''' MinCircuitNum reads for refrigerants.
    ''' </summary>
    Public Shared Sub HeatingDTM(ByRef ARI As AriType.Aridata)
        ARI.AirGC = 1.225 * ARI.CpAriaUmid * ARI.StdMCH
        ARI.TempDiffer = ARI.TE - ARI.T1

        ' The parallel or counter arrangement decides which air temperature pairs with each fluid
        ' end.
        If ARI.PARALLEL Then
            ARI.DU = ARI.TE - ARI.T1
            ARI.DeltaTEnt = ARI.TU - ARI.AirT2
        Else
            ARI.DU = ARI.TE - ARI.AirT2
            ARI.DeltaTEnt = ARI.TU - ARI.T1
        End If

        ' For refrigerants the entry difference becomes saturation minus inlet air, while DU keeps
        ' its value from above.
        If ARI.FreoNum > 0 Then
            ARI.TempDiffer = ARI.FluidSaturTemp - ARI.T1
            ARI.DeltaTEnt = ARI.TempDiffer
        End If

        ' Any non-positive end difference gives DTM 0. Ratios within 0.1% of 1 use the arithmetic
        ' mean, because Log of 1 would divide by 0. Otherwise 40 and 10 give 30 / ln 4, about
        ' 21.6.
        If ARI.DeltaTEnt <= 0 Or ARI.DU <= 0 Then
            ARI.DTM = 0
        ElseIf Abs(ARI.DeltaTEnt / ARI.DU - 1) < 0.001 Then
            ARI.DTM = (ARI.DeltaTEnt + ARI.DU) / 2
        Else
            ARI.DTM = (ARI.DeltaTEnt - ARI.DU) / Log(ARI.DeltaTEnt / ARI.DU)
        End If
    End Sub
    ''' <summary>
    ''' Estimates the fewest parallel circuits that keep the tube-side pressure drop within the
    ''' allowed value. The result is not rounded and may be fractional.
    ''' </summary>
    Public Shared Sub MinCircuitNum(ByRef ARI As AriType.Aridata)
        Dim DtCalc As Single
        Dim CircCalc As Integer

        If ARI.FreoNum > 0 Then
            ' For refrigerants, the allowed drop is the available temperature difference turned
            ' into head through mH2oPerGrado.
            ARI.FreonDPW = ARI.TempDiffer * ARI.mH2oPerGrado
            ARI.MinCircNum = (ARI.DpParmP9 * ARI.TotEquivLen / ARI.FreonDPW * (ARI.QW * ARI.LiqDensity / ARI.GasDensity * ARI.MeanGasFract / ARI.TubeSection) ^ 1.8) ^ 0.35714285714285715               '2 / 7

        ElseIf ARI.IsGlycol Then
            ARI.MinCircNum = (ARI.TubParmPT * ARI.TotEquivLen / ARI.MaxDPW * (ARI.QW / ARI.TubeSection) ^ 1.8) ^ 0.35714285714285715              '2 / 7
            ARI.VW = ARI.QW / (ARI.MinCircNum * ARI.TubeSection)
            ARI.NumOfRey = ARI.TubParmP1 * ARI.VW

            ' If the turbulent estimate gives a Reynolds number below 1500, the count is
            ' recomputed with the linear law and a square root.
            If ARI.NumOfRey < 1500 Then
                ARI.MinCircNum = (ARI.TubParmPL * ARI.TotEquivLen / ARI.MaxDPW * ARI.QW / ARI.TubeSection) ^ 0.5   '1 / 2
            End If
        Else
            ' dpw0 is already calculated in ariout
            ARI.MinCircNum = (ARI.DPW0 * ARI.TotEquivLen / ARI.MaxDPW * (ARI.QW / ARI.TubeSection) ^ 1.78) ^ 0.3597122302158274 ' 250 / 695

            ' Above a TE of 100 a velocity cap also applies; e.g. TE 120 gives DtCalc of about
            ' 1.28. The circuit count it implies replaces MinCircNum only when it is larger.
            If ARI.TE > 100 Then
                DtCalc = 9377 / ARI.TE ^ 1.859
                CircCalc = CInt(ARI.QW / ARI.TubeSection / DtCalc)
                If CircCalc > ARI.MinCircNum Then ARI.MinCircNum = CircCalc
            End If
        End If

    End Sub
    ''' <summary>
    ''' Flags CircNotPossib when circuits have too few tubes in series, and sets error 056 or 057.
    ''' </summary>
    Public Shared Sub ChechCircuits(ByRef ARI As AriType.Aridata)
        '
        'code a rate 950927
        '   this is to prevent bad circuiting more rows
        '   or more then none tubes in parallel
        Dim cirnt As Single


        ARI.CircNotPossib = 0
        If ARI.NC <= 0 Then
            ARI.CircNotPossib = -1
        Else
            ' Tubes per circuit are rounded half up; e.g. NR 4, NT 20 and NC 30 give 2.67 and then
            ' 3.
            cirnt = ARI.NR * ARI.NT / ARI.NC
            If ARI.HalfRow Then
                cirnt = ARI.RealTotNT / ARI.NC
            End If

            cirnt = Fix(cirnt + 0.5)

        End If
        ' Geometry 2 needs at least 2 tubes per circuit; 6 to 8 rows need at least 4, and 9 to 12
        ' rows need at least 6.
        If ARI.Geometria = 2 Then
            If cirnt < 2 Then ' tubi in parallelo troppi
                ARI.CircNotPossib = -1
            End If
            If ARI.NR < 6 Then ' aleta piccola
            ElseIf ARI.NR > 12 Then
            ElseIf ARI.NR > 8 And cirnt < 6 Then
                ARI.CircNotPossib = -1   ' tubi in parallelo troppi
            ElseIf cirnt < 4 Then
                ARI.CircNotPossib = -1  ' tubi in parallelo troppi
            End If
        Else

            If ARI.TubMat > 4 And ARI.NC > ARI.NT * 2 Then
                ARI.CircNotPossib = -1 ' tubi in parallelo troppi
            End If

            If cirnt < 2 And ARI.FluidoInt <> 3 Then
                ARI.CircNotPossib = -1 ' tubi in parallelo troppi
            End If

            ' Other geometries need at least 4 tubes per circuit only for 9 to 12 rows.
            If ARI.NR < 9 Or ARI.NR > 12 Then ' aleta piccola
            ElseIf cirnt < 4 Then
                ARI.CircNotPossib = -1  ' tubi in parallelo troppi
            End If
        End If
        '

        '  test Double ax Check required controll TA
        ARI.CircEDOk = -1

        ' ConclusiveSection is the routine here that sets FunctionString to "ED", so these checks
        ' depend on it having run. They use the unrounded ratio; e.g. NR 8 needs at least Int(4.5)
        ' = 4 tubes per circuit.
        If Trim$(ARI.FunctionString) = "ED" Then
            'errore 1.3999.. accettato con numero decimale di righe
            If ARI.Geometria <> 2 Then
                If (ARI.NR * ARI.NT / ARI.NC) < 3.5 Then
                    ARI.CircEDOk = 0
                    ARI.CircNotPossib = -1
                ElseIf (ARI.NR > 6) And ((ARI.NR * ARI.NT / ARI.NC) < Int(ARI.NR / 2 + 0.5)) Then
                    ARI.CircEDOk = 0
                    ARI.CircNotPossib = -1
                End If
            Else
                If (ARI.NR * ARI.NT / ARI.NC) < 3.5 Then
                    ARI.CircEDOk = 0
                    ARI.CircNotPossib = -1
                ElseIf (ARI.NR > 3) And ARI.NC > ARI.NT Then
                    ARI.CircEDOk = 0
                    ARI.CircNotPossib = -1
                End If
            End If
            ''28-03-2001


            If RTrim$(ARI.REGISTRATION.Cliente) = "STA" And ARI.TubMat < 3 Then
                ' The circuits-per-distributor limit is 36 for one registered client value with
                ' TubMat below 3, and 24 otherwise. NCGas 0 is replaced by 1 only on the 24 path.
                If ARI.NC / ARI.NCGas > 36 Then     '/rf
                    ARI.ErCode = "056"
                    ARI.ErMesg = "split circuiting in more distributors"
                    ARI.CircEDOk = 0
                    ARI.CircNotPossib = -1
                End If
            Else
                If ARI.NCGas = 0 Then
                    ARI.NCGas = 1
                End If
                If ARI.NC / ARI.NCGas > 24 Then     '/rf
                    ARI.CircEDOk = 0
                    ARI.CircNotPossib = -1
                    ARI.ErCode = "056"
                    ARI.ErMesg = "split circuiting in more distributors"
                End If
            End If
        End If
        If ARI.CircNotPossib Then
            ' The generic 057 is set only when no earlier step has left a code, so an existing
            ' code and message are kept.
            If ARI.ErCode = "" Then
                ARI.ErCode = "057"
                ARI.ErMesg = " circuiting not possible"
            End If
        End If

    End Sub
    ''' <summary>
    ''' The flags are reset on every call. If both limits are exceeded, the water message overwrites
    ''' the steam one in ErCode and ErMesg.
    ''' </summary>
    Public Shared Sub ChechVelocity(ByRef ARI As AriType.Aridata)
        ARI.WaterHighVel = 0
        ARI.SteamHighVel = 0

        If ARI.FluidoInt = 3 And ARI.GasVelocity > 18 Then '/RF pre gas
            ARI.ErCode = "058"
            ARI.ErMesg = "Steam high velocity"
            ARI.SteamHighVel = -1
        End If
        If ARI.FreoNum = 0 And Not ARI.IsGlycol And ARI.VW > 2.3 Then
            ARI.ErCode = "059"
            ARI.ErMesg = "high Water velocity"
            ARI.WaterHighVel = -1
        End If
    End Sub

    Public Shared Sub ConclusiveSection(ByRef ARI As AriType.Aridata)

        ' Fluid codes 1, 5 and 7 or more are classed by temperature. When T1 equals TE no branch
        ' matches and FunctionString keeps its previous value; codes 0, 6 and negatives fall to
        ' "OD".
        If ARI.FluidoInt = 1 Or ARI.FluidoInt = 5 Or ARI.FluidoInt > 6 Then   'di calcolo
            If ARI.T1 > ARI.TE Then ' cooling
                ARI.FunctionString = "AR" ' allarcatore di scambiatore contiene logica
            ElseIf (ARI.T1 < ARI.TE) And (ARI.TE > 110) Then
                ARI.FunctionString = "AS" '/rf
            ElseIf (ARI.T1 < ARI.TE) And (ARI.TE <= 110) Then
                ARI.FunctionString = "AC"  '/rf
            End If
        ElseIf ARI.FluidoInt = 3 Then
            ARI.FunctionString = "VA"
        ElseIf ARI.FluidoInt = 4 Then
            If (ARI.T1 < ARI.AirT2) Then
                ARI.FunctionString = "CO"
            Else
                ARI.FunctionString = "ED"   '/rf
                ' CoilFeedCode 2 is set in IntroductiveSection when Ricircolo is neither 0 nor 1.
                If ARI.CoilFeedCode = 2 Then
                    ARI.FunctionString = "P"
                End If
            End If
        ElseIf ARI.FluidoInt = 2 Then
            ARI.FunctionString = "FS"
        Else
            ARI.FunctionString = "OD"
        End If

        '  DEBUG: CODE ERROR:   FACTUR 930414
        ' if there is NR * HALFTUBEHEIGHT, power and velocity are not correct 
        'DEBUG : CODE ERROR :  set at 1 ROW AND PSYCORRECTION(1)

        If ARI.ExecAriCalc Then
            ARI.DPAmmH2O = ARI.AirPressDrop
        Else
            ARI.DPAmmH2O = ARI.AirPressDrop / ARI.PRESS
            ' For a single row with half tubes, the drop is scaled by (NT / (NT + HalfTubeHeight))
            ' raised to DpaVelExpo; e.g. NT 20 and 1 half tube give 0.952 to that power.
            If ARI.NR = 1 And ARI.HalfTubeHeight <> 0 Then
                ARI.DPAmmH2O = ARI.NT / (ARI.NT + ARI.HalfTubeHeight)
                ARI.DPAmmH2O = ARI.AirPressDrop / ARI.PRESS * (ARI.DPAmmH2O ^ ARI.DpaVelExpo)
            End If
        End If


        ' A near-zero CalcPower yields 999. Otherwise rows are scaled only when ExecAriCalc is 0,
        ' e.g. 4 * 20000 / 16000 = 5, and otherwise NrReq is left unchanged.
        If ARI.CalcPower <= 0.000001 Then ARI.NrReq = 999 Else If ARI.ExecAriCalc = 0 Then ARI.NrReq = ARI.NR * ARI.ReqPowerKcalh / ARI.CalcPower

        If ARI.HalfRow Then
            ' The halving also applies to 999, giving 499.5.
            ARI.NrReq = ARI.NrReq / 2
        End If

        ARI.T2Reqrd = ARI.AirT2

        ARI.UR2R = ARI.UR2
        ARI.UmidRel2 = ARI.UR2

        If ARI.FreoNum > 0 Then ' calcolo dpw in mH2o '/rf

            ARI.DPWmH2O = ARI.FreonDPW

            If Trim$(ARI.RefrigNam) = "STEAM" Then
                ' For steam the reported tube velocity is the vapour velocity.
                ARI.VW = ARI.GasVelocity
            End If

        End If

        If ARI.RC > 0 And ARI.PA <> 0.001 Then
            If ARI.RC < 0.2 Then
                ARI.ErCode = "060"
                ARI.ErMesg = "Due to low RC, cooling coil selection not possible "
                If ARI.RDT Then
                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Prepares one pass for the current fin spacing: it sets fouling, row range, prefixed
    ''' circuits, fluid properties, the refrigerant feed mode and the water drop constant DPW0.
    ''' </summary>
    Public Shared Sub IntroductiveSection(ByRef ARI As AriType.Aridata)
        Dim DiamAle As String
        Dim inptf As Single


        If Not ARI.IsFixedFinSpac Then
            ' The fin spacing is the next entry of the spacing table, offset by IDX1.
            ARI.PA = ARI.FinSpcs.Vals(ARI.FinSpacIDX + ARI.FinSpcs.IDX1) ' next finspacing input by calling sub
        End If

        ' Dati.PA is swapped to the current spacing only while CalcSpessAleStd runs, then restored
        ' from DiamAle.
        If UCase$(Left$(ARI.Dati.SpessAle, 1)) = "F" Then
            DiamAle = ARI.Dati.PA
            ARI.Dati.PA = Format$(ARI.PA, "0.0")
            ARI.YF = FinsC.CalcSpessAleStd(ARI)
            ARI.Dati.PA = DiamAle
        End If

        Call AirUt3.SurfaceFactor(ARI)
        Call AirUt3.FreonPrelim(ARI)


        If ARI.CicloStampa And Not ARI.IsFixedFinSpac And Not ARI.CicloStampaMultipla Then

            If ARI.Overall Then
                ARI.ErCode = "062"
                ARI.ErMesg = "FIX FIN SPACE TO PRINT WITH FIXED Overall DIMENSION"
                ' CODE " PRINT - FORCE DRAWING DIMENSION "
            End If
        End If

        ' Any message already present, including one from an earlier routine, stops the setup
        ' here.
        If ARI.ErMesg.Trim() <> "" Then Exit Sub

        ARI.PrefixedCirc = AirUt2.DecP(ARI.Dati.NCI)  '/rf
        ARI.NR1 = 1 ' row number

        ARI.HalfRow = 0

        ' Rows are searched from 1 to 40, unless ResaMax pins both ends to NrInput or a print
        ' cycle pins them to the stored solution.
        If ARI.ResaMax Then
            ARI.NR1 = ARI.NrInput
        End If

        ARI.NR2 = 40
        If ARI.ResaMax Then
            ARI.NR2 = ARI.NrInput
        End If

        If ARI.CicloStampa And Not ARI.IsFixedFinSpac And Not ARI.CicloStampaMultipla Then
            ARI.NR1 = ARI.Solution(ARI.FinSpacIDX).NR
            ARI.NR2 = ARI.NR1 '/rf
            ARI.PrefixedCirc = ARI.Solution(ARI.FinSpacIDX).NC '/rf
        End If

        ARI.FoulingFac = AirUt2.DecP(ARI.Dati.FF)

        If ARI.SIUnits Then
            ' In SI units the fouling factor is divided by 0.86.
            ARI.FoulingFac = ARI.FoulingFac / 0.86
        End If

        If RTrim$(ARI.FinMatNam) = "Aluver" Then
            ARI.FoulingFac = ARI.FoulingFac + 0.0002
        End If
        ARI.UR2 = 0
        ARI.IA = ARI.IA
        ARI.NC = 0

        ' Water with neither a maximum drop nor prefixed circuits cannot be sized, so error 061 is
        ' raised and the property setup is skipped.
        If ARI.FreoNum = 0 And ARI.MaxDPW = 0 And ARI.PrefixedCirc = 0 Then

            ARI.ErCode = "061" ' manca dp max
            ARI.ErMesg = "ATTENTION : missing DpW MaxVal"

        Else
            ' Properties default to 1 for water, and fluid codes 2 or above 4 replace them, with
            ' viscosity divided by 100.
            ARI.IsGlycol = 0
            ARI.LiqHeatCapac = 1
            ARI.LiqDensity = 1
            ARI.ViscoPoise = 1
            ARI.LiqConduct = 1

            If ARI.FluidoInt = 2 Or ARI.FluidoInt > 4 Then
                ARI.LiqHeatCapac = ARI.CalSpecif
                ARI.LiqDensity = ARI.PesoSpecif
                ARI.ViscoPoise = ARI.VIS / 100 ' in poise
                ARI.LiqConduct = ARI.LiqConductiv
                ARI.IsGlycol = -1
            End If
            ARI.CoilFeedCode = 0


            If ARI.FreoNum > 0 Then  'gestione coil refrig
                ARI.CoilFeedCode = 1

                inptf = AirUt2.DecP(ARI.Dati.Ricircolo)

                If ARI.HeatOrCool = 1 Then
                    ' freon serpentine pre heating gas only pre heating
                    ARI.GasInFract = 1
                    ARI.GasOutFract = 0
                ElseIf inptf <> 1 And inptf <> 0 Then
                    ARI.CoilFeedCode = 2
                    If ARI.TU > ARI.TE Then ARI.TU = ARI.TE
                    ARI.GasOutFract = 1 / inptf
                Else
                    ARI.GasOutFract = 1
                End If
            End If

            ' A nonzero DATIFIX result sets only ErMesg, without an ErCode.
            If Calc4.DATIFIX(ARI) Then
                ARI.ErMesg = "coil type"
            Else
                ARI.DPW0 = ARI.WaterDpCosHeating
                If ARI.HeatOrCool = 2 Then
                    ARI.DPW0 = ARI.WaterDpCosCooling
                    If ARI.TE > 25 Then
                        ' Above a TE of 25 cooling blends both constants; e.g. 2 and 8 give
                        ' 16^0.51, about 4.11.
                        ARI.DPW0 = (ARI.WaterDpCosHeating * ARI.WaterDpCosCooling) ^ 0.51
                    End If
                End If
            End If
        End If
    End Sub

End Class
