' Computes refrigerant-side properties, air-side pressure drop, face parameters and coil power,
' all by reading and writing fields of one Aridata record passed ByRef. FreonPropCalc fills
' densities, viscosities, heat capacity, latent heat and FreonPX, CondP01 and NussParm.
' CondenserPower and EvaporatorPower combine these with surface and temperature fields into
' GlobalU and CalcPower through a log-mean temperature difference. CalcFaceParms sets VaStd and
' HfExternal, which CalcDPAria's correlation branch and CondenserPower read. CrossFlowPower reuses
' the GlobalU left by an earlier power routine.
Option Strict Off
Imports System
Imports System.Math

Partial Public Class Calc3

    ' ' '===========================================
    ' '= Properties of refrigerating fluid         = 
    ' '===========================================
    Public Shared Sub FreonPropCalc(ByRef ARI As AriType.Aridata)

        ' FreoNum 0 leaves every field untouched, including the tube and heat-transfer parameters
        ' at the end.
        If ARI.FreoNum = 0 Then Exit Sub
        ' With IsRefrSpec the properties come from AirUt3.DatiR13B1 instead of the built-in rows.
        ' A non-blank ErMesg stops the routine before the shared tail.
        If ARI.IsRefrSpec Then
            AirUt3.DatiR13B1(ARI)
            If Not (ARI.ErMesg.Trim = "") Then
                Exit Sub
            End If
        Else
            'Tahblx,    Tcblx,     Pcblx,  Dcblx,    b,   Dltb0,   Gamb0,   Bb0,       C1,      C2,        C3,   T0al,    D0al,   mpa1,   mpa2,  mpa3,  mpa4, t50al, t60al, t70al, t80al, fluid 
            '9999     9999       99.999  99999     999  999.9   999.9     9999      999.99   999.9      999.99   999.9999  99999.9 999.999 999.999  99.99   999   999   999   999   999   999 !NH3
            '129 164  373  536 10017 2198 246.4  831  426 1886 275 1070   31 8.129 101.27 100.60   102 212 260 190 226 R134a
            '118 147  327  613  9345 2038 248.5  701  466 1882 284  790   41   5.9    120 111.5    121 194 161 137 160 R12  
            '120 153  373  536  9916 2089   252  980  617 1755 272 1050   72   8.7   92.5   96.0   86.5 212 260 146 174 R22  
            '119 150  380  536  9313 1839   244  769  900 1894 292  810   50  6.75   78.7   90.1  111.6 210 205 159 186 R502 
            '91  129  677  331 10605 2225   244 4977 2294 1788 125 4300    0 46.55  134.7  132.4     17 920 173 522 522 NH3  
            '94  130 18.2 1850 11733 3839   228 4709 3459 3151 148 4930 -125 61.44  403.1  374.0     18 805 240 450 450 STEA
            Dim REFRIGNAM(6) As String
            Dim SREFR As String
            Dim TABLEND, SVISC0, VISCLIQ0, VALBIS, LIQDNS0, VALDELTA, GPARAM As Single
            Dim BPARAM, RPARAM, TEMPK0, PACEL, BLOB, BLOB1, BLOB2 As Single
            Dim TPCC, LIQVOL, RACEL, EXPRTYP, PCOL, UNITCODE, REFRTYP As Single
            Dim TEMPK, DSUPPL, EXPARG, BROVN, DSTUB, DJBIS, RTAV As Single

            ' FreoNum indexes this array directly, so it must be 1 to 6. Element 0 is never
            ' filled.
            REFRIGNAM(6) = "129 164  373  536 10017 2198 246.4  831  426 1886 275 1070   31 8.129 101.27 100.6   102 212 260 190 226 R134a"
            REFRIGNAM(1) = "118 147  327  613  9345 2038 248.5  701  466 1882 284  790   41   5.9    120 111.5   121 194 161 137 160 R12  "
            REFRIGNAM(2) = "120 153  373  536  9916 2089   252  980  617 1755 272 1050   72   8.7   92.5    96  86.5 212 260 146 174 R22  "
            REFRIGNAM(3) = "119 150  380  536  9313 1839   244  769  900 1894 292  810   50  6.75   78.7  90.1 111.6 210 205 159 186 R502 "
            REFRIGNAM(4) = " 91 129  677  331 10605 2225   244 4977 2294 1788 125 4300    0 46.55  134.7 132.4    17 920 173 522 522 NH3  "
            REFRIGNAM(5) = " 94 130 18.2 1850 11733 3839   228 4709 3459 3151 148 4930 -125 61.44  403.1   374    18 805 240 450 450 STEAM"

            '       <==  caratteristiche del refrigerante  ==>

            '           - parametri caratteristici del liquido 
            SREFR = REFRIGNAM(ARI.FreoNum)
            ' Fields are cut by fixed column position, not by spaces, so each start and width must
            ' match the row layout. For example, columns 1-4 of the first row are "129 ", giving
            ' 129.
            TABLEND = CSng(Val(Mid(SREFR, 1, 4)))
            SVISC0 = CSng(Val(Mid(SREFR, 5, 4)))
            VISCLIQ0 = CSng(Val(Mid(SREFR, 9, 5)))
            VALBIS = CSng(Val(Mid(SREFR, 14, 5)))
            LIQDNS0 = CSng(Val(Mid(SREFR, 19, 6)))
            VALDELTA = CSng(Val(Mid(SREFR, 25, 5)))
            GPARAM = CSng(Val(Mid(SREFR, 30, 6)))
            BPARAM = CSng(Val(Mid(SREFR, 36, 5)))
            RPARAM = CSng(Val(Mid(SREFR, 41, 5)))
            TEMPK0 = CSng(Val(Mid(SREFR, 46, 5)))
            PACEL = CSng(Val(Mid(SREFR, 51, 4)))
            BLOB = CSng(Val(Mid(SREFR, 55, 5)))
            BLOB1 = CSng(Val(Mid(SREFR, 60, 5)))
            BLOB2 = CSng(Val(Mid(SREFR, 65, 6)))
            TPCC = CSng(Val(Mid(SREFR, 71, 7)))
            LIQVOL = CSng(Val(Mid(SREFR, 78, 6)))
            RACEL = CSng(Val(Mid(SREFR, 84, 6)))
            EXPRTYP = CSng(Val(Mid(SREFR, 90, 4)))
            PCOL = CSng(Val(Mid(SREFR, 94, 4)))
            UNITCODE = CSng(Val(Mid(SREFR, 98, 4)))
            REFRTYP = CSng(Val(Mid(SREFR, 102, 4)))
            ARI.RefrigNam = Trim(Mid(SREFR, 106, 5))

            '           - parametri dipendenti dalla temperatura   
            TEMPK = ARI.FluidSaturTemp + 273
            ' This is linear in saturation temperature, running from TABLEND at 0 °C to SVISC0 at
            ' 100 °C, then scaled by 1e-4.
            ARI.GasViscoPoise = ((SVISC0 - TABLEND) * ARI.FluidSaturTemp * 0.01 + TABLEND) * 0.0001
            ARI.ViscoPoise = VISCLIQ0 * 0.0001 * Exp(VALBIS / TEMPK)

            ' BROVN has the form exp(a - b/(c+t)). Exp(EXPARG/DSUPPL)-1 is close to b/(c+t)², so
            ' mH2oPerGrado approximates ten times the per-degree slope of BROVN.
            DSUPPL = GPARAM + ARI.FluidSaturTemp
            EXPARG = VALDELTA / DSUPPL
            BROVN = Exp(LIQDNS0 * 0.001 - EXPARG)
            ARI.mH2oPerGrado = 10 * BROVN * (Exp(EXPARG / DSUPPL) - 1)
            ' This must run before BROVN is divided by 1.033 on the next line. Moving that
            ' division earlier would change GasDensity, and through it LiqDensity.
            ARI.GasDensity = BROVN / (TEMPK * (BPARAM * 0.001 - RPARAM * 0.1 * Exp(-TEMPK0 / TEMPK)))
            BROVN = BROVN / 1.033
            ' EXPRTYP and PCOL are rescaled in place. LiqHeatCapac, DJBIS and GasInFract all rely
            ' on the scaled values.
            EXPRTYP = EXPRTYP * 0.001
            PCOL = PCOL * 0.001
            ARI.LiqConduct = (BLOB - BLOB1 * ARI.FluidSaturTemp * 0.1) * 0.0001
            DSTUB = LIQVOL + 273
            ' The cube root and the power in the next line need TEMPK not above DSTUB. With a
            ' negative base, ^ returns NaN.
            ARI.LiqDensity = ARI.GasDensity + PACEL * ((DSTUB - TEMPK) ^ 0.333) * 0.001
            ARI.LiqHeatCapac = EXPRTYP / ((1 - TEMPK / DSTUB) ^ PCOL)
            ' TPCC minus the saturation temperature must be non-negative for the same reason.
            ARI.EvapoDeltEnt = BLOB2 * ((TPCC - ARI.FluidSaturTemp) ^ 0.38)

            ' DJBIS is the exponent produced by integrating LiqHeatCapac over temperature, as
            ' GasInFract below does.
            DJBIS = 1 - PCOL
            RTAV = (ARI.FluidSaturTemp + ARI.TU) / 2
            ' This is linear in RTAV: UNITCODE·0.001 at 0 °C, reaching REFRTYP·0.001 at 100 °C.
            ARI.CpRefGas = ((REFRTYP - UNITCODE) * 0.00001 * RTAV + UNITCODE * 0.001)
            ' The result is latent heat plus gas superheat from saturation to TU. It is replaced
            ' on the HeatOrCool = 2 path.
            ARI.FreonDJ = ARI.EvapoDeltEnt + ARI.CpRefGas * (ARI.TU - ARI.FluidSaturTemp)

            ' Both viscosities are scaled once here, after their raw values were used above. All
            ' later uses see the scaled values.
            ARI.ViscoPoise = ARI.ViscoPoise * 0.01
            ARI.GasViscoPoise = ARI.GasViscoPoise * 0.01

            If ARI.HeatOrCool = 2 Then

                ' This equals the liquid's sensible heat from TU up to saturation (the integral of
                ' LiqHeatCapac) divided by EvapoDeltEnt. It gives the vapor fraction already
                ' present at inlet.
                ARI.GasInFract = ((1 - TEMPK / DSTUB) ^ DJBIS - (1 - (ARI.TU + 273) / DSTUB) ^ DJBIS) * EXPRTYP / (ARI.EvapoDeltEnt * DJBIS) * DSTUB

                ' FreonDJ becomes the latent heat times the vapor fraction gained between
                ' GasInFract and the preset GasOutFract.
                ARI.FreonDJ = ARI.EvapoDeltEnt * (ARI.GasOutFract - ARI.GasInFract)

                ' When the recirculation factor exceeds 1.01 and TU is below saturation, the inlet
                ' fraction is zeroed. The duty becomes latent plus liquid sensible heat, divided
                ' by that factor.
                If AirUt2.DecP(ARI.Dati.Ricircolo) > 1.01 Then 'siamo in configurazione ricircolo
                    'Così com'è ora in case di saturazione ovviamente trascura il sottoraffreddamento 
                    'dovute alla caduta di pressione
                    If ARI.TU < ARI.FluidSaturTemp Then
                        ARI.GasInFract = 0
                        ARI.FreonDJ = (ARI.EvapoDeltEnt + ARI.LiqHeatCapac * (ARI.FluidSaturTemp - ARI.TU)) / AirUt2.DecP(ARI.Dati.Ricircolo)
                    End If
                End If
            End If
        End If

        ' Both property paths reach this point. TubParmCalc must run first because TubParmF1 and
        ' TubParmF2 are divisors just below.
        AirUt3.TubParmCalc(ARI)
        ARI.TubParmP2 = 10 * ARI.GasDensity * ARI.CoilTubeDiamIn / ARI.GasViscoPoise
        ARI.DpParmP8 = 1.45 * ARI.GasViscoPoise / ARI.TubParmF1
        ARI.DpParmP9 = 0.229 * ARI.GasDensity ^ 0.8 * ARI.GasViscoPoise ^ 0.2 / ARI.TubParmF2
        ' This grows with the vapor fraction change and with the liquid-to-gas density ratio minus
        ' one.
        ARI.DpParmP7 = 0.051 * ARI.LiqDensity * (ARI.GasOutFract - ARI.GasInFract) * (ARI.LiqDensity / ARI.GasDensity - 1)
        ARI.MeanGasFract = (ARI.GasInFract + ARI.GasOutFract) / 2
        ARI.MeanLiqFract = 1 - ARI.MeanGasFract

        Dim RISOFF As Single
        RISOFF = ARI.IA / 1000
        ' IA is divided by 1000 before use. This FreonPX is later overwritten when HeatOrCool = 1.
        ARI.FreonPX = 425 * ARI.FreonDJ / (ARI.NT * RISOFF)
        ARI.NussParm = ARI.LiqConduct / (ARI.CoilTubeDiamIn * 0.001)

        ' This 1.27 factor applies whenever FreoNum is 1, on either property path.
        If ARI.FreoNum = 1 Then ARI.NussParm = ARI.NussParm * 1.27

        'Freon-side Heat Transfer Coefficient for Condensing Freon
        If ARI.HeatOrCool = 1 Then
            Dim PRANTLNB, NUSSELTNB As Single
            ' These two groups feed both the condensing FreonPX and CondP01, which CondenserPower
            ' later uses.
            PRANTLNB = 360 * ARI.ViscoPoise * ARI.LiqHeatCapac / ARI.LiqConduct
            NUSSELTNB = ARI.LiqConduct * 1000 / ARI.CoilTubeDiamIn
            ARI.FreonPX = 0.012 * PRANTLNB ^ 0.43 * NUSSELTNB * (1 + Sqrt(ARI.LiqDensity / ARI.GasDensity))
            ARI.CondP01 = PRANTLNB ^ 0.4 * NUSSELTNB ^ 1.2 * (ARI.EvapoDeltEnt / ARI.LiqHeatCapac) ^ 0.2
        End If

    End Sub

    ' ' '=======================================
    ' ' '= Calc air side pressure drop (mm.w.c.)      = 
    ' ' '=======================================
    Public Shared Sub CalcDPAria(ByRef ARI As AriType.Aridata)

        Dim FRC, DpaDT As Single
        Dim BLOB1, DPSL2 As Single

        If ARI.ExecAriCalc Then
            If ARI.Geometria = 10 Then
                ARI.AirPressDrop = ARI.DPAJ / 9.81 * 0.95
                AriType.DPariaSecca = AriType.DPariaSecca * 0.95
                AriType.DPariacalc = AriType.DPariacalc * 0.95
                ' Both special cases first divide out the common 0.95 and then apply their own
                ' factor.
                If RTrim(ARI.REGISTRATION.Cliente) = "AHRI" Or ARI.Dati.ConstrOpt1 = "9" Then '16/06/2016
                    ARI.AirPressDrop = ARI.AirPressDrop / 0.95
                    AriType.DPariaSecca = AriType.DPariaSecca / 0.95
                    AriType.DPariacalc = AriType.DPariacalc / 0.95

                    ' The row factor is capped: NR 4 gives 1.12, and NR 6 or more gives 1.18.
                    BLOB1 = 1 + ARI.NR * 0.03
                    If BLOB1 > 1.18 Then BLOB1 = 1.18

                    ARI.AirPressDrop = ARI.AirPressDrop * BLOB1
                    AriType.DPariaSecca = AriType.DPariaSecca * BLOB1
                    AriType.DPariacalc = AriType.DPariacalc * BLOB1
                ElseIf RTrim(ARI.REGISTRATION.Cliente) = "EUROVENT" Or ARI.Dati.ConstrOpt1 = "8" Then '16/06/2016
                    ARI.AirPressDrop = ARI.AirPressDrop / 0.95
                    AriType.DPariaSecca = AriType.DPariaSecca / 0.95
                    AriType.DPariacalc = AriType.DPariacalc / 0.95
                    ' Below 0.9 the drop grows 3% per row; above 0.9 it is cut by 3%. An RC of
                    ' exactly 0.9 leaves it unchanged.
                    If ARI.RC < 0.9 Then
                        ARI.AirPressDrop = ARI.AirPressDrop * (1 + ARI.NR * 0.03)
                        AriType.DPariaSecca = AriType.DPariaSecca * (1 + ARI.NR * 0.03)
                        AriType.DPariacalc = AriType.DPariacalc * (1 + ARI.NR * 0.03)
                    ElseIf ARI.RC > 0.9 Then
                        ARI.AirPressDrop = ARI.AirPressDrop * 0.97
                        AriType.DPariaSecca = AriType.DPariaSecca * 0.97
                        AriType.DPariacalc = AriType.DPariacalc * 0.97
                    End If
                End If
            Else
                ARI.AirPressDrop = ARI.DPAJ / 9.81
            End If
        Else
            ' AirT2 is derived from the duty unless an off temperature was given. It feeds the
            ' mean-temperature multiplier below.
            If ARI.HeatOrCool = 2 Then
                If Not ARI.IsWithAirOffTemp Then ARI.AirT2 = ARI.T1 - ARI.ReqPowerKcalh / ARI.AirGC
            End If

            If ARI.Geometria = 10 Then
                BLOB1 = ARI.DPST * ARI.NR
                DPSL2 = ARI.DPSW * ARI.NR
                ARI.AirPressDrop = BLOB1
                If ARI.HeatOrCool = 2 Then
                    ' FRC = 2·RC - 1 is clamped to 0..1. An RC of 0.5 or less uses only DPSL2, an
                    ' RC of 1 only BLOB1, and an RC of 0.75 an equal mix.
                    FRC = 2 * ARI.RC - 1
                    If FRC < 0 Then FRC = 0
                    If FRC > 1 Then FRC = 1
                    ARI.AirPressDrop = BLOB1 * FRC + DPSL2 * (1 - FRC)
                End If
                ARI.AirPressDrop = ARI.AirPressDrop / 9.81

                'NON uso CalcHf fonitù da Slc o SLC3 perchè non rispettiamo lì specifiche EUROVENT 
                ARI.AirPressDrop = ARI.AirPressDrop * 0.83
            Else

                ' This power law uses VaStd from CalcFaceParms.
                ARI.AirPressDrop = ARI.ExtSurfFact * ARI.DpaBaseCost * ARI.VaStd ^ ARI.DpaVelExpo * ARI.NR ^ ARI.DpaNrExpo

                If ARI.HeatOrCool = 2 Then
                    FRC = ARI.RC
                    If FRC < ARI.DpaMinRc Then FRC = ARI.DpaMinRc
                    ' The drop rises as RC falls, and the DpaMinRc floor bounds the factor. For
                    ' example, RC 0.5 gives about 3.14.
                    DpaDT = FRC ^ (-1.65)
                    ARI.AirPressDrop = ARI.AirPressDrop * DpaDT
                End If
            End If

            '------------moltiplicatore per temp media aria---------------
            ARI.AirPressDrop = ARI.AirPressDrop * (273 + (ARI.AirT2 + ARI.T1) / 2) / 288
            '-------moltiplicatore per riga incolonnata pitch 30------------
            If Trim(ARI.PASSO) = "P30-16" Then ARI.AirPressDrop = ARI.AirPressDrop * 0.9
            ' These multipliers apply only on exact trimmed matches of PASSO.
            If Trim(ARI.PASSO) = "P60-16" Then ARI.AirPressDrop = ARI.AirPressDrop * 0.8
        End If

        ' The drop is rescaled by the gap ratio (PA - BLOB1)/(PA - YF) raised to DpaVelExpo. When
        ' YF equals BLOB1 the factor is 1.
        If ARI.PA <> 0.001 Then
            BLOB1 = ARI.SpessAleStd
            If ARI.Geometria = 10 Then BLOB1 = 0.25 '05/10/2016

            ARI.AirPressDrop = ARI.AirPressDrop * ((ARI.PA - BLOB1) / (ARI.PA - ARI.YF)) ^ ARI.DpaVelExpo
            ARI.DPariaSecca = ARI.DPariaSecca * ((ARI.PA - BLOB1) / (ARI.PA - ARI.YF)) ^ ARI.DpaVelExpo
        End If
    End Sub

    ' ' '============================================
    ' ' '= Calc Face Area and real air velocity     = 
    ' ' '============================================
    Public Shared Sub CalcFaceParms(ByRef ARI As AriType.Aridata)

        ' The 1,000,000 divisor turns the product of two mm lengths into m². VaStd then converts
        ' an hourly flow to a per-second velocity.
        ARI.FaceM2 = ARI.IA * (ARI.NT * ARI.TubePitch + ARI.HalfTubeHeight) / 1000000
        ARI.VaStd = ARI.StdMCH / (3600 * ARI.FaceM2)
        ' HfExternal is scaled by the ratio of nominal to actual inner tube diameter.
        ARI.HfExternal = ARI.ExtSurfFact * ARI.HFA * ARI.VaStd ^ ARI.HFB * (ARI.NominalDiamIn / ARI.CoilTubeDiamIn)
        ARI.SurfOfOneTube = 3.14 * ARI.CoilTubeDiamIn * ARI.IA / (1000000 * ARI.SurfFactVal)

        ' Only the correlation path with Geometria 10 calls Calc2.CalcHf and enlarges the tube
        ' surface by 10%.
        If Not ARI.ExecAriCalc Then
            If ARI.Geometria = 10 Then
                Calc2.CalcHf(ARI)
                ARI.SurfOfOneTube = ARI.SurfOfOneTube * 1.1
            End If
        End If
    End Sub

    ' ' '=====================================================
    ' ' '= Computes requested free-flow condenser ARI.Hinternal     = 
    ' ' '=====================================================
    Public Shared Sub CondenserPower(ByRef ARI As AriType.Aridata)

        Dim BLOB As Single


        ' ' '= Computes internal e esternal Hf and total ARI.GlobalU   = 
        ' ' '============================================================
        ARI.DeltaTEnt = ARI.TempDiffer - ARI.DeltaTDrop - ARI.EnvelopDrop

        ' A negative driving difference gives zero power and keeps NC as BestCircuit.
        If ARI.DeltaTEnt < 0 Then
            ARI.BestCircuit = CInt(ARI.NC)
            ARI.CalcPower = 0
            Exit Sub
        End If

        ' MeanGasRey is the liquid Reynolds value scaled by the square root of the liquid-to-gas
        ' density ratio.
        ARI.MeanGasRey = ARI.MeanLiqRey * Math.Sqrt(ARI.LiqDensity / ARI.GasDensity)
        ' Hinternal ends as the largest of three correlations: this one, the 0.0631 form and
        ' FreonPX·NumOfRey^0.8.
        ARI.Hinternal = 23.3 * ARI.CondP01 * ARI.MeanGasRey ^ 0.24 * (ARI.SupIntern / ARI.ReqPowerKcalh) ^ 0.2

        BLOB = 0.0631 * ARI.CondP01 * ARI.MeanGasRey ^ 0.8 * (ARI.SupIntern / ARI.ReqPowerKcalh) ^ 0.2

        If BLOB > ARI.Hinternal Then ARI.Hinternal = BLOB
        BLOB = ARI.FreonPX * ARI.NumOfRey ^ 0.8
        If BLOB > ARI.Hinternal Then ARI.Hinternal = BLOB

        If ARI.IsTurboFin Then
            ' The 1.7 boost needs both IsTurboFin and Geometria 3.
            If ARI.Geometria = 3 Then ARI.Hinternal = ARI.Hinternal * 1.7
        End If

        ' Fouling, inner and outer resistances are added in series.
        ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.Hinternal + 1 / ARI.HfExternal)
        ' This is a log-mean difference: DeltaTEnt 10 and DU 5 give 5/ln 2 ≈ 7.21. Equal values
        ' give 0/0.
        ARI.CalcPower = ARI.GlobalU * ARI.SupIntern * (ARI.DeltaTEnt - ARI.DU) / Math.Log(ARI.DeltaTEnt / ARI.DU)
    End Sub

    ' ' '============================================
    ' ' '= Computes Aux fresh-Air coil power        = 
    ' ' '============================================
    Public Shared Sub CrossFlowPower(ByRef ARI As AriType.Aridata)
        Dim BLOB0, BLOB1 As Single
        ' Without CROSS, CalcPower keeps whatever value it already had.
        If Not ARI.CROSS Then Exit Sub
        ' BLOB0 is air capacity over liquid capacity, and BLOB1 is UA over air capacity. For
        ' example, both equal to 1 give 1 - exp(-(1 - e⁻¹)) ≈ 0.469 of the full liquid-capacity
        ' duty.
        BLOB0 = ARI.AirGC / (ARI.QW * ARI.LiqDensity * ARI.LiqHeatCapac)
        BLOB1 = ARI.GlobalU * ARI.SupIntern / ARI.AirGC
        BLOB1 = 1 - Exp(-BLOB0 * (1 - Exp(-BLOB1)))
        ARI.CalcPower = ARI.QW * ARI.LiqHeatCapac * ARI.LiqDensity * BLOB1 * ARI.TempDiffer
    End Sub

    ' ' '===================================================================
    ' ' '= Evaporator Hf e ARI.HRExternal Requested and Tipical Power        = 
    ' ' '===================================================================
    Public Shared Sub EvaporatorPower(ByRef ARI As AriType.Aridata)
        Dim BLOB As Single

        'Max suction temp. at 100% RH
        ARI.DU = ARI.T1 - ARI.ReqPowerKcalh / ARI.AirGC - ARI.DeltaTDrop - ARI.InletSaturTemp
        ' A negative DU gives zero power.
        If ARI.DU < 0 Then ARI.CalcPower = 0 : Exit Sub
        ' BLOB is NumOfRey²·evapoXK. Hinternal uses it to the power 0.4, or its square root with
        ' 0.0009 when CoilFeedCode is 2.
        BLOB = ARI.NumOfRey * ARI.NumOfRey * ARI.evapoXK
        ARI.Hinternal = 0.0082 * ARI.NussParm * BLOB ^ 0.4
        If ARI.CoilFeedCode = 2 Then ARI.Hinternal = 0.0009 * ARI.NussParm * Sqrt(BLOB)
        ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.HRExternal + 1 / ARI.Hinternal)

        ' This is a log-mean difference: TempDiffer 12 and DU 4 give 8/ln 3 ≈ 7.28.
        ARI.CalcPower = ARI.GlobalU * ARI.SupIntern * (ARI.TempDiffer - ARI.DU) / Math.Log(ARI.TempDiffer / ARI.DU)
    End Sub

End Class
