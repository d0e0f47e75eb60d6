''' <summary>
''' Most routines here take one Aridata record by reference and return their results, warnings and
''' errors through its fields. The water-side routines derive the flow or the missing water
''' temperature from the required power. The input checks and CheckDataCycle set ErCode and ErMesg,
''' and they stop early only when RDT is set. Other routines pick fin spacing windows, surface
''' factors, capillary sizes and refrigerant property sets. TubParmCalc fills coefficients that
''' CalcPressDrop uses to set velocity, Reynolds number and pressure drop, and InternalCoeff reads
''' these afterwards. UnitConver rewrites stored input strings through CONVESRION, passing values in
''' the shared Astr, FattConv and FactorTyp fields.
''' </summary>
Public Class AirUt3

#Region "         Evaluate DT to find vales           "
    ''' <summary>
    ''' Heating-water balance, where the water cools from TE down to TU. With both temperatures
    ''' known it gives the flow QW; with one known and the flow taken from input, it derives the
    ''' other. Equal temperatures, including both zero, give QW = 0 and skip the balance, which also
    ''' keeps TE - TU from being a zero divisor.
    ''' </summary>
    Public Shared Sub AcquaCalda(ByRef ARI As Aridata)
        'Se non  richiesto inserimento tmp umida o dati venturi in uscita allora calcola e restituisce dati acqua per raffreddamento
        If ARI.TE = ARI.TU Then ARI.QW = 0 : Exit Sub
        ' In maximum-capacity mode with no required power the flow cannot be sized, so the inlet
        ' temperature is demanded before anything else.
        If (ARI.ResaMax And (ARI.ReqPowerKcalh = 0) And (ARI.TE = 0)) Then ARI.ErCode = "042" : ARI.ErMesg = "For MaxVal Cap. Give water inlet temp" : Exit Sub

        If ARI.TE <> 0 And ARI.TU <> 0 Then
            ' Example: ReqPowerKcalh 10000, TE 80, TU 70, with PesoSpecif and CalSpecif at 1, give
            ' QW = 10000 / 10 = 1000.
            ARI.QW = ARI.ReqPowerKcalh / (ARI.TE - ARI.TU) / ARI.PesoSpecif / ARI.CalSpecif
            Exit Sub
        End If

        If ARI.TE <> 0 And ARI.IsQwFromInput Then
            '# Calcola ARI.TU da ARI.TE ( non ho input tmp uscita acqua)
            ARI.QW = AirUt2.DecP(ARI.Dati.litrih)
            ' With SIUnits set, the stored flow is scaled by 3600 before the balance, so 0.5
            ' becomes 1800.
            If ARI.SIUnits <> 0 Then ARI.QW = ARI.QW * 3600
            ' The outlet sits below the inlet by power / (flow × PesoSpecif × CalSpecif); TE 80,
            ' power 18000 and QW 1800 with unit properties give TU = 70.
            ARI.TU = ARI.TE - ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
        ElseIf (ARI.TU <> 0 And ARI.IsQwFromInput) Then
            '# calcola ARI.TE da TU ( non ho input temperatura ingresso acqua)
            ARI.QW = AirUt2.DecP(ARI.Dati.litrih)
            If ARI.SIUnits <> 0 Then ARI.QW = ARI.QW * 3600
            ARI.TE = ARI.TU + ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
        Else
            ' The missing-data error is filled only when no earlier code or message is pending, so
            ' an earlier error is kept.
            If (ARI.ErCode.Trim = "" And ARI.ErMesg.Trim = "") Then
                ARI.ErCode = "043"
                ARI.ErMesg = "Missing input of water data"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cooling-water counterpart of AcquaCalda: the water warms from TE to TU, so the difference is
    ''' taken as TU - TE and derived temperatures move the opposite way.
    ''' </summary>
    Public Shared Sub AcquaFredda(ByRef ARI As Aridata)
        'Calcolo TU o TE in cortocircuito con potenza reale 
        If ARI.TE = ARI.TU Then ARI.QW = 0 : Exit Sub
        If (ARI.ResaMax And (ARI.ReqPowerKcalh = 0) And (ARI.TE = 0)) Then ARI.ErCode = "044" : ARI.ErMesg = "Give water inlet temp" : Exit Sub

        If ARI.TE <> 0 And ARI.TU <> 0 Then
            ' Example: ReqPowerKcalh 5000, TE 7, TU 12 with unit properties give QW = 5000 / 5 =
            ' 1000.
            ARI.QW = ARI.ReqPowerKcalh / (ARI.TU - ARI.TE) / ARI.PesoSpecif / ARI.CalSpecif
            Exit Sub
        End If

        If ARI.TE <> 0 And ARI.IsQwFromInput Then
            '# Calcola ARI.TU da ARI.TE ( non ho input tmp uscita acqua)
            ARI.QW = AirUt2.DecP(ARI.Dati.litrih)
            If ARI.SIUnits <> 0 Then ARI.QW = ARI.QW * 3600
            ' TE 7, power 5000 and QW 1000 give TU = 7 + 5 = 12.
            ARI.TU = ARI.TE + ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
        ElseIf (ARI.TU <> 0 And ARI.IsQwFromInput) Then
            '# calcola ARI.TE da TU ( non ho input temperatura ingresso acqua)
            ARI.QW = AirUt2.DecP(ARI.Dati.litrih)
            If ARI.SIUnits <> 0 Then ARI.QW = ARI.QW * 3600
            ARI.TE = ARI.TU - ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
        Else
            ARI.ErCode = "043"
            ARI.ErMesg = "ATTENTION : Missing input of water data "
        End If

    End Sub

    ''' <summary>
    ''' Reads the fin spacing PA and flags spacings that do not fit the fin material and geometry. A
    ''' warning ends the routine only when RDT is set; otherwise the second check may replace it.
    ''' </summary>
    Public Shared Sub CheckInput1(ByRef ARI As Aridata)
        ARI.PA = AirUt2.DecP(ARI.Dati.PA)
        ' In selection and multi-print cycles, a PA of 0 or 1 clears PA and drops the fixed flag,
        ' while any other value is kept as a fixed spacing.
        If ARI.CicloSelezione Or ARI.CicloStampaMultipla Then
            ARI.IsFixedFinSpac = True
            If ARI.PA = 0 Or ARI.PA = 1 Then ARI.IsFixedFinSpac = 0 : ARI.PA = 0
        End If

        ' Flags geometry 4 or 8 with fin material above 1 at a fixed spacing under 2.5, and
        ' geometry 1 with fin material 2 to 7 at a spacing over 6.
        If ((ARI.Geometria = 4 Or ARI.Geometria = 8) And ARI.FinCod.MATER > 1 And ARI.PA < 2.5 And ARI.IsFixedFinSpac) Or (ARI.Geometria = 1 And ARI.PA > 6 And ARI.FinCod.MATER > 1 And ARI.FinCod.MATER < 8) Then
            ARI.ErCode = "045"
            ARI.ErMesg = "WARNING: mistaken fin spacing"
            If ARI.RDT Then Exit Sub
        End If

        ' Tube material 6 with fin material 7 at a fixed spacing below 3.9 gets its own warning,
        ' whose message states the limit as 4.
        If (ARI.TubMat = 6 And ARI.FinCod.MATER = 7 And ARI.IsFixedFinSpac And ARI.PA < 3.9) Then
            ARI.ErCode = "0--"
            ARI.ErMesg = "WARNING: fin spacing  FeZn < 4 "
            If ARI.RDT Then Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Checks the fluid against the tube material and the face dimensions IA and QuotB against
    ''' limits that depend on registration, Overall and geometry. Each failing check writes ErCode
    ''' and ErMesg, so with RDT clear only the last failure's message remains.
    ''' </summary>
    Public Shared Sub CheckInput2(ByRef ARI As Aridata)
        Dim DimBMax As Integer
        Dim DimAMax As Integer

        ' Fluid type 3 is refused for tube materials below 5 or equal to 9.
        If (ARI.FluidoInt = 3 And (ARI.TubMat < 5 Or ARI.TubMat = 9)) Then
            ARI.ErCode = "065"
            ARI.ErMesg = "TUBE SIDE FLUID TYPE NOT ADMITTED"
            If ARI.RDT Then Exit Sub
        End If

        If ARI.FluidoInt = 4 Then
            ' FreoNum 4, which FreonPrelim assigns for input refrigerant number 5, is tested
            ' against the copper, copper-alloy and aluminium tube codes.
            If ARI.FreoNum = 4 Then
                If ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn Or ARI.TubMat = ARI.TubCod.CuNi10 Or ARI.TubMat = ARI.TubCod.CuNi30 Or ARI.TubMat = ARI.TubCod.alum Then
                    ARI.ErCode = "030"
                    ARI.ErMesg = "WARNING: tube material not suitable for AMMONIA"
                    If ARI.RDT Then Exit Sub
                End If
            End If
        End If

        DimBMax = 1600
        ' One registered customer name raises this B limit from 1600 to 1800.
        If RTrim(ARI.REGISTRATION.Cliente) = "DALDENIA" Then DimBMax = 1800

        If (ARI.TubMat = 6 And ARI.FinCod.MATER = 7 And ARI.QuotB > DimBMax) Then
            ARI.ErCode = "0--"
            ' Str puts a leading space before a positive number, so the message shows a space
            ' after the > sign.
            ARI.ErMesg = "WARNING: dimension B >" + Str(DimBMax) + " galva. not possible"
            If ARI.RDT Then Exit Sub
        End If

        ' The limits are reset for the general check. Overall with Geometria 2 gives A 8000 and B
        ' 2480, because the rule for geometry below 4 overrides the Overall A limit.
        DimAMax = 5600
        DimBMax = 2400

        If RTrim(ARI.REGISTRATION.Cliente) = "VELLATRO" Or RTrim(ARI.REGISTRATION.Cliente) = "FENNERA" Then DimBMax = 2520
        If ARI.Overall Then DimAMax = 5900 : DimBMax = DimBMax + 80
        If ARI.Geometria < 4 Then DimAMax = 8000

        If ARI.IA > DimAMax Then
            ARI.ErCode = "046"
            ARI.ErMesg = "WARNING: dimension A >" + Str(DimAMax)
            If ARI.RDT Then Exit Sub
        End If


        If ARI.QuotB > DimBMax Then
            ARI.ErCode = "047"
            ARI.ErMesg = "WARNING: dimension B >" + Str(DimBMax)
            If ARI.RDT Then Exit Sub
        End If

    End Sub


#End Region

#Region "RICERCA PASSO ALETTE NEL FILE FINSPC DAT"
    ''' <summary>
    ''' Builds an ascending table of eight candidate fin spacings in FinSpcs.Vals and the index
    ''' window IDX1..IDX2 the search may use; later assignments override earlier ones. A fixed
    ''' spacing leaves the window at 1..1 and the table unchanged.
    ''' </summary>
    Public Shared Sub FinSpacingValues(ByRef ARI As Aridata)
        ARI.FinSpcs.IDX2 = 1 : ARI.FinSpcs.IDX1 = 1
        If ARI.IsFixedFinSpac Then Exit Sub

        If Trim(ARI.PASSO) = "P60-21" Then
            ' P 60-21
            ARI.FinSpcs.Vals(1) = 2 : ARI.FinSpcs.Vals(2) = 2.5 : ARI.FinSpcs.Vals(3) = 3 : ARI.FinSpcs.Vals(4) = 4
            ARI.FinSpcs.Vals(5) = 5 : ARI.FinSpcs.Vals(6) = 6 : ARI.FinSpcs.Vals(7) = 7 : ARI.FinSpcs.Vals(8) = 8 : ARI.FinSpcs.IDX1 = 2 : ARI.FinSpcs.IDX2 = 5
            ' A PA input of 1 moves the window to indexes 5..8. Fin material 7 then overrides this
            ' with 4..8, which is spacings 4 to 8.
            If AirUt2.DecP(ARI.Dati.PA) = 1 Then ARI.FinSpcs.IDX1 = 5 : ARI.FinSpcs.IDX2 = 8
            If ARI.FinCod.MATER = 7 Then ARI.FinSpcs.IDX1 = 4 : ARI.FinSpcs.IDX2 = 8
        Else
            ' P 20-15
            ARI.FinSpcs.Vals(1) = 1.6 : ARI.FinSpcs.Vals(2) = 2 : ARI.FinSpcs.Vals(3) = 2.5 : ARI.FinSpcs.Vals(4) = 3
            ARI.FinSpcs.Vals(5) = 4 : ARI.FinSpcs.Vals(6) = 5 : ARI.FinSpcs.Vals(7) = 6 : ARI.FinSpcs.Vals(8) = 7 : ARI.FinSpcs.IDX1 = 1 : ARI.FinSpcs.IDX2 = 5
            ' Cooling (HeatOrCool 2) drops the 1.6 spacing by starting the window at index 2.
            If ARI.HeatOrCool = 2 Then ARI.FinSpcs.IDX1 = 2
            If Trim(ARI.PASSO) = "P30-12" Or Trim(ARI.PASSO) = "P30-16" Then ARI.FinSpcs.IDX2 = 4
            If ARI.FinCod.MATER = 3 Then ARI.FinSpcs.IDX1 = 3
            ' For geometry 1 the material rules come last and replace the window. Material 1 with
            ' PA 1 gives 6..8, which is spacings 5 to 7.
            If ARI.Geometria = 1 And (ARI.FinCod.MATER = 8 Or ARI.FinCod.MATER = 9) Then ARI.FinSpcs.IDX1 = 2 : ARI.FinSpcs.IDX2 = 6
            If ARI.Geometria = 1 And ARI.FinCod.MATER = 1 And AirUt2.DecP(ARI.Dati.PA) = 1 Then ARI.FinSpcs.IDX1 = 6 : ARI.FinSpcs.IDX2 = 8
        End If
    End Sub
#End Region

#Region "SEARCH SURFACE FACTOR"
    ''' <summary>
    ''' Sets SurfFactVal and PowerTolerPerc. In machine-calculation mode the stored factor is used
    ''' as it is. Otherwise it is multiplied first by a tube-material factor and then by a geometry
    ''' and duty factor.
    ''' </summary>
    Public Shared Sub SurfaceFactor(ByRef ARI As Aridata)
        Dim FcSaved As Single

        FcSaved = AirUt2.DecP(ARI.Dati.FC)

        If ARI.ExecAriCalc Then
            'IN CALCOLO DELLA MACCHINA
            If FcSaved = 0 Then FcSaved = 1
            ARI.SurfFactVal = FcSaved
            ARI.PowerTolerPerc = AirUt2.DecP(ARI.Dati.TOLER)
            Exit Sub
        End If

        'CALCOLO AUTOMATICO.  FC=?
        If Trim(ARI.REGISTRATION.User) = "CALVATRA" Then
            ' Geometries up to 4, and geometry 10, with fin material below 6 get a tube-material
            ' multiplier; other combinations leave the factor unchanged.
            If ARI.Geometria <= 4 And ARI.FinCod.MATER < 6 Then
                If ARI.TubMat = 5 Or ARI.TubMat = 6 Then
                    FcSaved = FcSaved * 1.1
                End If
                If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                    'aisi
                    FcSaved = FcSaved * 1.2
                End If
                If ARI.TubMat = 3 Or ARI.TubMat = 4 Then
                    FcSaved = FcSaved * 1.15
                End If
            ElseIf ARI.Geometria = 10 And ARI.FinCod.MATER < 6 Then
                If ARI.TubMat = 5 Or ARI.TubMat = 6 Then
                    FcSaved = FcSaved * 1.07

                End If
                If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                    'aisi
                    FcSaved = FcSaved * 1.15
                End If
                If ARI.TubMat = 3 Or ARI.TubMat = 4 Then
                    FcSaved = FcSaved * 1.1
                End If
            End If

        Else
            If ARI.Geometria <= 4 And ARI.FinCod.MATER < 6 Then
                If ARI.TubMat = 5 Or ARI.TubMat = 6 Then
                    FcSaved = FcSaved * 1.1
                End If
                If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                    'aisi
                    FcSaved = FcSaved * 1.2
                End If
                If ARI.TubMat = 3 Or ARI.TubMat = 4 Then
                    FcSaved = FcSaved * 1.15
                End If
            ElseIf ARI.Geometria = 10 And ARI.FinCod.MATER < 6 Then
                If ARI.TubMat = 5 Or ARI.TubMat = 6 Then
                    FcSaved = FcSaved * 1.07

                End If
                If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                    'aisi
                    FcSaved = FcSaved * 1.15
                End If
                If ARI.TubMat = 3 Or ARI.TubMat = 4 Then
                    FcSaved = FcSaved * 1.1
                End If
            End If
        End If
        ' For one registered customer name the geometry factor comes from the PERM percentages
        ' instead of fixed values. PercSupRaff "12" while cooling multiplies by 1.12, and Val of a
        ' blank field gives 0, leaving the factor unchanged.
        If Trim(ARI.REGISTRATION.Cliente) = "CALVATRA" Then

            If ARI.Geometria = 1 Then
                If ARI.HeatOrCool = 2 Then
                    FcSaved = FcSaved * (1 + Val(ARI.PERM.PercSupRaff) / 100)
                Else
                    FcSaved = FcSaved * (1 + Val(ARI.PERM.PercSupRisc) / 100)
                End If

            ElseIf ARI.Geometria = 2 Then
                If ARI.HeatOrCool = 2 Then
                    FcSaved = FcSaved * (1 + Val(ARI.PERM.PercSupRaff) / 100)
                Else
                    FcSaved = FcSaved * (1 + Val(ARI.PERM.PercSupRisc) / 100)
                End If

            ElseIf ARI.Geometria = 10 Then
                If ARI.HeatOrCool = 2 Then
                    FcSaved = FcSaved * (1 + Val(ARI.PERM.PercSupRaff) / 100)
                Else
                    FcSaved = FcSaved * (1 + Val(ARI.PERM.PercSupRisc) / 100)
                End If
            End If
        Else
            ' Worked case: stored factor 1, geometry 1, fin material 1, tube material 6, cooling
            ' gives 1 × 1.1 × 1.15 = 1.265.
            If ARI.Geometria = 1 Then
                If ARI.HeatOrCool = 2 Then
                    FcSaved = FcSaved * 1.15
                Else
                    FcSaved = FcSaved * 1.1
                End If
            ElseIf ARI.Geometria = 2 Then
                If ARI.HeatOrCool = 2 Then
                    FcSaved = FcSaved * 1.1
                Else
                    FcSaved = FcSaved * 1.05
                End If
            ElseIf ARI.Geometria = 10 Then
                If ARI.HeatOrCool = 2 Then
                    FcSaved = FcSaved * 1.08
                Else
                    FcSaved = FcSaved * 1.04
                End If
            ElseIf ARI.Geometria = 3 Then
                ' These three registrations keep geometry 3 without a duty multiplier.
                If Trim(ARI.REGISTRATION.Cliente) = "MELVEZA" Or Trim(ARI.REGISTRATION.Cliente) = "CALRATRA" Or Trim(ARI.REGISTRATION.Cliente) = "JALBERA" Then
                Else
                    If ARI.HeatOrCool = 2 Then
                        FcSaved = FcSaved * 1.1
                    Else
                        FcSaved = FcSaved * 1.05
                    End If

                End If
            End If
        End If

        ' A stored factor of 0 stays 0 through every multiplication and ends here as 1, so none of
        ' the multipliers apply to it.
        If FcSaved = 0 Then FcSaved = 1
        ARI.SurfFactVal = FcSaved
        ARI.PowerTolerPerc = AirUt2.DecP(ARI.Dati.TOLER)
    End Sub
#End Region

#Region "Capillary Tubes"
    ''' <summary>
    ''' Two-phase pressure drop through NC capillaries of inner diameter Capil.DiamIn, with the
    ''' result in Capil.DW. GasInFract splits the flow into liquid and vapour parts. Each part's
    ''' gradient is laminar, or turbulent above a Reynolds value of 5000, and the two are combined
    ''' through the ratio XM before scaling by capillary length.
    ''' </summary>
    Public Shared Sub CapillaryDP(ByRef ARI As Aridata)
        Dim KConst As Single

        ' With no circuits the drop is set to 10000, far above the 1.1 limit CAPILLARI tests, so
        ' that diameter is rejected.
        If ARI.NC <= 0 Then ARI.Capil.DW = 10000 : Exit Sub
        ARI.Capil.VW = ARI.QW / (2.82 * ARI.Capil.DiamIn ^ 2 * ARI.NC)
        ARI.Capil.VM = ARI.Capil.VW * (1 - ARI.GasInFract)
        ' The vapour velocity is the liquid-based velocity scaled by the liquid-to-gas density
        ' ratio, and VX keeps only the vapour fraction of it.
        ARI.Capil.VT = ARI.Capil.VW * ARI.LiqDensity / ARI.GasDensity
        ARI.Capil.VX = ARI.Capil.VT * ARI.GasInFract
        ARI.Capil.RM = 10 * ARI.LiqDensity * ARI.Capil.DiamIn / ARI.ViscoPoise * ARI.Capil.VM
        ARI.Capil.RX = 10 * ARI.GasDensity * ARI.Capil.DiamIn / ARI.GasViscoPoise * ARI.Capil.VX
        ARI.Capil.F1 = (ARI.Capil.DiamIn / 15) ^ 2
        ARI.Capil.F2 = (ARI.Capil.DiamIn / 15) ^ 1.2
        ARI.Capil.PL = 1.45 * ARI.ViscoPoise / ARI.Capil.F1
        ARI.Capil.P8 = 1.45 * ARI.GasViscoPoise / ARI.Capil.F1
        ARI.Capil.PT = 0.229 * ARI.LiqDensity ^ 0.8 * ARI.ViscoPoise ^ 0.2 / ARI.Capil.F2
        ARI.Capil.P9 = 0.229 * ARI.GasDensity ^ 0.8 * ARI.GasViscoPoise ^ 0.2 / ARI.Capil.F2
        ARI.Capil.DQ = ARI.Capil.PL * ARI.Capil.VM
        ARI.Capil.DG = ARI.Capil.P8 * ARI.Capil.VX
        KConst = 0
        ' KConst counts the turbulent phases (0, 1 or 2), which raises the square-root coefficient
        ' in YM from 0.5 to 1.5 or 2.5.
        If ARI.Capil.RM > 5000 Then ARI.Capil.DQ = ARI.Capil.PT * ARI.Capil.VM ^ 1.8 : KConst = KConst + 1
        If ARI.Capil.RX > 5000 Then ARI.Capil.DG = ARI.Capil.P9 * ARI.Capil.VX ^ 1.8 : KConst = KConst + 1
        ' XM is the square root of the vapour-to-liquid gradient ratio, and the two-phase gradient
        ' is the liquid gradient times YM squared.
        ARI.Capil.XM = Math.Sqrt(ARI.Capil.DG / ARI.Capil.DQ)
        ARI.Capil.YM = 1 + ARI.Capil.XM + (0.5 + KConst) * Math.Sqrt(ARI.Capil.XM)
        ARI.Capil.DW = ARI.Capil.DQ * ARI.Capil.YM ^ 2 * 0.0981
        ' The length grows with tube count and pitch, plus 50 for diameters over 5.6, with a floor
        ' of 700. It then rounds up to a multiple of 50: 710 gives Int(14.2 - 0.1) × 50 + 50 =
        ' 750, while 700 stays 700 because of the 0.1 offset.
        ARI.Capil.Leng = ARI.NT * ARI.TubePitch / 2 + 200
        If ARI.Capil.DiamIn > 5.6 Then ARI.Capil.Leng = ARI.Capil.Leng + 50
        If ARI.Capil.Leng < 700 Then ARI.Capil.Leng = 700
        ARI.Capil.Leng = Int(ARI.Capil.Leng / 50 - 0.1) * 50 + 50
        ' The drop is multiplied by Leng / 1000.
        ARI.Capil.DW = ARI.Capil.DW * ARI.Capil.Leng / 1000
    End Sub

#End Region

#Region "Calculate the Refrig. Constants"

    ''' <summary>
    ''' Loads thermal properties by calling the property routine matching Val(Dati.numRefrig);
    ''' numbers outside the listed set leave the properties untouched and set error 048.
    ''' </summary>
    Public Shared Sub DatiR13B1(ByRef ARI As Aridata)
        If Val(ARI.Dati.numRefrig) = 2 Then
            FREON_R22.R22_ThermCaract(ARI)
        ElseIf Val(ARI.Dati.numRefrig) = 4 Then
            FREON_R134a.R134a_ThermCaract(ARI)
        ElseIf Val(ARI.Dati.numRefrig) = 6 Then
            FREON_R407C.R407C_ThermCaract(ARI)
        ElseIf Val(ARI.Dati.numRefrig) = 7 Then
            FREON_R404A.R404A_ThermCaract(ARI)
        ElseIf Val(ARI.Dati.numRefrig) = 10 Then
            FREON_R410A.R410A_ThermCaract(ARI)
        ElseIf Val(ARI.Dati.numRefrig) = 14 Then
            FREON_R407F.R407F_ThermCaract(ARI)
        ElseIf Val(ARI.Dati.numRefrig) = 16 Then
            FREON_R434A.R434A_ThermCaract(ARI)
        ElseIf Val(ARI.Dati.numRefrig) = 17 Then
            FREON_R417A.R417A_ThermCaract(ARI)
        ElseIf Val(ARI.Dati.numRefrig) = 18 Then
            FREON_R427A.R427A_ThermCaract(ARI)
        Else
            ARI.ErCode = "048"
            ARI.ErMesg = "REFRIGERANT DATA NOT FOUND"
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Clears the humidity, enthalpy, water-side and drop results before a new cycle. PesoSpecif
    ''' and CalSpecif are set to 1 rather than 0 because the water balance routines divide by them.
    ''' </summary>
    Public Shared Sub AzzerCalculatedVals(ByRef ARI As Aridata)
        ARI.UmidRel1 = 0
        ARI.EnteringWB = 0
        ARI.J1AirIn = 0
        ARI.X1gg = 0
        ARI.UmidRel2 = 0
        ARI.LeavingWB = 0
        ARI.J2AirIn = 0
        ARI.X2gg = 0
        ARI.UR2R = 0
        ARI.RC = 0

        ARI.QW = 0
        ARI.VW = 0
        ARI.DPWmH2O = 0
        ARI.PesoSpecif = 1
        ARI.CalSpecif = 1
        ARI.LiqConductiv = 0
        ARI.VIS = 0

        ARI.DeltaTDrop = 0

    End Sub


#Region "        CHECK DATA FOR CYCLE            "
    ''' <summary>
    ''' Runs input preparation and checks in order, exiting at once if an error code is already
    ''' pending. CheckInput1 sets PA and the fixed-spacing flag before FaceDimens runs, and
    ''' CheckInput2 tests dimensions after it.
    ''' </summary>
    Public Shared Sub CheckDataCycle(ByRef ARI As Aridata)

        If ARI.ErCode.Trim <> "" Then Exit Sub
        AzzerCalculatedVals(ARI)

        Call AirUtl.GetTubFinCodes(ARI)
        ' Seeding ErMesg with a single space lets the next test detect any message PrelimConver
        ' writes that does not begin with a space.
        ARI.ErMesg = " "
        Call Calc1.PrelimConver(ARI)
        If Left(ARI.ErMesg, 1) <> " " Then If ARI.RDT Then Exit Sub
        Call Calc1.PrelimFLUIDS(ARI)
        ' A fluid-preparation message stops the cycle whatever RDT is. The other checks stop only
        ' when RDT is set; otherwise their warnings stay in ErMesg and the cycle continues.
        If ARI.ErMesg.Trim <> "" Then Exit Sub
        Call Calc5.CheckInputData(ARI)
        ' WARNING OR ERROR ON INPUT DATA ?
        If ARI.ErMesg.Trim <> "" Then If ARI.RDT Then Exit Sub
        Call CheckInput1(ARI)
        If ARI.ErMesg.Trim <> "" Then If ARI.RDT Then Exit Sub
        Call Calc1.FaceDimens(ARI)
        If ARI.ErMesg.Trim <> "" Then If ARI.RDT Then Exit Sub
        Call CheckInput2(ARI)
        If ARI.ErMesg.Trim <> "" Then If ARI.RDT Then Exit Sub
        If ARI.ErMesg.Trim <> "" Then
            If ARI.RDT Then Exit Sub
            If InStr(UCase(ARI.ErMesg), "WARNING:") Then Exit Sub  ''continuare con solo alettatura rimasta
        End If
        If ARI.ErMesg.Trim <> "" Then Debug.Print("")


    End Sub

#End Region

#Region "Input of the calculation"
    ''' <summary>
    ''' Prepares refrigerant input for tube-side fluids 3 and 4. It maps the input refrigerant
    ''' number to FreoNum, copies the saturation temperature into TE, FluidSaturTemp and
    ''' InletSaturTemp, and reads TU. Other fluids end with FreoNum 0, which TubParmCalc and
    ''' CAPILLARI treat as having no refrigerant.
    ''' </summary>
    Public Shared Sub FreonPrelim(ByRef ARI As Aridata)
        Dim J As Integer
        ARI.FreoNum = 0

        If ARI.FluidoInt = 3 Or ARI.FluidoInt = 4 Then
            J = Val(ARI.Dati.numRefrig)

            ARI.FreoNum = J
            ' Most numbers pass through unchanged; 4 becomes 6, 5 becomes 4, and 99 or 11 become
            ' 5.
            If J = 4 Then ARI.FreoNum = 6
            If J = 5 Then ARI.FreoNum = 4
            If J = 99 Then ARI.FreoNum = 5
            If J = 11 Then ARI.FreoNum = 5
            ARI.TE = AirUt2.DecP(ARI.Dati.trtv)
            ARI.FluidSaturTemp = ARI.TE
            ARI.InletSaturTemp = ARI.FluidSaturTemp
            ARI.EnvelopDrop = 0
            ARI.TU = AirUt2.DecP(ARI.Dati.TliqTsurr)
        End If
        ' Fluid 3 overrides the mapping with FreoNum 5 regardless of the refrigerant number.
        If ARI.FluidoInt = 3 Then ARI.FreoNum = 5


    End Sub
#End Region

#Region "           Internal Coeff  "

    ''' <summary>
    ''' Sets Hinternal, the tube-side coefficient. It reads VW and NumOfRey from CalcPressDrop and,
    ''' for glycol, FreonPX from TubParmCalc, so it must run after both.
    ''' </summary>
    Public Shared Sub InternalCoeff(ByRef ARI As Aridata)
        Dim ctubeidfpl As Single
        ' Diameter over IA, used only by the glycol transition and laminar forms.
        ctubeidfpl = ARI.CoilTubeDiamIn / ARI.IA

        'Calcola i coefficienti interni
        If Not ARI.IsGlycol Then
            ' Water form based on diameter, mean temperature and velocity: diameter 15, TE 80, TU
            ' 70 and VW 1 give 1 × (2850 + 41.6 × 75) × 1 = 5970.
            ARI.Hinternal = (15.0! / ARI.CoilTubeDiamIn) ^ 0.2 * (2850.0! + 41.6 * ((ARI.TE + ARI.TU) / 2.0!)) * ARI.VW ^ 0.8
            Exit Sub
        End If

        ' Glycol regimes are turbulent above 10000, transition above 2100 up to 10000, and laminar
        ' otherwise.
        If ARI.NumOfRey > 10000 Then
            ARI.Hinternal = 0.023 * ARI.NumOfRey ^ 0.8 * ARI.FreonPX
        Else
            If ARI.NumOfRey > 2100 Then
                ARI.Hinternal = 0.116 * (ARI.NumOfRey ^ 0.666 - 125.0!) * (1.0! + ctubeidfpl ^ 0.666) * ARI.FreonPX

            Else
                ARI.Hinternal = 1.86 * (ARI.NumOfRey * ctubeidfpl) ^ 0.333 * ARI.FreonPX
            End If
        End If
    End Sub
#End Region

#Region "       Tub Parm for Air"
    ''' <summary>
    ''' Precomputes diameter- and property-dependent constants for glycol or refrigerant flow, so
    ''' that CalcPressDrop and InternalCoeff only multiply them by velocity terms. Plain water
    ''' without a refrigerant leaves them as they were.
    ''' </summary>
    Public Shared Sub TubParmCalc(ByRef ARI As Aridata)

        If Not ARI.IsGlycol And ARI.FreoNum = 0 Then Exit Sub
        ARI.TubParmF1 = (ARI.CoilTubeDiamIn / 15) ^ 2
        ARI.TubParmF2 = (ARI.CoilTubeDiamIn / 15) ^ 1.2
        ' TubParmP1 times velocity gives the Reynolds number. TubParmPL and TubParmPT are the
        ' laminar and turbulent gradient coefficients, the same forms CapillaryDP uses for the
        ' liquid.
        ARI.TubParmP1 = 10 * ARI.LiqDensity * ARI.CoilTubeDiamIn / ARI.ViscoPoise
        ' FreonPX is the viscosity, heat-capacity and conductivity group to the one-third power,
        ' times conductivity over diameter; InternalCoeff multiplies its Reynolds terms by it.
        ARI.FreonPX = (360 * ARI.ViscoPoise * ARI.LiqHeatCapac / ARI.LiqConduct) ^ 0.333 * ARI.LiqConduct * 1000 / ARI.CoilTubeDiamIn
        ARI.TubParmPL = 1.45 * ARI.ViscoPoise / ARI.TubParmF1
        ARI.TubParmPT = 0.229 * ARI.LiqDensity ^ 0.8 * ARI.ViscoPoise ^ 0.2 / ARI.TubParmF2

    End Sub
#End Region

#Region "       Pressure drop"

    ''' <summary>
    ''' Sets the per-circuit velocity VW from QW, the Reynolds number for glycol and the drop
    ''' DPWmH2O. In machine-calculation mode it then applies a correction chosen by registration or
    ''' ConstrOpt1.
    ''' </summary>
    Public Shared Sub CalcPressDrop(ByRef ARI As Aridata)

        Dim ColleEquLen As Single
        ColleEquLen = ARI.ColleEquLen

        ' With a single circuit, ColleEquLen is not added to the length.
        If ARI.NC = 1 Then ColleEquLen = 0
        ' For example, QW 2 over TubeSection 0.5 and 4 circuits gives VW = 1.
        ARI.VW = ARI.QW / (ARI.TubeSection * ARI.NC)

        If ARI.IsGlycol Then

            ARI.DPWmH2O = ARI.TubParmPL * ARI.VW
            ARI.NumOfRey = ARI.TubParmP1 * ARI.VW
            ' Glycol switches to the turbulent form above 1500, a lower threshold than
            ' InternalCoeff's 2100.
            If ARI.NumOfRey > 1500 Then ARI.DPWmH2O = ARI.TubParmPT * ARI.VW ^ 1.8

            If ARI.IsRF Then
                ' This form scales the gradient by 1000 and the equivalent length per circuit. It
                ' adds a velocity-head term v²·ρ·1000 / (2 × 9.81) for each of the NT × NR / NC
                ' tube passes.
                ARI.DPWmH2O = 1000 * ARI.DPWmH2O * ARI.TotEquivLen / ARI.NC + ARI.VW * ARI.VW * ARI.LiqDensity * 1000 / 19.62 * (ARI.NT * ARI.NR / ARI.NC)
            Else
                '*ARI.DPWmH2O non ripeto (DPWmH2O * (diviso per numero su ogni coil)  )+ U S
                ARI.DPWmH2O = ARI.DPWmH2O * (ARI.TotEquivLen / ARI.NC + ColleEquLen)
            End If
        Else
            ''*ARI.DPWmH2O non ripeto ( (lunghezza singolo coil diviso numero coil + lunghezza curve)
            '* moltiplicato per velocit con esponente 178^
            ARI.DPWmH2O = (ARI.TotEquivLen / ARI.NC + ColleEquLen) * ARI.VW ^ 1.78 * ARI.DPW0
        End If

        If ARI.ExecAriCalc Then
            ' The first registration or option 9 keeps the drop as computed. The second or option
            ' 8 scales it by 0.09 × VW + 1.17, which is ×1.26 at VW 1.
            If RTrim(ARI.REGISTRATION.Cliente) = "AHRI" Or ARI.Dati.ConstrOpt1 = "9" Then
            ElseIf RTrim(ARI.REGISTRATION.Cliente) = "EUROVENT" Or ARI.Dati.ConstrOpt1 = "8" Then
                ARI.DPWmH2O = ARI.DPWmH2O * (ARI.VW * 0.09 + 1.17)
            End If
        End If
    End Sub

#End Region

#Region "       Capillary Tubes"
    ''' <summary>
    ''' For cooling with a refrigerant, tries the four listed inner diameters in order and keeps the
    ''' first whose CapillaryDP drop is below 1.1, setting the matching outer diameter. If none
    ''' passes, DiamOut stays 0 and DiamIn holds the last value tried.
    ''' </summary>
    Public Shared Sub CAPILLARI(ByRef ARI As Aridata)
        Dim K As Integer
        Dim I As Integer

        If ARI.HeatOrCool <> 2 Then Exit Sub

        ARI.Capil.DiamOut = 0
        ARI.Capil.DiamIn = 0
        If ARI.FreoNum < 1 Then Exit Sub

        For I = 1 To 4
            ARI.Capil.DiamIn = AirUt2.fng(I, "3  4  6  8  ", 3)
            ' A DP= value in the command arguments replaces the listed diameter on every pass, so
            ' all passes test that value while DiamOut still follows the list position.
            K = InStr(ARI.CommandArgs, "DP=")
            If K Then ARI.Capil.DiamIn = Val(Mid(ARI.CommandArgs, K + 3))
            CapillaryDP(ARI)
            If ARI.Capil.DW < 1.1 Then ARI.Capil.DiamOut = AirUt2.fng(I, "5 6 8 10 0", 2) : Exit Sub
        Next I

    End Sub
#End Region


#Region "Sub and Fcn called"
    ''' <summary>
    ''' Returns a name from fixed 7-character slots: z = 3 reads characters 15 to 21 and trims them
    ''' to Cu-Sn. A z past the list gives an empty string, and a z below 1 gives a start position
    ''' that Mid rejects.
    ''' </summary>
    Public Shared Function FinMat(ByVal z As Integer) As Object
        FinMat = RTrim(Mid("Al     Cu     Cu-Sn  Aluver AlMg2.5Fe     Fe-Zn  Aisi304Aisi316", z * 7 - 6, 7))
    End Function
    Public Shared Function TubMat(ByVal z As Integer) As Object
        TubMat = RTrim(Mid("Cu     Cu-Sn  CuNi-10CuNi-30Fe     Fe-Zn  Aisi304Aisi316Al     ", z * 7 - 6, 7))
    End Function

    ''' <summary>
    ''' Same slots as TubMat, but entries 7 and 8 use the short names 304 and 316, in the order of
    ''' the on-screen list.
    ''' </summary>
    Public Shared Function VideoTubMat(ByVal z As Integer) As Object
        'Enum Digital combox ordered like this
        VideoTubMat = RTrim(Mid("Cu     Cu-Sn  CuNi-10CuNi-30Fe     Fe-Zn  304    316    Al     ", z * 7 - 6, 7))
    End Function

    ''' <summary>
    ''' Converts the stored input strings in Dati from the unit system they were saved in to
    ''' ARI.UNIT. Records with ProgVersion other than 3 derive the old unit from TECorSI and have
    ''' their construction options cleared. Dati.UNIT is updated before converting, so the record
    ''' names its new units.
    ''' </summary>
    Public Shared Sub UnitConver(ByRef ARI As Aridata)
        Dim NewUnitId, OldUnitId As Integer

        If ARI.Dati.ProgVersion <> "3" Then
            ARI.Dati.ProgVersion = "3"
            OldUnitId = 2
            If ARI.Dati.TECorSI = "SI " Then OldUnitId = 1
            If ARI.Dati.TECorSI = "SI2" Then OldUnitId = 3
            ARI.Dati.ConstrOpt = Chr(0)
            ARI.Dati.ConstrOpt1 = Chr(0)
        Else
            OldUnitId = CInt(Val(ARI.Dati.UNIT))
        End If

        ARI.Dati.UNIT = Format(ARI.UNIT, "0")
        If ARI.UNIT = OldUnitId Then Exit Sub

        ' Each supported pair sets a case number and FactorTyp: 1 multiplies by FattConv and 2
        ' divides by it. Old 2 to new 1 therefore multiplies kgh by 1/3600.
        If OldUnitId = 2 And ARI.UNIT = 1 Then NewUnitId = 1 : FactorTyp = 1
        If OldUnitId = 1 And ARI.UNIT = 2 Then NewUnitId = 2 : FactorTyp = 2
        If OldUnitId = 2 And ARI.UNIT = 3 Then NewUnitId = 3 : FactorTyp = 1
        If OldUnitId = 3 And ARI.UNIT = 2 Then NewUnitId = 4 : FactorTyp = 2

        If OldUnitId = 3 And ARI.UNIT = 1 Then NewUnitId = 5 : FactorTyp = 1
        If OldUnitId = 1 And ARI.UNIT = 3 Then NewUnitId = 6 : FactorTyp = 2

        ' Between 3 and 2 the m3h field is left unchanged, and between 3 and 1 only m3h is
        ' converted.
        If NewUnitId = 3 Or NewUnitId = 4 Then
            ' het SI UNIT ONLY
        Else
            Astr = ARI.Dati.m3h : FattConv = 1 / 3600 : CONVESRION(ARI) : ARI.Dati.m3h = Astr
        End If

        If NewUnitId = 5 Or NewUnitId = 6 Then Exit Sub

        Astr = ARI.Dati.kgh : FattConv = 1 / 3600 : CONVESRION(ARI) : ARI.Dati.kgh = Astr
        Astr = ARI.Dati.J1 : FattConv = 3600 / 860 : CONVESRION(ARI) : ARI.Dati.J1 = Astr
        Astr = ARI.Dati.J2 : FattConv = 3600 / 860 : CONVESRION(ARI) : ARI.Dati.J2 = Astr
        Astr = ARI.Dati.KCALH : FattConv = 1 / 860 : CONVESRION(ARI) : ARI.Dati.KCALH = Astr
        Astr = ARI.Dati.litrih : FattConv = 1 / 3600 : CONVESRION(ARI) : ARI.Dati.litrih = Astr
        Astr = ARI.Dati.DpwMax : FattConv = 9.81 : CONVESRION(ARI) : ARI.Dati.DpwMax = Astr
        Astr = ARI.Dati.calSpec : FattConv = 3600 / 860 : CONVESRION(ARI) : ARI.Dati.calSpec = Astr
        Astr = ARI.Dati.conducib : FattConv = 1000 / 860 : CONVESRION(ARI) : ARI.Dati.conducib = Astr
        Astr = ARI.Dati.PressVapore : FattConv = 0.981 : CONVESRION(ARI) : ARI.Dati.PressVapore = Astr
        Astr = ARI.Dati.FF : FattConv = 0.86 : CONVESRION(ARI) : ARI.Dati.FF = Astr
        Astr = ARI.Dati.PRESSARIA : FattConv = 1.01325 : CONVESRION(ARI) : ARI.Dati.PRESSARIA = Astr

    End Sub
    ''' <summary>
    ''' Multiplies the number in Astr by FattConv and writes it back, formatted to the original
    ''' string length where it fits, with trailing zeros and point blanked. A zero or non-numeric
    ''' string is left as it is. With FactorTyp 2 the shared FattConv is inverted in place, which is
    ''' why UnitConver sets it before each call.
    ''' </summary>
    Public Shared Sub CONVESRION(ByRef ARI As Aridata)
        Dim riz2, lest, LAlo, d, i As Integer
        Dim Est, t As Single
        Dim w As Object

        Est = 1 / Math.Log(10)
        t = Val(Astr)
        lest = Len(Astr)
        If t = 0 Then Exit Sub

        If FactorTyp = 2 Then FattConv = 1 / FattConv
        t = t * FattConv

        w = Mid("###############################", 1, lest)
        ' d is the integer digit count, Int(log10|t| + 1), plus one for a minus sign, and the
        ' point goes right after those digits. Astr "1000" with factor 1/3600 gives t ≈ 0.2778, d
        ' = 0, pattern ".###" and result ".278".
        d = Int(Est * Math.Log(Math.Abs(t)) + 1)
        If t < 0 Then d = d + 1
        LAlo = d + 1
        If LAlo < 1 Then LAlo = 1
        If LAlo < lest Then Mid(w, LAlo) = "."
        Astr = Format(t, w)
        ' Format uses the current culture, so a comma decimal separator is replaced by a point.
        riz2 = InStr(Astr, ",") : If riz2 > 0 Then Mid(Astr, riz2) = "."
        ' Trailing zeros and a trailing point are overwritten with spaces, keeping the length, so
        ' "12.50" becomes "12.5 ".
        If LAlo < lest Then
            For i = lest To LAlo Step -1
                If Mid(Astr, i, 1) = "0" Or Mid(Astr, i, 1) = "." Then Mid(Astr, i) = " " Else Exit For
            Next i
        End If


    End Sub
#End Region


End Class
