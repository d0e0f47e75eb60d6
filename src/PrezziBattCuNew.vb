''' <summary>
''' Estimates the material cost, labour minutes and selling price of a finned tube coil described by
''' ARI. It writes the price to ARI.Prezzo, the weight to ARI.CoilWeight, and many totals to shared
''' fields of publicPrezzi. The single method works in stages. It resets the shared totals and
''' validates geometry, tube material, thickness and size. It then prices each component as weight
''' times unit cost, sums the timed operations into labour minutes, and applies geometry- and
''' material-specific markups. An unsupported combination either exits at once with a zero price or
''' sets publicPrezzi.ErrPrezzo to "Si", and that flag later zeroes weights, costs and price.
''' publicPrezzi.LetturaCod, PrezziBattCu.PuliziaTubiFreon and ProtezioneSuperfic.Protezioni are
''' called in that order, and later stages read shared fields such as TEMPOPUL and ExtraPesoFlange
''' after them.
''' </summary>
Public Class PrezziBattCuNew

    ''' <summary>
    ''' ARI is passed ByRef and serves as both input and output. The method reads dimensions,
    ''' materials and codes from it, and writes Prezzo, CoilWeight, MatColl, MatFrame and sometimes
    ''' ErCode/ErMesg back into the caller's structure.
    ''' </summary>
    Public Shared Sub PrezzoBattCuNew(ByRef ARI As AriType.Aridata)
        ' These three locals are typed Object, so arithmetic on them is late bound. A value that
        ' is never assigned stays Nothing.
        Dim CoeffLavAlette As Object
        Dim LunghColl As Object
        Dim TempoFilett As Object
        Dim Volume As Double
        Dim NumDistr As Integer
        Dim NumCircDistr As Integer
        Dim NRInt As Integer
        Dim jDiam As Integer

        Dim TempoBaseTagl, AlaTraversa, AlaLaterale, AlaTesta, CoeffTaglTubi, CoeffPrezzo, FattPasso As Single
        Dim PesoAletteTeorico, ProdAlette, CostoAttacco, CostoKgColl, CostoCurve, CostoDistributore As Single
        Dim CostoLamiera, CostoRiduz, CostoMAlett, CostoStagnAlette, MaggiorazPrz, CostoStagnTubi As Single
        Dim CostoTubCu, CostoTuboCurve, CostoTelaio, CostoTuboColl, DiTU As Single
        Dim RendAlette, RendTubi, RendTelaio, RendInserim, RendH, RendColl, RendSald As Single
        Dim RendCollaudo, RendImballo, RendM, RendN As Single
        Dim KCorrezione, KCorrezione2, TempoFisso, PesoLegaSaldColl, PesoLegaSaldTubi As Single
        Dim LunghCapillare, TempoPED, LunghTubi, NumPosizioni, NumTubiTot, NumSaldColl, NumSaldTubi As Single
        Dim NumCircColl, NumTraverse, NumPacchiAlette, NumCurve, AlettePerPacco, RealTotNT, PrezzoCu As Single
        Dim Pitch, Lined, Perimetro, PesoAletta, PesoCapillari, PesoTraverse, PesoCollettori, PesoCurve As Single
        Dim PesoAlettaNetta, PesoAletteNette, PesoLegaColl, PesoLegaTubi, PesoMetro, PesoAlette As Single
        Dim PesoLaterali, PesoTestate, Densita, PesoTelaio, PesoTubi, PesoCurveColl, PrezzoAl As Single
        Dim SpessAletta, SpessCurve, SpessTraverse, SpessLaterali, SpessTestate, SpessCurveColl As Single
        Dim SviluppoTraverse, SviluppoLaterali, SviluppoTestate As Single
        Dim TempoBase, TempoBaseProva, TempoBaseProva2, TempoCapill, TempoVar, CoeffTempo, CoeffCapill As Single
        Dim TempoCurve, TempoUnitCurva, TempoInserimento, TempoSaldAtt, TempoColl, TempoDistr As Single
        Dim TempoFilettatura, TempoSaldColl, TempoSaldDistr, CostoExtra, TempoTelaio, TempoProva As Single
        Dim TempoExtra, TempoCollaudo, MinAlette, MinTelaio, MinColl, MinImballo, MinTubi, MinSald As Single
        Dim TempoSaldCurve, TempoFlange, TempoVictaulic, MinTotali, TempoImballo As Single
        Dim KProva1, KProva2, KProva3 As Single
        Dim CostoAttacchi, CostoCapillari, CostoCollettori, CostoDistributori, CostoLegaColl, CostoLegaTubi As Single
        Dim CostoManodopera, CostoMateriali, PesoTot, TempoTagl, TempoAlette, TempoPosizione As Single

        ' Every shared publicPrezzi total that this method reports is reset before any check can
        ' exit. A call that stops early therefore leaves zeros instead of figures from the
        ' previous coil.
        Dim CostoTotTubi As Single = 0
        CostoStagnTubi = 0
        CostoCurve = 0
        CostoRiduz = 0
        Dim CostoTotCurveColl As Single = 0
        Dim CostoAlette As Single = 0
        CostoStagnAlette = 0
        Dim CostoAletteExtra As Single = 0
        CostoCollettori = 0
        CostoAttacco = 0
        CostoAttacchi = 0
        TempoFlange = 0
        CostoDistributori = 0
        publicPrezzi.TotCostoFlange = 0
        CostoLegaTubi = 0
        CostoLegaColl = 0
        CostoTelaio = 0
        Dim PesoExtra As Single = 0
        publicPrezzi.TotPesoFlange = 0
        publicPrezzi.TotPesoControFlange = 0
        publicPrezzi.TotPesoSetBulloni = 0
        publicPrezzi.ExtraPesoFlange = 0
        PesoTot = 0
        publicPrezzi.PesoEffBatt = 0
        CostoMateriali = 0
        CostoExtra = 0
        CostoManodopera = 0
        ' ErrPrezzo starts as "No". Checks below only raise it to "Si", with one exception: the
        ' no-fin branch further down resets it to "No" and so clears any fin-price error raised
        ' before it.
        publicPrezzi.ErrPrezzo = "No"
        RealTotNT = 0
        publicPrezzi.TotCostiBattCalc = 0
        PrezzoAl = 0
        ARI.Prezzo = 0
        PrezzoCu = 0
        ' LetturaCod runs after the resets, so any shared value it sets is not wiped by them.
        publicPrezzi.LetturaCod(ARI)

        ' A coil whose circuiting is flagged as not possible is refused with a zero price, except
        ' for one specific registered user name, which continues to be priced.
        If ARI.CircNotPossib Then
            If Trim(ARI.REGISTRATION.User) <> "CALVATRA" Then
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                Exit Sub
            End If
        End If

        ' The geometry code fixes three constants used throughout: Lined (row spacing, multiplied
        ' by NT for coil height), Pitch (second fin dimension) and DiTU (tube outer diameter used
        ' in every tube-weight formula). Any code other than 10, 1, 2 or 3 exits with a zero
        ' price.
        If ARI.Geometria = 10 Then
            Lined = 40
            Pitch = 34.64
            DiTU = 16.5
        ElseIf ARI.Geometria = 1 Then
            Lined = 60
            Pitch = 30
            DiTU = 16.5
        ElseIf ARI.Geometria = 2 Then
            Lined = 30
            Pitch = 30
            DiTU = 16.5
        ElseIf ARI.Geometria = 3 Then
            Lined = 30
            Pitch = 25.98
            DiTU = 12.7
        Else
            CostoTubCu = 0
            publicPrezzi.ErrPrezzo = "Si"
            ARI.Prezzo = 0
            Exit Sub
        End If

        ' Only tube material codes 1 and 2 are priced, both with density 9. The per-weight tube
        ' price is picked by exact thickness, and the allowed thicknesses differ between geometry
        ' 3 and the other geometries. The F suffix makes each literal a Single, so a Single
        ' thickness of 0.4 matches. An unlisted thickness or material exits with a zero price.
        If ARI.TubMat = 1 Or ARI.TubMat = 2 Then
            Densita = 9
            If ARI.Geometria = 1 Or ARI.Geometria = 2 Or ARI.Geometria = 10 Then
                If ARI.TubThick = 0.4F Then
                    CostoTubCu = publicPrezzi.Tubo58x04Cu
                ElseIf ARI.TubThick = 0.5F Then
                    CostoTubCu = publicPrezzi.Tubo58x05Cu
                ElseIf ARI.TubThick = 0.7F Then
                    CostoTubCu = publicPrezzi.Tubo58x07Cu
                ElseIf ARI.TubThick = 1 Then
                    CostoTubCu = publicPrezzi.Tubo58x10Cu
                Else
                    CostoTubCu = 0
                    publicPrezzi.ErrPrezzo = "Si"
                    ARI.Prezzo = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 3 Then
                If ARI.TubThick = 0.35F Then
                    CostoTubCu = publicPrezzi.Tubo12x035Cu
                ElseIf ARI.TubThick = 0.5F Then
                    CostoTubCu = publicPrezzi.Tubo12x050Cu
                ElseIf ARI.TubThick = 0.7F Then
                    CostoTubCu = publicPrezzi.Tubo12x070Cu
                Else
                    CostoTubCu = 0
                    publicPrezzi.ErrPrezzo = "Si"
                    ARI.Prezzo = 0
                    Exit Sub
                End If
            End If
        Else
            CostoTubCu = 0
            publicPrezzi.ErrPrezzo = "Si"
            ARI.Prezzo = 0
            Exit Sub
        End If

        ' The size limits apply to everyone except the specific registered user name. They are at
        ' most 16 rows; NT at most 42, 84, 63 or 84 for geometries 1, 2, 10 and 3; and IA at most
        ' 5600. Exceeding any limit exits with a zero price.
        If RTrim(ARI.REGISTRATION.User) <> "CALVATRA" Then
            If ARI.NR > 16 Then
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                Exit Sub
            End If
            If ARI.Geometria = 1 Then
                If ARI.NT > 42 Then
                    publicPrezzi.ErrPrezzo = "Si"
                    ARI.Prezzo = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 2 Then
                If ARI.NT > 84 Then
                    publicPrezzi.ErrPrezzo = "Si"
                    ARI.Prezzo = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 10 Then
                If ARI.NT > 63 Then
                    publicPrezzi.ErrPrezzo = "Si"
                    ARI.Prezzo = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 3 Then
                If ARI.NT > 84 Then
                    publicPrezzi.ErrPrezzo = "Si"
                    ARI.Prezzo = 0
                    Exit Sub
                End If
            End If
            If ARI.IA > 5600 Then
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                Exit Sub
            End If
        End If

        ' For half-row coils the total tube count comes ready-made from ARI.RealTotNT. Otherwise
        ' it is rows times tubes per row, for example 4 × 10 = 40.
        If ARI.HalfRow Then
            RealTotNT = ARI.RealTotNT
        Else
            RealTotNT = ARI.NR * ARI.NT
        End If

        ' Each straight tube is IA plus 50, with 2% added, converted from thousandths and
        ' multiplied by the tube count. For example, IA = 1000 with 40 tubes gives 1050 × 1.02 /
        ' 1000 × 40 = 42.84.
        LunghTubi = (ARI.IA + 50) * 1.02 / 1000 * RealTotNT
        ' The weight per metre is the wall ring area taken as mean diameter × 3.14 × thickness,
        ' times density / 1000. With DiTU 16.5, thickness 0.5 and density 9 this is 16.0 × 3.14 ×
        ' 0.5 × 9 / 1000 ≈ 0.226, so 42.84 gives a tube weight of about 9.69.
        PesoMetro = (DiTU - ARI.TubThick) * 3.14 * ARI.TubThick * Densita / 1000
        PesoTubi = LunghTubi * PesoMetro
        ' SfridTubiFe is a percentage allowance applied on top of the net tube cost. A value of 3
        ' multiplies the cost by 1.03.
        CostoTotTubi = PesoTubi * CostoTubCu * (1 + publicPrezzi.SfridTubiFe / 100)

        ' A zero tube cost flags the error and skips every remaining stage, because they all sit
        ' inside the Else. Weights and costs then keep their reset zeros.
        If CostoTotTubi = 0 Then
            publicPrezzi.ErrPrezzo = "Si"
            ARI.Prezzo = 0
        Else
            ' Material code 2 adds a tinning cost proportional to tube weight. Code 1 adds
            ' nothing.
            If ARI.TubMat = 2 Then
                CostoStagnTubi = PesoTubi * publicPrezzi.StagnaTubi
            Else
                CostoStagnTubi = 0
            End If

            ' Each circuit's inlet and outlet tube ends need no return bend, so there is one bend
            ' per tube beyond the circuit count. For example, 40 tubes in 4 circuits gives 36
            ' bends.
            If RealTotNT = ARI.NC Then
                NumCurve = 0
            Else
                NumCurve = RealTotNT - ARI.NC
            End If

            ' Return bends are priced from their own wall thickness, which steps up from the
            ' straight-tube thickness. For example, 0.4 → 0.5 and 0.5 → 0.7 on geometries 1 and
            ' 10, while geometry 2 always uses 1. An unlisted thickness exits with a zero price.
            If ARI.TubMat = 1 Or ARI.TubMat = 2 Then
                Densita = 9
                If ARI.Geometria = 1 Or ARI.Geometria = 10 Then
                    If ARI.TubThick = 0.4F Then
                        SpessCurve = 0.5
                        CostoTuboCurve = publicPrezzi.Tubo58x04Cu
                    ElseIf ARI.TubThick = 0.5F Then
                        SpessCurve = 0.7
                        CostoTuboCurve = publicPrezzi.Tubo58x10Cu
                    ElseIf ARI.TubThick = 0.7F Then
                        SpessCurve = 1
                        CostoTuboCurve = publicPrezzi.Tubo58x10Cu
                    ElseIf ARI.TubThick = 1 Then
                        SpessCurve = 1
                        CostoTuboCurve = publicPrezzi.Tubo58x10Cu
                    Else
                        CostoTuboCurve = 0
                        SpessCurve = 0
                        publicPrezzi.ErrPrezzo = "Si"
                        ARI.Prezzo = 0
                        Exit Sub
                    End If
                ElseIf ARI.Geometria = 2 Then
                    SpessCurve = 1
                    CostoTuboCurve = publicPrezzi.Tubo58x10Cu
                ElseIf ARI.Geometria = 3 Then
                    If ARI.TubThick = 0.35F Then
                        SpessCurve = 0.5
                        CostoTuboCurve = publicPrezzi.Tubo12x050Cu
                    ElseIf ARI.TubThick = 0.5F Then
                        SpessCurve = 0.7
                        CostoTuboCurve = publicPrezzi.Tubo12x070Cu
                    ElseIf ARI.TubThick = 0.7F Then
                        SpessCurve = 0.7
                        CostoTuboCurve = publicPrezzi.Tubo12x070Cu
                    Else
                        CostoTuboCurve = 0
                        publicPrezzi.ErrPrezzo = "Si"
                        ARI.Prezzo = 0
                        Exit Sub
                    End If
                End If
            Else
                SpessCurve = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If

            ' Each bend is taken as a half circle of diameter Lined plus 30 straight. For Lined 40
            ' this is (20 × 3.14 + 30) / 1000 = 0.0928 per bend, multiplied by the bend count and
            ' the per-metre weight of the bend stock.
            PesoMetro = (DiTU - SpessCurve) * 3.14 * SpessCurve * Densita / 1000
            PesoCurve = (Lined / 2 * 3.14 + 30) / 1000 * NumCurve * PesoMetro
            CostoCurve = PesoCurve * CostoTuboCurve

            ' The tubes joining circuits to the collectors use 0.5 or 0.7 wall on geometry 3 and
            ' 0.7 or 1 on the others. The thicker wall is chosen only for the thickest tube
            ' option.
            If ARI.Geometria = 3 Then
                SpessCurveColl = 0.5
                CostoTuboColl = publicPrezzi.Tubo12x050Cu
                If ARI.TubThick = 0.7F Then
                    SpessCurveColl = 0.7
                    CostoTuboColl = publicPrezzi.Tubo12x070Cu
                End If
            Else
                SpessCurveColl = 0.7
                CostoTuboColl = publicPrezzi.Tubo58x10Cu
                If ARI.TubThick = 1 Then
                    SpessCurveColl = 1
                    CostoTuboColl = publicPrezzi.Tubo58x10Cu
                End If
            End If

            ' Each circuit has two connection stubs of 0.08 each, so 4 circuits give 0.64 of stub
            ' tube.
            LunghTubi = 0.08 * ARI.NC * 2
            PesoMetro = (DiTU - SpessCurveColl) * 3.14 * SpessCurveColl * Densita / 1000
            PesoCurveColl = LunghTubi * PesoMetro
            CostoTotCurveColl = PesoCurveColl * CostoTuboColl

            ' Fin thickness comes from ARI.YF. It selects both the fin material density and the
            ' price per weight, and only listed exact values are priced; anything else sets the
            ' error flag.
            SpessAletta = ARI.YF
            If ARI.FinCod.MATER = 1 Then
                Densita = 2.7
                If ARI.Geometria = 3 Then
                    ' On geometry 3 with fin material code 1, a thickness of 0.115 is treated as
                    ' 0.12, so both get the same price line.
                    If SpessAletta = 0.115F Then SpessAletta = 0.12F
                    If SpessAletta = 0.12F Then
                        CostoMAlett = publicPrezzi.AlettaAl12_P3012
                    ElseIf SpessAletta = 0.15F And RTrim(ARI.REGISTRATION.Cliente) = "JALBERA" Then
                        CostoMAlett = publicPrezzi.AlettaAl12_P3012
                    ElseIf SpessAletta = 0.23F Then
                        CostoMAlett = publicPrezzi.AlettaAl23_P3012
                    Else
                        CostoMAlett = 0
                        publicPrezzi.ErrPrezzo = "Si"
                    End If
                Else
                    If SpessAletta = 0.13F Then
                        CostoMAlett = publicPrezzi.AlettaAl15
                    ElseIf SpessAletta = 0.12F Then
                        CostoMAlett = publicPrezzi.AlettaAl12
                    ElseIf SpessAletta = 0.15F And RTrim(ARI.REGISTRATION.Cliente) = "JALBERA" Then
                        CostoMAlett = publicPrezzi.AlettaAl15
                    ElseIf SpessAletta = 0.18F Then
                        CostoMAlett = publicPrezzi.AlettaAl20
                    ElseIf SpessAletta = 0.2F Then
                        CostoMAlett = publicPrezzi.AlettaAl20
                    ElseIf SpessAletta = 0.23F Then
                        CostoMAlett = publicPrezzi.AlettaAl25
                    ElseIf SpessAletta = 0.25F Then
                        CostoMAlett = publicPrezzi.AlettaAl25
                    Else
                        CostoMAlett = 0
                        publicPrezzi.ErrPrezzo = "Si"
                    End If
                End If
            ElseIf ARI.FinCod.MATER = 4 Then
                Densita = 3
                If ARI.Geometria = 3 Then
                    If SpessAletta = 0.12F Then
                        CostoMAlett = publicPrezzi.AlettaAluver15
                    ElseIf SpessAletta = 0.13F Then
                        CostoMAlett = publicPrezzi.AlettaAluver15
                    ElseIf SpessAletta = 0.18F Then
                        CostoMAlett = publicPrezzi.AlettaAluver15
                    ElseIf SpessAletta = 0.23F Then
                        CostoMAlett = publicPrezzi.AlettaAluver25
                    Else
                        CostoMAlett = 0
                        publicPrezzi.ErrPrezzo = "Si"
                    End If
                ElseIf ARI.Geometria = 10 Then
                    If SpessAletta = 0.13F Then
                        CostoMAlett = publicPrezzi.AlettaAluver15
                    ElseIf SpessAletta = 0.12F Then
                        ' A 0.12 fin is charged at the 0.15-class price scaled by 13/12. For
                        ' example, a price of 12.0 becomes 13.0.
                        CostoMAlett = publicPrezzi.AlettaAluver15 / 12 * 13
                    ElseIf SpessAletta = 0.15F Then
                        CostoMAlett = publicPrezzi.AlettaAluver15
                    ElseIf SpessAletta = 0.18F Then
                        CostoMAlett = publicPrezzi.AlettaAluver25
                    ElseIf SpessAletta = 0.25F Then
                        CostoMAlett = publicPrezzi.AlettaAluver25
                    ElseIf SpessAletta = 0.23F Then
                        CostoMAlett = publicPrezzi.AlettaAluver25
                    Else
                        CostoMAlett = 0
                        publicPrezzi.ErrPrezzo = "Si"
                    End If
                Else
                    If SpessAletta = 0.13F Then
                        CostoMAlett = publicPrezzi.AlettaAluver15
                    ElseIf SpessAletta = 0.12F Then
                        CostoMAlett = publicPrezzi.AlettaAluver15 / 12 * 13
                    ElseIf SpessAletta = 0.15F Then
                        CostoMAlett = publicPrezzi.AlettaAluver15
                    ElseIf SpessAletta = 0.18F Then
                        CostoMAlett = publicPrezzi.AlettaAluver25
                    ElseIf SpessAletta = 0.25F Then
                        CostoMAlett = publicPrezzi.AlettaAluver25
                    ElseIf SpessAletta = 0.23F Then
                        CostoMAlett = publicPrezzi.AlettaAluver25
                    Else
                        CostoMAlett = 0
                        publicPrezzi.ErrPrezzo = "Si"
                    End If
                End If
            ElseIf ARI.FinCod.MATER = 2 Then
                ' Fin material codes 2 and 3 accept only 0.1 in general. The specific registered
                ' user name may also use 0.2 or 0.15, all at the same price.
                Densita = 9
                If SpessAletta = 0.1F Then
                    CostoMAlett = publicPrezzi.AlettaCu12
                ElseIf RTrim(ARI.REGISTRATION.User) = "CALVATRA" Then
                    If SpessAletta = 0.2F Or SpessAletta = 0.15F Then
                        CostoMAlett = publicPrezzi.AlettaCu12
                    Else
                        CostoMAlett = 0
                        publicPrezzi.ErrPrezzo = "Si"
                    End If
                Else
                    CostoMAlett = 0
                    publicPrezzi.ErrPrezzo = "Si"
                End If
            ElseIf ARI.FinCod.MATER = 3 Then
                Densita = 9
                If SpessAletta = 0.1F Then
                    CostoMAlett = publicPrezzi.AlettaCu12
                ElseIf RTrim(ARI.REGISTRATION.User) = "CALVATRA" Then
                    If SpessAletta = 0.2F Or SpessAletta = 0.15F Then
                        CostoMAlett = publicPrezzi.AlettaCu12
                    Else
                        CostoMAlett = 0
                        publicPrezzi.ErrPrezzo = "Si"
                    End If
                Else
                    CostoMAlett = 0
                    publicPrezzi.ErrPrezzo = "Si"
                End If
            ElseIf ARI.FinCod.MATER = 5 And Trim(ARI.REGISTRATION.User) = "CALVATRA" Then
                Densita = 2.7
                If ARI.Geometria = 3 Then
                    CostoMAlett = 0
                    publicPrezzi.ErrPrezzo = "Si"
                ElseIf SpessAletta = 0.13F Then
                    CostoMAlett = publicPrezzi.AlettaAlMg
                ElseIf SpessAletta = 0.23F Then
                    CostoMAlett = publicPrezzi.AlettaAlMg25
                Else
                    CostoMAlett = 0
                    publicPrezzi.ErrPrezzo = "Si"
                End If
            Else
                Densita = 0
                CostoMAlett = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If

            ' A zero fin thickness or a fin spacing below 0.1 means a coil without fins. A nominal
            ' fin weight and cost are still computed from thickness 0.13, density 2.7 and spacing
            ' 2.5, for example 40 × 34.64 × 0.13 × 2.7 / 1e6 ≈ 0.000486 per fin. That nominal cost
            ' is removed again before the price is formed.
            If SpessAletta = 0 Or ARI.PA < 0.1 Then
                publicPrezzi.ErrPrezzo = "No"
                PesoAlette = 0
                CostoAlette = 0
                CostoMAlett = 0
                PesoAletteTeorico = 0
                CostoAletteExtra = 0
                ' CInt rounds to the nearest integer, with halves going to the even neighbour, so
                ' NR = 2.5 counts as 2 rows. Fewer than one row counts as one.
                NRInt = CInt(ARI.NR)
                If ARI.NR < 1 Then NRInt = 1
                PesoAletta = Lined * Pitch * 0.13 * 2.7 / 1000000
                PesoAlette = ARI.IA / 2.5 * NRInt * ARI.NT * PesoAletta
                CostoAlette = PesoAlette * publicPrezzi.AlettaAl15 * (1 + publicPrezzi.SfridAlette / 100)
            Else
                If ARI.NR < 1 Then
                    NRInt = 1
                Else
                    NRInt = CInt(ARI.NR)
                End If
                ' Fin weight is face area times thickness times density, times the fin count IA /
                ' PA per tube column. For example, 40 × 34.64 × 0.12 × 2.7 / 1e6 ≈ 0.000449 per
                ' fin; IA 1000, PA 2.5, 4 rows and 10 tubes give 16000 fins, or about 7.18.
                PesoAletta = Lined * Pitch * SpessAletta * Densita / 1000000
                PesoAlette = ARI.IA / ARI.PA * NRInt * ARI.NT * PesoAletta
                CostoAlette = PesoAlette * CostoMAlett * (1 + publicPrezzi.SfridAlette / 100)
                ' A zero fin cost here means the material and thickness combination had no price,
                ' so the method exits with a zero price.
                If CostoAlette = 0 Then
                    publicPrezzi.ErrPrezzo = "Si"
                    ARI.Prezzo = 0
                    Exit Sub
                End If
                ' The net fin weight subtracts a fixed 132.665 from each fin face area. It feeds
                ' PesoEffBatt, while the gross PesoAlette feeds PesoTot. In the no-fin branch the
                ' net weight stays zero.
                PesoAlettaNetta = (Lined * Pitch - 132.665) * SpessAletta * Densita / 1000000
                PesoAletteNette = ARI.IA / ARI.PA * NRInt * ARI.NT * PesoAlettaNetta
            End If

            ' Only fin material code 3 carries a tinning cost. If the tinning option is zero, that
            ' combination is flagged as an error and the shared tinning price is cleared.
            If ARI.FinCod.MATER = 3 And publicPrezzi.InDataStagnatura = 0 Then
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                CostoStagnAlette = 0
                publicPrezzi.StagnAlette = 0
            ElseIf ARI.FinCod.MATER = 3 Then
                CostoStagnAlette = PesoAlette * publicPrezzi.StagnAlette
            Else
                CostoStagnAlette = 0
            End If
            If SpessAletta = 0 Or ARI.PA < 0.1 Then CostoStagnAlette = 0

            ' Copper-based fins of 0.1 thickness with spacing above 4 get warning code 014. The
            ' price is also flagged as an error, except for the specific registered user name.
            If ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
                If SpessAletta = 0.1F And ARI.PA > 4 Then
                    ARI.ErCode = "014"
                    ARI.ErMesg = "ATTENTION : Copper fins with spacing not possible (<= 4.0 mm) - PLEASE CHECK INPUT DATA "
                    If Trim(ARI.REGISTRATION.User) <> "CALVATRA" Then publicPrezzi.ErrPrezzo = "Si"
                End If
            End If

            ' jDiam is a local copy of the collector size index. It may be decremented below, and
            ' it is later overwritten with an unrelated count, so ARI.jDiam itself is left
            ' unchanged.
            jDiam = ARI.jDiam
            ' An ED or CO coil with exactly one circuit per gas connection has no collectors. NCol
            ' is set to 0 and DiamCol is set to 16, so the later collector timing, welding and
            ' threading steps contribute only their zero-count values.
            If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") And ARI.NC / ARI.NCGas = 1 Then
                publicPrezzi.DiamCol = 16
                publicPrezzi.SpessCol = ARI.TubThick
                publicPrezzi.NCol = 0
                PesoCollettori = 0
                CostoCollettori = 0
            ElseIf jDiam > 0 Then
                If Trim(ARI.FunctionString) = "ED" Then
                    publicPrezzi.NCol = ARI.NCGas
                ElseIf Trim(ARI.FunctionString) = "CO" Then
                    publicPrezzi.NCol = ARI.NCGas * 2
                Else
                    publicPrezzi.NCol = 2
                End If

                ' Copper collectors are used when chosen explicitly or when the function is ED or
                ' CO. Diameter and wall come from the size tables for that case, looked up by
                ' jDiam through AirUt2.fng, and the copper price per weight comes from
                ' ColleCOSTCU.
                If ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                    publicPrezzi.MatCol = "Cu"
                    If Trim(ARI.FunctionString) = "ED" Then
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(jDiam, "28  36  42  60  76  89  108     ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(jDiam, "2.0 2.0 2.5 2.0 2.0 2.0 2.5 0.0 ", 4))
                    ElseIf Trim(ARI.FunctionString) = "CO" Then
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(jDiam, "18  22  28  36  42  60  76  89  108 ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(jDiam, "2.0 2.0 2.0 2.0 2.5 2.0 2.0 2.0 2.5 ", 4))
                    ElseIf ARI.Geometria = 3 Then
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(jDiam, "22  28  36  42  48  60  76  89  108     ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(jDiam, "1.0 1.0 1.0 1.0 1.5 1.5 2.0 2.0 2.5 0.0 ", 4))
                        ' After the geometry 3 diameters are read, indices above 2 are shifted
                        ' down by one before they index the cost array. The shifted value also
                        ' feeds the attachment lookup and the size thresholds below.
                        If jDiam > 2 Then jDiam = jDiam - 1
                    Else
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(jDiam, "22  36  42  48  60  76  89  108     ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(jDiam, "1.0 1.0 1.0 1.5 1.5 2.0 2.0 2.5 0.0 ", 4))
                    End If
                    CostoKgColl = publicPrezzi.ExtraPrz.ColleCOSTCU(jDiam)
                    Densita = 9
                ElseIf ARI.InDataCollMat <= 1 Then
                    publicPrezzi.MatCol = "Fe"
                    If ARI.Geometria = 3 Then
                        publicPrezzi.DiamInch = Mid("1/2   3/4   1     1 1/4 1 1/2 2     2 1/2 3     4     5     6     8     ", (jDiam - 1) * 6 + 1, 6)
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(jDiam, "21  27  33  42  48  60  76  89  114 139 168 219 ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(jDiam, "2.9 2.9 2.9 2.9 2.9 3.2 3.2 3.6 4.0 5.0 5.0 6.3 ", 4))
                        If jDiam > 2 Then jDiam = jDiam - 1
                        CostoKgColl = publicPrezzi.ExtraPrz.ColleCOSTFE(jDiam)
                    Else
                        publicPrezzi.DiamInch = Mid("1/2   1     1 1/4 1 1/2 2     2 1/2 3     4     5     6     8     ", (jDiam - 1) * 6 + 1, 6)
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(jDiam, "21  33  42  48  60  76  89  114 139 168 219 ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(jDiam, "2.9 2.9 2.9 2.9 3.2 3.2 3.6 4.0 5.0 5.0 6.3 ", 4))
                        CostoKgColl = publicPrezzi.ExtraPrz.ColleCOSTFE(jDiam)
                    End If
                    Densita = 8
                Else
                    CostoKgColl = 0
                    publicPrezzi.ErrPrezzo = "Si"
                End If

                ' Collector length is coil height NT × Lined plus 150. With DiamCol 42, wall 1 and
                ' density 9, the weight per metre is 41 × 3.14 × 1 × 9 / 1000 ≈ 1.159. NT 10 with
                ' Lined 40 gives 0.55 per collector, so two collectors weigh about 1.27 before the
                ' SfridoColl percentage.
                PesoMetro = (publicPrezzi.DiamCol - publicPrezzi.SpessCol) * 3.14 * publicPrezzi.SpessCol * Densita / 1000
                PesoCollettori = (ARI.NT * Lined + 150) / 1000 * publicPrezzi.NCol * PesoMetro
                CostoCollettori = PesoCollettori * CostoKgColl * (1 + publicPrezzi.SfridoColl / 100)
                If CostoCollettori = 0 Then publicPrezzi.ErrPrezzo = "Si"
            Else
                publicPrezzi.ErrPrezzo = "Si"
            End If

            ' MatColl is copied from the shared MatCol. On the single-circuit ED/CO path MatCol is
            ' not assigned in this method, so it holds whatever publicPrezzi already contained.
            ARI.MatColl = publicPrezzi.MatCol

            ' Only copper collectors on functions other than ED/CO get a per-collector fitting
            ' price, for indices 1 to 8. All other cases start from zero here.
            If ARI.InDataCollMat = 2 Then
                If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                    CostoAttacco = 0
                    CostoAttacchi = 0
                Else
                    If jDiam < 9 And jDiam > 0 Then
                        CostoAttacco = publicPrezzi.ExtraPrz.BocchelliOt(jDiam)
                    Else
                        CostoAttacco = 0
                    End If
                    CostoAttacchi = CostoAttacco * publicPrezzi.NCol
                End If
            Else
                CostoAttacco = 0
                CostoAttacchi = 0
            End If

            ' Steel collectors at or above the largest sizes use one fixed fitting price per
            ' collector. The threshold is index 10 on geometry 3, compared after the shift above,
            ' and 9 elsewhere. Smaller steel sizes keep the zero set above.
            If ARI.InDataCollMat <= 1 Then
                If ARI.Geometria = 3 Then
                    If jDiam >= 10 Then
                        CostoAttacchi = publicPrezzi.CostoAttFe5 * publicPrezzi.NCol
                        CostoAttacco = publicPrezzi.CostoAttFe5
                    End If
                Else
                    If jDiam >= 9 Then
                        CostoAttacchi = publicPrezzi.CostoAttFe5 * publicPrezzi.NCol
                        CostoAttacco = publicPrezzi.CostoAttFe5
                    End If
                End If
            End If

            ' Distributors are priced only for ED with more than one circuit per gas connection.
            ' Each distributor feeds half the circuits of its gas connection, rounded up. For
            ' example, NC 12 and NCGas 2 give 3, and NC 14 gives 3.5, which becomes 4.
            If Trim(ARI.FunctionString) = "ED" And ARI.NC / ARI.NCGas = 1 Then
                CostoDistributore = 0
                CostoDistributori = 0
            Else
                If Trim(ARI.FunctionString) = "ED" Then
                    If ARI.NC / 2 / ARI.NCGas = Int(ARI.NC / 2 / ARI.NCGas) Then
                        NumCircDistr = CInt(ARI.NC / 2 / ARI.NCGas)
                    Else
                        NumCircDistr = CInt(Int(ARI.NC / 2 / ARI.NCGas) + 1)
                    End If
                    ' Distributor prices are tabled up to 18 outlets. A larger count zeroes the
                    ' cost, and since the total is unit cost × NCGas, ED then gets the error flag.
                    If NumCircDistr > 18 Then
                        CostoDistributore = 0
                        CostoDistributori = 0
                    Else
                        CostoDistributore = publicPrezzi.ExtraPrz.Distributori(NumCircDistr)
                    End If
                Else
                    CostoDistributore = 0
                    CostoDistributori = 0
                End If
                CostoDistributori = CostoDistributore * ARI.NCGas
                If CostoDistributori = 0 And Trim(ARI.FunctionString) = "ED" Then publicPrezzi.ErrPrezzo = "Si"
            End If

            ' ED capillaries are half the coil height plus 250 each, with a floor of 700. For
            ' example, NT 10 with Lined 40 gives 450, which is raised to 700. With a weight per
            ' metre of 21.98 × 9 / 1000 ≈ 0.198, 12 circuits weigh about 1.66.
            If Trim(ARI.FunctionString) = "ED" And ARI.NC / ARI.NCGas = 1 Then
                PesoCapillari = 0
                CostoCapillari = 0
            Else
                If Trim(ARI.FunctionString) = "ED" Then
                    Densita = 9
                    LunghCapillare = ARI.NT * Lined / 2 + 250
                    If LunghCapillare < 700 Then LunghCapillare = 700
                    PesoMetro = 21.98 * Densita / 1000
                    PesoCapillari = LunghCapillare * ARI.NC / 1000 * PesoMetro
                Else
                    PesoCapillari = 0
                    CostoCapillari = 0
                End If
                CostoCapillari = PesoCapillari * publicPrezzi.CostoCapillCu
                If Trim(ARI.FunctionString) = "ED" And CostoCapillari = 0 Then publicPrezzi.ErrPrezzo = "Si"
            End If

            ' Frame material codes 0 and 1 both map to the same sheet. An unlisted code leaves
            ' MatTelaio at its previous shared value.
            If ARI.InDataFrameMat = 0 Then
                publicPrezzi.MatTelaio = "FeZn"
            ElseIf ARI.InDataFrameMat = 1 Then
                publicPrezzi.MatTelaio = "FeZn"
            ElseIf ARI.InDataFrameMat = 2 Then
                publicPrezzi.MatTelaio = "A304"
            ElseIf ARI.InDataFrameMat = 3 Then
                publicPrezzi.MatTelaio = "A316"
            ElseIf ARI.InDataFrameMat = 4 Then
                publicPrezzi.MatTelaio = "Al"
            End If
            ARI.MatFrame = publicPrezzi.MatTelaio
            ' ARI.MatFrame already holds the requested material. An "Al" frame on a coil whose
            ' tubes and fins weigh over 300 is then priced as the "A304" sheet.
            If publicPrezzi.MatTelaio = "Al" And PesoTubi + PesoAlette > 300 Then publicPrezzi.MatTelaio = "A304"

            ' The end plate and side thicknesses step up with the weight of tubes plus fins, and
            ' IA splits two of the bands. For example, a weight of 350 gives 2.5 and 2. Above 1500
            ' the thicknesses become 0, which zeroes the frame cost and flags an error below.
            If publicPrezzi.MatTelaio = "FeZn" Then
                CostoLamiera = publicPrezzi.ExtraPrz.CostoLAM(2)
                Densita = 8
                If PesoTubi + PesoAlette <= 150 Then
                    SpessTestate = 1.5
                    SpessLaterali = 1.5
                ElseIf PesoTubi + PesoAlette > 150 And PesoTubi + PesoAlette <= 300 And ARI.IA < 3500 Then
                    SpessTestate = 2
                    SpessLaterali = 1.5
                ElseIf PesoTubi + PesoAlette > 150 And PesoTubi + PesoAlette <= 300 And ARI.IA > 3499 Then
                    SpessTestate = 2
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 300 And PesoTubi + PesoAlette <= 400 Then
                    SpessTestate = 2.5
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 400 And PesoTubi + PesoAlette <= 500 And ARI.IA < 4000 Then
                    SpessTestate = 2.5
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 400 And PesoTubi + PesoAlette <= 500 And ARI.IA > 3999 Then
                    SpessTestate = 3
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 500 And PesoTubi + PesoAlette <= 800 Then
                    SpessTestate = 3
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 800 And PesoTubi + PesoAlette <= 1100 Then
                    SpessTestate = 4
                    SpessLaterali = 2
                    ' In this band the shared FianchiLamieraNera flag is also set to True. This
                    ' method does not clear it anywhere.
                    publicPrezzi.FianchiLamieraNera = True
                ElseIf PesoTubi + PesoAlette > 1100 And PesoTubi + PesoAlette <= 1500 Then
                    SpessTestate = 4
                    SpessLaterali = 4
                ElseIf PesoTubi + PesoAlette > 1500 Then
                    SpessTestate = 0
                    SpessLaterali = 0
                End If
            ElseIf publicPrezzi.MatTelaio = "A304" Or publicPrezzi.MatTelaio = "A316" Then
                If publicPrezzi.MatTelaio = "A304" Then
                    CostoLamiera = publicPrezzi.ExtraPrz.CostoLAM(3)
                ElseIf publicPrezzi.MatTelaio = "A316" Then
                    CostoLamiera = publicPrezzi.ExtraPrz.CostoLAM(4)
                End If
                Densita = 8
                If PesoTubi + PesoAlette <= 150 Then
                    SpessTestate = 1.5
                    SpessLaterali = 1.5
                ElseIf PesoTubi + PesoAlette > 150 And PesoTubi + PesoAlette <= 300 And ARI.IA < 3500 Then
                    SpessTestate = 2
                    SpessLaterali = 1.5
                ElseIf PesoTubi + PesoAlette > 150 And PesoTubi + PesoAlette <= 300 And ARI.IA > 3499 Then
                    SpessTestate = 2
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 300 And PesoTubi + PesoAlette <= 400 Then
                    SpessTestate = 2.5
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 400 And PesoTubi + PesoAlette <= 500 And ARI.IA < 4000 Then
                    SpessTestate = 2.5
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 400 And PesoTubi + PesoAlette <= 500 And ARI.IA > 3999 Then
                    SpessTestate = 3
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 500 And PesoTubi + PesoAlette <= 800 Then
                    SpessTestate = 3
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 800 And PesoTubi + PesoAlette <= 1100 Then
                    SpessTestate = 4
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 1100 And PesoTubi + PesoAlette <= 1500 Then
                    SpessTestate = 4
                    SpessLaterali = 4
                ElseIf PesoTubi + PesoAlette > 1500 Then
                    SpessTestate = 0
                    SpessLaterali = 0
                End If
            ElseIf publicPrezzi.MatTelaio = "Al" Then
                CostoLamiera = publicPrezzi.ExtraPrz.CostoLAM(5)
                Densita = 2.7
                If PesoTubi + PesoAlette <= 100 Then
                    SpessTestate = 2
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 100 And PesoTubi + PesoAlette <= 200 Then
                    SpessTestate = 3
                    SpessLaterali = 2
                ElseIf PesoTubi + PesoAlette > 200 And PesoTubi + PesoAlette <= 300 Then
                    SpessTestate = 3
                    SpessLaterali = 2
                Else
                    SpessTestate = 0
                    SpessLaterali = 0
                End If
            Else
                CostoLamiera = 0
                Densita = 0
            End If

            ' One cross member is used per full 1900 of length for fin material codes 1, 4 and 5,
            ' and per full 1500 for codes 2 and 3. For example, IA 4000 gives 2 and 2. Any other
            ' fin code leaves the count at zero.
            If ARI.FinCod.MATER = 1 Or ARI.FinCod.MATER = 4 Or ARI.FinCod.MATER = 5 Then
                NumTraverse = Int(ARI.IA / 1900)
            ElseIf ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
                NumTraverse = Int(ARI.IA / 1500)
            End If

            ' Each frame part is a formed channel whose sheet width is frame depth plus two
            ' flanges plus 24, less an allowance per thickness. For example, depth 200, flange 40
            ' and thickness 2 give 200 + 80 + 24 − 16 = 288.
            AlaTesta = 40
            AlaLaterale = 40
            AlaTraversa = 20
            SpessTraverse = SpessLaterali
            SviluppoTestate = ARI.FrameDepth + 2 * AlaTesta + 24 - 8 * SpessTestate
            ' The two end plates run the full IA. Width 288, IA 1000, thickness 2 and density 8
            ' give 288 × 1000 × 2 × 2 × 8 / 1e6 ≈ 9.22.
            PesoTestate = SviluppoTestate * ARI.IA * 2 * SpessTestate * Densita / 1000000
            SviluppoLaterali = ARI.FrameDepth + 2 * AlaLaterale + 24 - 8 * SpessLaterali
            ' The two sides run the coil height plus both end-plate flanges, and the cross members
            ' run the coil height alone.
            PesoLaterali = SviluppoLaterali * (ARI.NT * Lined + AlaTesta * 2) * 2 * SpessLaterali * Densita / 1000000
            SviluppoTraverse = ARI.FrameDepth + 2 * AlaTraversa - 4 * SpessTraverse
            PesoTraverse = SviluppoTraverse * (ARI.NT * Lined) * NumTraverse * SpessTraverse * Densita / 1000000
            PesoTelaio = PesoTestate + PesoLaterali + PesoTraverse
            CostoTelaio = PesoTelaio * CostoLamiera * (1 + publicPrezzi.ExtraPrz.SfridTelai / 100)
            ' A missing frame depth or a zero thickness band forces the frame cost to zero, which
            ' raises the error flag.
            If ARI.FrameDepth = 0 Or SpessTestate = 0 Or SpessLaterali = 0 Then CostoTelaio = 0
            If CostoTelaio = 0 Then publicPrezzi.ErrPrezzo = "Si"

            ' Each brazed joint uses 1 of alloy, counted in thousandths: two per bend plus two per
            ' circuit. For example, 36 bends and 4 circuits give 80 joints, or 0.08.
            If ARI.TubMat = 1 Or ARI.TubMat = 2 Then
                PesoLegaSaldTubi = 1
                NumSaldTubi = NumCurve * 2 + ARI.NC * 2
                PesoLegaTubi = NumSaldTubi * PesoLegaSaldTubi / 1000
            Else
                NumSaldTubi = 0
                PesoLegaTubi = 0
                CostoLegaTubi = 0
            End If
            ' The shared alloy prices are copied into the names used for costing before being
            ' multiplied by the local alloy weights.
            publicPrezzi.CostoLegaBrasTubi = publicPrezzi.CostoLegaTubi
            CostoLegaTubi = PesoLegaTubi * publicPrezzi.CostoLegaBrasTubi

            If ARI.TubMat = 1 Or ARI.TubMat = 2 Then
                PesoLegaSaldColl = 1
                NumSaldColl = ARI.NC * 2
                PesoLegaColl = NumSaldColl * PesoLegaSaldColl / 1000
            Else
                NumSaldColl = 0
                PesoLegaColl = 0
                CostoLegaColl = 0
            End If
            publicPrezzi.CostoLegaCollettori = publicPrezzi.CostoLegaColl
            CostoLegaColl = PesoLegaColl * publicPrezzi.CostoLegaCollettori

            ' PesoTot uses the gross fin weight and PesoEffBatt uses the net fin weight.
            ' CostoMateriali sums every component cost, including the nominal fin cost when there
            ' are no fins.
            PesoTot = PesoTubi + PesoCurve + PesoCurveColl + PesoAlette + PesoCollettori + PesoCapillari + PesoTelaio + PesoLegaTubi + PesoLegaColl
            publicPrezzi.PesoEffBatt = PesoTubi + PesoCurve + PesoCurveColl + PesoAletteNette + PesoCollettori + PesoCapillari + PesoTelaio + PesoLegaTubi + PesoLegaColl
            CostoMateriali = CostoTotTubi + CostoStagnTubi + CostoCurve + CostoTotCurveColl + CostoAlette + CostoStagnAlette + CostoCollettori + CostoAttacchi + CostoLegaTubi + CostoLegaColl + CostoTelaio + CostoDistributori + CostoCapillari

            ' Any error flag raised so far zeroes the weight, costs and price, and skips all
            ' labour timing.
            If publicPrezzi.ErrPrezzo = "Si" Then
                PesoTot = 0
                publicPrezzi.PesoEffBatt = 0
                ARI.CoilWeight = PesoTot
                CostoMateriali = 0
                publicPrezzi.TotCostiBattCalc = 0
                CostoManodopera = 0
                CostoExtra = 0
                CostoAletteExtra = 0
                ARI.Prezzo = 0
            Else
                TempoAlette = 0
                TempoTagl = 0
                TempoCurve = 0
                TempoTelaio = 0
                TempoColl = 0
                TempoFilettatura = 0
                publicPrezzi.TEMPOSALDFLA = 0
                TempoVictaulic = 0
                TempoSaldAtt = 0
                TempoInserimento = 0
                TempoExtra = 0
                TempoSaldCurve = 0
                TempoSaldColl = 0
                TempoDistr = 0
                TempoSaldDistr = 0
                TempoCollaudo = 0
                TempoImballo = 0
                MinAlette = 0
                MinTelaio = 0
                MinColl = 0
                MinImballo = 0
                MinTubi = 0
                MinSald = 0
                ' Each operation's time is divided by its efficiency factor to give paid minutes.
                ' For example, 0.85 turns 8.5 into 10.
                RendAlette = 0.857
                RendTubi = 0.85
                RendTelaio = 0.85
                RendInserim = 0.8
                RendH = 0.731
                RendColl = 0.9
                RendSald = 0.911
                RendCollaudo = 0.85
                RendImballo = 1.095
                RendM = 0.684
                RendN = 0.819

                ' Tube cutting time depends on wall thickness. Forty tubes of 1000 at thickness
                ' 0.5 or less take 40 × (0.0027 × 1000 + 3.5) / 100 = 2.48.
                If ARI.TubThick <= 0.5F Then
                    TempoBaseTagl = 3.5
                    CoeffTaglTubi = 0.0027
                ElseIf ARI.TubThick > 0.5F Then
                    TempoBaseTagl = 5.6
                    CoeffTaglTubi = 0.0081
                End If
                TempoTagl = RealTotNT * (CoeffTaglTubi * ARI.IA + TempoBaseTagl) / 100
                TempoUnitCurva = 0.1
                TempoCurve = NumCurve * TempoUnitCurva
                AlettePerPacco = 12

                If ARI.FinCod.MATER = 1 Then
                    CoeffLavAlette = 0.54
                ElseIf ARI.FinCod.MATER = 2 Then
                    CoeffLavAlette = 0.54
                ElseIf ARI.FinCod.MATER = 3 Then
                    CoeffLavAlette = 0.54
                ElseIf ARI.FinCod.MATER = 4 Then
                    CoeffLavAlette = 0.54
                ElseIf ARI.FinCod.MATER = 5 Then
                    CoeffLavAlette = 0.54
                End If

                ' Fins are handled in packs of 12, with geometries 2 and 3 counting half as many
                ' packs. For example, 16000 fins give 1333.3 packs, or 666.7 after halving, and
                ' each pack takes 0.54 / 100. ProdAlette works out to 100 / 0.54 packs per unit of
                ' time.
                If SpessAletta = 0 Or ARI.PA < 0.1 Then
                    NumPacchiAlette = 0
                    TempoAlette = 0
                    ProdAlette = 0
                Else
                    If ARI.NR < 1 Then
                        NRInt = 1
                    Else
                        NRInt = CInt(ARI.NR)
                    End If
                    NumPacchiAlette = ARI.IA / ARI.PA * ARI.NT * NRInt / AlettePerPacco
                    If ARI.Geometria = 10 Then
                        NumPacchiAlette /= 1
                    ElseIf ARI.Geometria = 2 Then
                        NumPacchiAlette /= 2
                    ElseIf ARI.Geometria = 3 Then
                        NumPacchiAlette /= 2
                    End If
                    TempoAlette = NumPacchiAlette * CoeffLavAlette / 100
                    ProdAlette = NumPacchiAlette / TempoAlette
                End If

                ' Copper-based fins thicker than 0.1 take 1.5 times as long to handle.
                If ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
                    If SpessAletta > 0.1F Then
                        TempoAlette = TempoAlette * 1.5
                        ProdAlette = NumPacchiAlette / TempoAlette
                    End If
                End If

                ' Frame assembly time follows the frame perimeter and the row count. For example,
                ' NT 10, Lined 40 and IA 1000 give a perimeter of 2800; with 4 rows that is 16 +
                ' 2800 × 0.0018 = 21.04.
                Perimetro = ARI.NT * Lined * 2 + ARI.IA * 2
                If Perimetro <= 5000 Then
                    If ARI.NR < 4 Then
                        TempoBase = 14
                        CoeffTempo = 0.0016
                    ElseIf ARI.NR >= 4 And ARI.NR <= 8 Then
                        TempoBase = 16
                        CoeffTempo = 0.0018
                    ElseIf ARI.NR > 8 Then
                        TempoBase = 18
                        CoeffTempo = 0.0021
                    End If
                ElseIf Perimetro > 5000 Then
                    If ARI.NR < 4 Then
                        TempoBase = 16
                        CoeffTempo = 0.0024
                    ElseIf ARI.NR >= 4 And ARI.NR <= 8 Then
                        TempoBase = 18
                        CoeffTempo = 0.0027
                    ElseIf ARI.NR > 8 Then
                        TempoBase = 22
                        CoeffTempo = 0.0031
                    End If
                End If
                TempoVar = Perimetro * CoeffTempo
                TempoTelaio = TempoVar + TempoBase

                ' Copper collector time per collector is a base for its diameter plus 0.86 per
                ' circuit it serves, or 1 per circuit at diameter 22. For ED/CO the circuits per
                ' collector are NC / NCGas. For example, diameter 42 with 4 circuits gives 22 +
                ' 3.44 = 25.44, doubled for two collectors. An unlisted diameter gives zero time.
                If ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                    If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                        NumCircColl = ARI.NC / ARI.NCGas
                    Else
                        NumCircColl = ARI.NC
                    End If
                    If publicPrezzi.DiamCol = 22 Then
                        TempoBase = 8
                        CoeffTempo = 1
                    ElseIf publicPrezzi.DiamCol = 28 Then
                        TempoBase = 18
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 35 Then
                        TempoBase = 20
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 36 Then
                        TempoBase = 20
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 42 Then
                        TempoBase = 22
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 48 Then
                        TempoBase = 24
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 60 Then
                        TempoBase = 26
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 54 Then
                        TempoBase = 26
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 76 Then
                        TempoBase = 30
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 90 Then
                        TempoBase = 34
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 89 Then
                        TempoBase = 34
                        CoeffTempo = 0.86
                    ElseIf publicPrezzi.DiamCol = 108 Then
                        TempoBase = 43
                        CoeffTempo = 0.86
                    Else
                        TempoBase = 0
                        CoeffTempo = 0
                    End If
                    TempoVar = NumCircColl * CoeffTempo
                    TempoColl = (TempoVar + TempoBase) * publicPrezzi.NCol
                ElseIf ARI.InDataCollMat <= 1 Then
                    NumCircColl = ARI.NC
                    If publicPrezzi.DiamInch = "1/2   " Or publicPrezzi.DiamCol = 22 Then
                        TempoBase = 6.5
                        CoeffTempo = 1
                    ElseIf publicPrezzi.DiamInch = "3/4   " Then
                        TempoBase = 12
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "1     " Then
                        TempoBase = 13
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "1 1/4 " Then
                        TempoBase = 14
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "1 1/2 " Then
                        TempoBase = 15
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "2     " Then
                        TempoBase = 16
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "2 1/2 " Then
                        TempoBase = 18
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "3     " Then
                        TempoBase = 20
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "4     " Then
                        TempoBase = 23
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "5     " Then
                        TempoBase = 43
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "6     " Then
                        TempoBase = 58
                        CoeffTempo = 0.84
                    ElseIf publicPrezzi.DiamInch = "8     " Then
                        TempoBase = 75
                        CoeffTempo = 0.84
                    Else
                        TempoBase = 0
                        CoeffTempo = 0
                    End If
                    TempoVar = NumCircColl * CoeffTempo
                    TempoColl = (TempoVar + TempoBase) * publicPrezzi.NCol
                End If

                ' Threading time per collector is keyed on either the inch label or the copper
                ' diameter. It is then dropped for ED/CO, for copper collectors, and for the
                ' flange option codes listed, because those connections are not threaded.
                publicPrezzi.TipoAtt = "Filett."
                If publicPrezzi.DiamInch = "1/2   " Or publicPrezzi.DiamCol = 22 Then
                    TempoFilett = 1.5
                ElseIf publicPrezzi.DiamInch = "3/4   " Or publicPrezzi.DiamCol = 28 Then
                    TempoFilett = 1.8
                ElseIf publicPrezzi.DiamInch = "1     " Or publicPrezzi.DiamCol = 36 Then
                    TempoFilett = 2.1
                ElseIf publicPrezzi.DiamInch = "1 1/4 " Or publicPrezzi.DiamCol = 42 Then
                    TempoFilett = 2.3
                ElseIf publicPrezzi.DiamInch = "1 1/2 " Or publicPrezzi.DiamCol = 48 Then
                    TempoFilett = 2.5
                ElseIf publicPrezzi.DiamInch = "2     " Or publicPrezzi.DiamCol = 60 Or publicPrezzi.DiamCol = 54 Then
                    TempoFilett = 2.8
                ElseIf publicPrezzi.DiamInch = "2 1/2 " Or publicPrezzi.DiamCol = 76 Then
                    TempoFilett = 5.1
                ElseIf publicPrezzi.DiamInch = "3     " Or publicPrezzi.DiamCol = 89 Or publicPrezzi.DiamCol = 90 Then
                    TempoFilett = 6.1
                ElseIf publicPrezzi.DiamInch = "4     " Or publicPrezzi.DiamCol = 108 Then
                    TempoFilett = 7.1
                ElseIf publicPrezzi.DiamInch = "5     " Then
                    TempoFilett = 25
                ElseIf publicPrezzi.DiamInch = "6     " Then
                    TempoFilett = 35
                Else
                    TempoFilett = 0
                End If
                TempoFilettatura = CSng(TempoFilett * publicPrezzi.NCol)
                If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then TempoFilettatura = 0
                If ARI.InDataCollMat = 2 Then TempoFilettatura = 0
                If publicPrezzi.InDataFlang = 1 Or publicPrezzi.InDataFlang = 2 Or publicPrezzi.InDataFlang = 3 Or publicPrezzi.InDataFlang = 5 Or publicPrezzi.InDataFlang = 6 Or publicPrezzi.InDataFlang = 7 Or publicPrezzi.InDataFlang = 9 Or publicPrezzi.InDataFlang = 10 Or publicPrezzi.InDataFlang = 11 Then TempoFilettatura = 0
                TempoFlange = 0
                TempoVictaulic = 0

                ' ED/CO connections are welded on instead. For example, diameter 42 takes 2 + 42 ×
                ' 0.053 = 4.226 per collector.
                If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                    publicPrezzi.TipoAtt = "a sald."
                    TempoBase = 2
                    CoeffTempo = 0.053
                    TempoVar = publicPrezzi.DiamCol * CoeffTempo
                    TempoSaldAtt = (TempoBase + TempoVar) * publicPrezzi.NCol
                Else
                    TempoSaldAtt = 0
                End If

                ' Each ED distributor takes 5, plus 2.2 per circuit it serves, using NumCircColl
                ' from the collector step. For example, 6 circuits per gas connection and 2
                ' distributors give (5 + 12 + 1.2) × 2 = 36.4.
                If Trim(ARI.FunctionString) = "ED" Then
                    If ARI.NC / ARI.NCGas = 1 Then
                        TempoDistr = 0
                    Else
                        NumDistr = ARI.NCGas
                        TempoFisso = 5
                        CoeffTempo = 0.2
                        CoeffCapill = 2
                        TempoCapill = NumCircColl * CoeffCapill
                        TempoVar = NumCircColl * CoeffTempo
                        TempoDistr = (TempoFisso + TempoCapill + TempoVar) * NumDistr
                    End If
                Else
                    TempoDistr = 0
                End If

                ' From here jDiam no longer indexes collector sizes. It becomes a count of
                ' insertion positions: one per 6 rows, rounded up. For example, 40 rows give
                ' Int(6.67 + 0.99) = 7.
                If ARI.NR <= 6 Then
                    jDiam = 1
                ElseIf ARI.NR <= 12 Then
                    jDiam = 2
                ElseIf ARI.NR <= 18 Then
                    jDiam = 3
                ElseIf ARI.NR <= 24 Then
                    jDiam = 4
                ElseIf ARI.NR <= 30 Then
                    jDiam = 5
                Else
                    jDiam = CInt(Int(ARI.NR / 6 + 0.99))
                End If

                ' Coils up to 1440 high keep the count, and taller coils double or triple it.
                ' Heights above 4320 keep the unscaled count.
                LunghColl = ARI.NT * Lined
                If LunghColl <= 1440 Then
                    jDiam = jDiam * 1
                ElseIf LunghColl <= 2880 Then
                    jDiam = jDiam * 2
                ElseIf LunghColl <= 4320 Then
                    jDiam = jDiam * 3
                End If

                ' Each position between cross members costs 8, on top of a fixed 30, and each unit
                ' of tube length costs 0.3. For example, 0 cross members, 1 position and 40 tubes
                ' of 1000 give 38 + 12 = 50. Every cross member beyond the first adds 15.
                NumPosizioni = (NumTraverse + 1) * jDiam
                CoeffTempo = 0.3
                TempoPosizione = 8
                TempoFisso = 30
                TempoBase = TempoFisso + NumPosizioni * TempoPosizione
                TempoVar = RealTotNT * ARI.IA / 1000 * CoeffTempo
                TempoInserimento = TempoVar + TempoBase
                If NumTraverse > 1 Then TempoInserimento += (NumTraverse - 1) * 15
                ' Without fins, insertion time is halved.
                If SpessAletta = 0 Or ARI.PA < 0.1F Then
                    TempoInserimento /= 2
                    NumPosizioni = 0
                End If

                ' For ED/CO the cleaning time left in publicPrezzi.TEMPOPUL by PuliziaTubiFreon is
                ' used later in MinTubi. Other functions zero it.
                If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                    PrezziBattCu.PuliziaTubiFreon(ARI)
                Else
                    publicPrezzi.TEMPOPUL = 0
                End If

                ' Test time scales with a coil volume weighted by fin spacing: 10 − PA, floored at
                ' 5 and set to 5 when there are no fins. For example, IA 1000, NT 10, Lined 40, 4
                ' rows and PA 2.5 give 0.4 × 4 × 7.5 = 12. Volumes up to 100 use the small-coil
                ' formula 1 + 12 × 0.153 ≈ 2.84.
                TempoBaseProva = 1
                TempoBaseProva2 = 8
                KProva1 = 0.153
                KProva2 = 0.063
                KProva3 = 0.081
                FattPasso = 10 - ARI.PA
                If ARI.PA < 0.1 Then FattPasso = 5
                If FattPasso < 5 Then FattPasso = 5
                Volume = ARI.IA * ARI.NT * Lined / 1000000 * ARI.NR * FattPasso
                If ARI.Geometria = 1 Then
                    TempoProva = TempoBaseProva2 + Volume * KProva2
                ElseIf ARI.Geometria = 10 Then
                    TempoProva = TempoBaseProva2 + Volume * KProva2
                ElseIf ARI.Geometria = 2 Then
                    TempoProva = TempoBaseProva2 + Volume * KProva3
                ElseIf ARI.Geometria = 3 Then
                    TempoProva = TempoBaseProva2 + Volume * KProva3
                End If
                If Volume <= 100 Then TempoProva = TempoBaseProva + Volume * KProva1

                ' Each bend braze takes 0.41, plus the test time just computed.
                TempoBase = 0.41
                TempoSaldCurve = NumCurve * TempoBase + TempoProva
                ' For these two geometry and thickness pairs, on non-ED/CO coils in the listed
                ' length range with more than one row and at most two circuits per tube column,
                ' the braze count becomes half the tubes less the circuits. For example, 4 rows,
                ' 10 tubes and 4 circuits give 16 instead of 36.
                If ARI.Geometria = 10 And ARI.TubThick = 0.4F Then
                    If Not (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then
                        If ARI.IA >= 320 And ARI.IA < 3541 And ARI.NR > 1 Then
                            If ARI.NC <= ARI.NT * 2 Then TempoSaldCurve = (ARI.NR * ARI.NT / 2 - ARI.NC) * TempoBase + TempoProva
                        End If
                    End If
                End If
                If ARI.Geometria = 3 And ARI.TubThick = 0.35F Then
                    If Not (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then
                        If ARI.IA >= 320 And ARI.IA < 3541 And ARI.NR > 1 Then
                            If ARI.NC <= ARI.NT * 2 Then TempoSaldCurve = (ARI.NR * ARI.NT / 2 - ARI.NC) * TempoBase + TempoProva
                        End If
                    End If
                End If
                ' Coils in a pressure category from "Cat. 1" to "Cat. 4" add 1 per tube. The
                ' category text must match exactly.
                If ARI.CatPed = "Cat. 1" Or ARI.CatPed = "Cat. 2" Or ARI.CatPed = "Cat. 3" Or ARI.CatPed = "Cat. 4" Then
                    TempoPED = 1
                    TempoSaldCurve += ARI.NR * ARI.NT * TempoPED
                End If

                ' Each collector braze takes 2 plus 0.44 per circuit, or 0.5 per circuit from
                ' diameter 90 upward.
                TempoBase = 2
                KProva1 = 0.44
                KProva2 = 0.5
                If publicPrezzi.DiamCol < 90 Then
                    TempoVar = NumCircColl * KProva1
                    TempoSaldColl = (TempoBase + TempoVar) * publicPrezzi.NCol
                ElseIf publicPrezzi.DiamCol >= 90 Then
                    TempoVar = NumCircColl * KProva2
                    TempoSaldColl = (TempoBase + TempoVar) * publicPrezzi.NCol
                End If

                ' ED distributor brazing is (NCGas × 2.5 + 5) × NCGas. For example, NCGas 2 gives
                ' 20.
                If Trim(ARI.FunctionString) = "ED" Then
                    If ARI.NC / ARI.NCGas = 1 Then
                        TempoSaldDistr = 0
                    Else
                        TempoBase = 5
                        CoeffTempo = 2.5
                        TempoVar = ARI.NCGas * CoeffTempo
                        TempoSaldDistr = (TempoVar + TempoBase) * ARI.NCGas
                    End If
                Else
                    TempoSaldDistr = 0
                End If

                ' The test volume is recomputed for the final inspection. The only difference is
                ' that a coil without fins uses a spacing factor of 7.5 instead of 5.
                TempoBaseProva = 1
                TempoBaseProva2 = 8
                KProva1 = 0.153
                KProva2 = 0.063
                KProva3 = 0.081
                FattPasso = 10 - ARI.PA
                If ARI.PA < 0.1 Then FattPasso = 7.5
                If FattPasso < 5 Then FattPasso = 5
                Volume = ARI.IA * ARI.NT * Lined / 1000000 * ARI.NR * FattPasso
                If ARI.Geometria = 1 Then
                    TempoProva = TempoBaseProva2 + Volume * KProva2
                ElseIf ARI.Geometria = 10 Then
                    TempoProva = TempoBaseProva2 + Volume * KProva2
                ElseIf ARI.Geometria = 2 Then
                    TempoProva = TempoBaseProva2 + Volume * KProva3
                ElseIf ARI.Geometria = 3 Then
                    TempoProva = TempoBaseProva2 + Volume * KProva3
                End If
                If Volume <= 100 Then TempoProva = TempoBaseProva + Volume * KProva1

                ' Inspection time is 1.8, plus 0.053 per tube, plus the test time. ED/CO adds 5
                ' per gas connection.
                TempoBase = 1.8
                CoeffTempo = 0.053
                NumTubiTot = ARI.NR * ARI.NT
                TempoVar = NumTubiTot * CoeffTempo
                TempoCollaudo = TempoVar + TempoBase + TempoProva
                If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then TempoCollaudo += 5 * ARI.NCGas

                ' Packing time grows with the frame outline. For example, (400 + 1000) × 2 / 1000
                ' × 1.71 + 1 ≈ 5.79. It is dropped for copper collectors and for ED/CO.
                TempoBase = 1
                CoeffTempo = 1.71
                TempoVar = (ARI.NT * Lined + ARI.IA) * 2 / 1000 * CoeffTempo
                TempoImballo = TempoVar + TempoBase
                If ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then TempoImballo = 0

                ' After ProtezioneSuperfic.Protezioni runs, the flange and Victaulic extra weights
                ' held in publicPrezzi are added to both weight totals.
                ProtezioneSuperfic.Protezioni(ARI)
                publicPrezzi.PesoEffBatt = publicPrezzi.PesoEffBatt + publicPrezzi.ExtraPesoFlange + publicPrezzi.ExtraPesoVictaulic
                PesoTot = PesoTot + publicPrezzi.ExtraPesoFlange + publicPrezzi.ExtraPesoVictaulic
                ' A pressure category with no PED extra in publicPrezzi is treated as unpriced.
                If ARI.CatPed = "Cat. 1" Or ARI.CatPed = "Cat. 2" Or ARI.CatPed = "Cat. 3" Or ARI.CatPed = "Cat. 4" Then
                    If publicPrezzi.ExtraPED = 0 Then publicPrezzi.ErrPrezzo = "Si"
                End If

                ' Each operation time is divided by its efficiency factor and grouped by area.
                ' Bending is divided by 1, so it is counted as is.
                MinAlette = TempoAlette / RendAlette
                MinColl = TempoColl / RendColl + TempoFilettatura / RendColl + publicPrezzi.TEMPOSALDFLA / RendColl + TempoDistr / RendColl + TempoFlange / RendColl + TempoVictaulic / RendColl + TempoSaldAtt / RendColl
                MinTelaio = TempoTelaio / RendTelaio
                MinTubi = TempoTagl / RendTubi + TempoCurve / 1 + TempoInserimento / RendInserim + publicPrezzi.TEMPOPUL / RendInserim
                MinSald = TempoSaldCurve / RendSald + TempoExtra / RendSald + TempoSaldColl / RendSald + TempoSaldDistr / RendSald + TempoCollaudo / RendCollaudo
                MinImballo = TempoImballo / RendImballo
                MinTotali = MinAlette + MinTelaio + MinColl + MinTubi + MinSald + MinImballo
                ' Minutes are turned into hours at the shared hourly rate. For example, 300
                ' minutes at a rate of 30 cost 150.
                CostoManodopera = MinTotali / 60 * publicPrezzi.CostoOrario
                publicPrezzi.TotCostiBattCalc = CostoMateriali + CostoManodopera
                ARI.CoilWeight = PesoTot

                ' The error check is repeated because the protection and PED steps above can still
                ' raise the flag.
                If publicPrezzi.ErrPrezzo = "Si" Then
                    PesoTot = 0
                    publicPrezzi.PesoEffBatt = 0
                    ARI.CoilWeight = PesoTot
                    CostoMateriali = 0
                    publicPrezzi.TotCostiBattCalc = 0
                    CostoManodopera = 0
                    CostoExtra = 0
                Else
                    ' PMultiplier is forced to 0 here, so CoeffPrezzo equals the fin-material
                    ' coefficient unchanged. The quoted price is the total cost plus the flange
                    ' and Victaulic extras, divided by that coefficient.
                    publicPrezzi.PMultiplier = 0
                    If ARI.FinCod.MATER = 1 Then
                        CoeffPrezzo = publicPrezzi.CoeffCuAl * (1 - publicPrezzi.PMultiplier / 100)
                    ElseIf ARI.FinCod.MATER = 2 Then
                        CoeffPrezzo = publicPrezzi.CoeffCuCu * (1 - publicPrezzi.PMultiplier / 100)
                    ElseIf ARI.FinCod.MATER = 3 Then
                        CoeffPrezzo = publicPrezzi.CoeffCuCu * (1 - publicPrezzi.PMultiplier / 100)
                    ElseIf ARI.FinCod.MATER = 4 Then
                        CoeffPrezzo = publicPrezzi.CoeffCuAluver * (1 - publicPrezzi.PMultiplier / 100)
                    ElseIf ARI.FinCod.MATER = 5 Then
                        CoeffPrezzo = publicPrezzi.CoeffCuAlMg25 * (1 - publicPrezzi.PMultiplier / 100)
                    End If
                    ' Without fins, the nominal fin cost is taken back out of the shared total
                    ' before the price is formed.
                    If SpessAletta = 0 Or ARI.PA < 0.1 Then publicPrezzi.TotCostiBattCalc -= CostoAlette
                    ARI.Prezzo = (publicPrezzi.TotCostiBattCalc + publicPrezzi.ExtraFlangeTot + publicPrezzi.ExtraVictaulicTot) / CoeffPrezzo

                    ' A PED extra is added after division by its own coefficient. A zero
                    ' coefficient zeroes the price and flags an error, except for the specific
                    ' registered user name. That user's price is then left without the PED extra.
                    If publicPrezzi.ExtraPED > 0 Then
                        If publicPrezzi.CoeffPED = 0 Then
                            If RTrim(ARI.REGISTRATION.User) <> "CALVATRA" Then
                                publicPrezzi.ErrPrezzo = "Si"
                                ARI.Prezzo = 0
                            End If
                        Else
                            ARI.Prezzo = ARI.Prezzo + publicPrezzi.ExtraPED / publicPrezzi.CoeffPED
                        End If
                    End If
                    ' A protection extra with a zero coefficient is likewise refused for everyone
                    ' except the specific registered user name.
                    If publicPrezzi.ExtraProtection > 0 Then
                        If publicPrezzi.CoeffTratSuperficiale = 0 Then
                            If RTrim(ARI.REGISTRATION.User) <> "CALVATRA" Then
                                publicPrezzi.ErrPrezzo = "Si"
                                ARI.Prezzo = 0
                            End If
                        End If
                    End If

                    MaggiorazPrz = 0
                    ' For copper-based fins, the price as it stands here becomes PrezzoCu, the
                    ' value that is rounded at the end.
                    If ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then PrezzoCu = ARI.Prezzo
                    ' Without fins, the gross fin weight is removed, and both reported weights
                    ' become the same figure.
                    If SpessAletta = 0 Or ARI.PA < 0.1 Then
                        PesoTot -= PesoAlette
                        publicPrezzi.PesoEffBatt = PesoTot
                        ARI.CoilWeight = PesoTot
                    End If
                    ' A blank connection code, exactly six spaces, zeroes the price unless either
                    ' the user or the client is the specific registered name.
                    If Not (Trim(ARI.REGISTRATION.User) = "CALVATRA" Or RTrim(ARI.REGISTRATION.Cliente) = "CALVATRA") Then
                        If ARI.OutConnection = "      " Then ARI.Prezzo = 0
                    End If

                    ' From here PMultiplier holds the mixed-price markup. Each PrezzoAl result is
                    ' divided by 1 − PMultiplier / 100, so a value of 10 raises a price by about
                    ' 11.1%.
                    publicPrezzi.PMultiplier = publicPrezzi.MaggPrezzoMisto
                    ' Geometry 10 with fin codes 1, 4 or 5 starts from materials plus minutes at a
                    ' rate of 29, then adds a row surcharge and 5% on results under 200. For
                    ' example, materials 500 and 300 minutes give 645, and 4 rows make that
                    ' 677.25. With a markup of 10 the result is 752.5.
                    If ARI.Geometria = 10 Then
                        If ARI.FinCod.MATER = 1 Or ARI.FinCod.MATER = 4 Or ARI.FinCod.MATER = 5 Then
                            KCorrezione = 1
                            PrezzoAl = (CostoMateriali * 1.0 + MinTotali / 60 * 29.0) * KCorrezione
                            If ARI.NR <= 1 Then
                                PrezzoAl = PrezzoAl * 1.06
                            ElseIf ARI.NR = 2 Then
                                PrezzoAl = PrezzoAl * 1.06
                            ElseIf ARI.NR = 3 Then
                                PrezzoAl = PrezzoAl * 1.05
                            ElseIf ARI.NR = 4 Then
                                PrezzoAl = PrezzoAl * 1.05
                            ElseIf ARI.NR = 5 Then
                                PrezzoAl = PrezzoAl * 1.025
                            End If
                            If PrezzoAl < 200 Then PrezzoAl = PrezzoAl * 1.05
                            If ARI.IA > 2200 Then
                                ' Above IA 2200, a cubic in IA / 100 gives the length factor,
                                ' capped at 1.06. For example, IA 3000 gives (0.00676 + 0.00804 −
                                ' 0.006093 + 0.0015957) × 100 ≈ 1.030.
                                KCorrezione = (0.00676 + ARI.IA / 100 * 0.000268 + (ARI.IA / 100) ^ 2 * -6.77E-06 + (ARI.IA / 100) ^ 3 * 5.91E-08) * 100
                                If KCorrezione > 1.06 Then KCorrezione = 1.06
                            Else
                                KCorrezione = 1
                            End If
                            ' Short coils with many rows get an extra 2% or 3% on top of the
                            ' length factor.
                            If ARI.IA < 1650 And (ARI.NR >= 5 And ARI.NR <= 7) Then KCorrezione = KCorrezione * 1.02
                            If ARI.IA < 1650 And ARI.NR >= 8 Then KCorrezione = KCorrezione * 1.03
                            PrezzoAl *= KCorrezione
                            PrezzoAl /= 1 - publicPrezzi.PMultiplier / 100
                        ElseIf ARI.FinCod.MATER = 2 Then
                            ' Copper-based fins on this geometry use materials × 1.25 plus minutes
                            ' at 26, with no row or length factors.
                            PrezzoAl = (CostoMateriali * 1.25 + MinTotali / 60 * 26) / (1 - publicPrezzi.PMultiplier / 100)
                        ElseIf ARI.FinCod.MATER = 3 Then
                            PrezzoAl = (CostoMateriali * 1.25 + MinTotali / 60 * 26) / (1 - publicPrezzi.PMultiplier / 100)
                        End If
                    ElseIf ARI.Geometria = 1 Then
                        ' Geometry 1 follows the same pattern as geometry 10, but with steeper
                        ' surcharges for few rows, a 185 threshold and a further division by 0.99.
                        If ARI.FinCod.MATER = 1 Or ARI.FinCod.MATER = 4 Or ARI.FinCod.MATER = 5 Then
                            KCorrezione = 1
                            PrezzoAl = (CostoMateriali * 1.0 + MinTotali / 60 * 29) * KCorrezione
                            If ARI.NR <= 1 Then
                                PrezzoAl = PrezzoAl * 1.1
                            ElseIf ARI.NR = 2 Then
                                PrezzoAl = PrezzoAl * 1.06
                            ElseIf ARI.NR = 3 Then
                                PrezzoAl = PrezzoAl * 1.03
                            ElseIf ARI.NR = 4 Then
                                PrezzoAl = PrezzoAl * 1.02
                            End If
                            If PrezzoAl < 185 Then PrezzoAl = PrezzoAl * 1.05
                            If ARI.IA > 2200 Then
                                KCorrezione = (0.00676 + ARI.IA / 100 * 0.000268 + (ARI.IA / 100) ^ 2 * -6.77E-06 + (ARI.IA / 100) ^ 3 * 5.91E-08) * 100
                                If KCorrezione > 1.06 Then KCorrezione = 1.06
                            Else
                                KCorrezione = 1
                            End If
                            PrezzoAl = PrezzoAl * KCorrezione / 0.99
                            PrezzoAl /= 1 - publicPrezzi.PMultiplier / 100
                        ElseIf ARI.FinCod.MATER = 2 Then
                            PrezzoAl = (CostoMateriali * 1.25 + MinTotali / 60 * 26.5) / (1 - publicPrezzi.PMultiplier / 100)
                        ElseIf ARI.FinCod.MATER = 3 Then
                            PrezzoAl = (CostoMateriali * 1.25 + MinTotali / 60 * 26.5) / (1 - publicPrezzi.PMultiplier / 100)
                        End If
                    ElseIf ARI.Geometria = 2 Then
                        ' Geometry 2 discounts by 0.00025 per unit of material cost, with a floor
                        ' of 0.93. For example, materials 200 give 0.95 and materials 400 give the
                        ' floor. Fin codes 1, 4 and 5 share the same formula.
                        If ARI.FinCod.MATER = 1 Then
                            KCorrezione = 1 - 0.00025 * CostoMateriali
                            If KCorrezione < 0.93 Then KCorrezione = 0.93
                            PrezzoAl = (CostoMateriali * 1.16 + MinTotali / 60 * 24) * KCorrezione
                            If ARI.NR <= 1 Then
                                PrezzoAl = PrezzoAl * 1.08
                            ElseIf ARI.NR = 2 Then
                                PrezzoAl = PrezzoAl * 1.05
                            End If
                            PrezzoAl /= 1 - publicPrezzi.PMultiplier / 100
                        ElseIf ARI.FinCod.MATER = 4 Then
                            KCorrezione = 1 - 0.00025 * CostoMateriali
                            If KCorrezione < 0.93 Then KCorrezione = 0.93
                            PrezzoAl = (CostoMateriali * 1.16 + MinTotali / 60 * 24) * KCorrezione
                            If ARI.NR <= 1 Then
                                PrezzoAl = PrezzoAl * 1.08
                            ElseIf ARI.NR = 2 Then
                                PrezzoAl = PrezzoAl * 1.05
                            End If
                            PrezzoAl /= 1 - publicPrezzi.PMultiplier / 100
                        ElseIf ARI.FinCod.MATER = 5 Then
                            KCorrezione = 1 - 0.00025 * CostoMateriali
                            If KCorrezione < 0.93 Then KCorrezione = 0.93
                            PrezzoAl = (CostoMateriali * 1.16 + MinTotali / 60 * 24) * KCorrezione
                            If ARI.NR <= 1 Then
                                PrezzoAl = PrezzoAl * 1.08
                            ElseIf ARI.NR = 2 Then
                                PrezzoAl = PrezzoAl * 1.05
                            End If
                            PrezzoAl /= 1 - publicPrezzi.PMultiplier / 100
                        ElseIf ARI.FinCod.MATER = 2 Then
                            PrezzoAl = (CostoMateriali * 1.25 + MinTotali / 60 * 24) / (1 - publicPrezzi.PMultiplier / 100)
                        ElseIf ARI.FinCod.MATER = 3 Then
                            PrezzoAl = (CostoMateriali * 1.25 + MinTotali / 60 * 24) / (1 - publicPrezzi.PMultiplier / 100)
                        End If
                    ElseIf ARI.Geometria = 3 Then
                        ' Geometry 3 uses a 1.05 material factor, a labour rate of 28, surcharges
                        ' up to 15% for one row, and 5% on results under 155.
                        If ARI.FinCod.MATER = 1 Or ARI.FinCod.MATER = 4 Or ARI.FinCod.MATER = 5 Then
                            KCorrezione2 = 1
                            KCorrezione = 1
                            PrezzoAl = CostoMateriali * 1.05 * KCorrezione + MinTotali / 60 * 28 * KCorrezione2
                            If ARI.NR <= 1 Then
                                PrezzoAl = PrezzoAl * 1.15
                            ElseIf ARI.NR = 2 Then
                                PrezzoAl = PrezzoAl * 1.12
                            ElseIf ARI.NR = 3 Then
                                PrezzoAl = PrezzoAl * 1.08
                            ElseIf ARI.NR = 4 Then
                                PrezzoAl = PrezzoAl * 1.05
                            ElseIf ARI.NR = 5 Then
                                PrezzoAl = PrezzoAl * 1.04
                            ElseIf ARI.NR = 6 Then
                                PrezzoAl = PrezzoAl * 1.04
                            End If
                            If PrezzoAl < 155 Then PrezzoAl = PrezzoAl * 1.05
                            ' Above IA 890 the length factor falls linearly, with a floor of 0.95.
                            ' For example, IA 1000 gives (0.00989 − 0.0000836) × 100 ≈ 0.981 and
                            ' IA 2000 gives about 0.972.
                            If ARI.IA > 890 Then
                                KCorrezione = (0.00989 + ARI.IA / 100 * -8.36E-06) * 100
                                If KCorrezione < 0.95 Then KCorrezione = 0.95
                            Else
                                KCorrezione = 1
                            End If
                            If ARI.IA < 1050 And ARI.NR >= 5 Then KCorrezione = KCorrezione * 1.02
                            If ARI.IA >= 1550 And ARI.IA <= 2500 And ARI.NR <= 4 Then KCorrezione = KCorrezione * 0.97
                            PrezzoAl *= KCorrezione
                            PrezzoAl /= 1 - publicPrezzi.PMultiplier / 100
                        ElseIf ARI.FinCod.MATER = 2 Then
                            PrezzoAl = (CostoMateriali * 1.25 + MinTotali / 60 * 26) / (1 - publicPrezzi.PMultiplier / 100)
                        ElseIf ARI.FinCod.MATER = 3 Then
                            PrezzoAl = (CostoMateriali * 1.25 + MinTotali / 60 * 26) / (1 - publicPrezzi.PMultiplier / 100)
                        End If
                    End If

                    ' Without fins, every geometry's result is replaced by one formula.
                    ' CostoMateriali still includes the nominal fin cost at this point, and a
                    ' single CostoAlette is then subtracted from the result.
                    If SpessAletta = 0 Or ARI.PA < 0.1 Then
                        PrezzoAl = (CostoMateriali * 1.18 + MinTotali / 60 * 26.0) / (1 - publicPrezzi.PMultiplier / 100)
                        PrezzoAl -= CostoAlette
                    End If

                    ' A protection extra is added, divided by its coefficient plus the transport
                    ' amount, to the price that will be rounded: PrezzoCu for copper-based fins
                    ' and PrezzoAl otherwise. A zero coefficient clears the extra and zeroes the
                    ' price.
                    If publicPrezzi.ExtraProtection > 0 Then
                        If publicPrezzi.CoeffTratSuperficiale = 0 Then
                            publicPrezzi.ExtraProtection = 0
                            publicPrezzi.ErrPrezzo = "Si"
                            PrezzoAl = 0
                            ARI.Prezzo = 0
                        ElseIf ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
                            PrezzoCu += publicPrezzi.ExtraProtection / publicPrezzi.CoeffTratSuperficiale + publicPrezzi.TraspVernEuroCad
                        Else
                            PrezzoAl += publicPrezzi.ExtraProtection / publicPrezzi.CoeffTratSuperficiale + publicPrezzi.TraspVernEuroCad
                        End If
                    End If

                    ' Except for the specific registered user name, ED/CO coils with more than two
                    ' gas connections, and other coils with more than one, get both price and
                    ' weight zeroed.
                    If RTrim(ARI.REGISTRATION.User) <> "CALVATRA" Then
                        If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                            If ARI.NCGas > 2 Then
                                ARI.Prezzo = 0
                                ARI.CoilWeight = 0
                            End If
                        ElseIf ARI.NCGas > 1 Then
                            ARI.Prezzo = 0
                            ARI.CoilWeight = 0
                        End If
                    End If

                    ' The nominal fin cost and weight are cleared from the locals once the price
                    ' formulas above have used them.
                    If SpessAletta = 0 Or ARI.PA < 0.1 Then
                        CostoMateriali -= CostoAlette
                        PesoAlette = 0
                        CostoAlette = 0
                    End If

                    If ARI.Prezzo = 0 Then
                        ' A price zeroed earlier in this block stays zero; on an error the
                        ' weights are zeroed as well.
                        If publicPrezzi.ErrPrezzo = "Si" Then
                            publicPrezzi.PesoEffBatt = 0
                            ARI.CoilWeight = 0
                        End If
                    ElseIf ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
                        ' Any nonzero value ARI.Prezzo was given earlier in this block is
                        ' replaced here. Int(x) + 1 always rounds up by at least one unit:
                        ' 123.0 becomes 124 and 123.4 becomes 124.
                        ARI.Prezzo = Int(PrezzoCu) + 1
                    Else
                        ARI.Prezzo = Int(PrezzoAl) + 1
                    End If

                    ' For construction options "8" and "9", coils with spacing above 1 and with
                    ' fluid code 1, 5 or 7, fin code 1 and tube code 1 or 2 are raised by 1/0.95
                    ' and rounded up. For example, 1000 becomes 1052.63 and then 1053.
                    If ARI.Dati.ConstrOpt1 = "8" Or ARI.Dati.ConstrOpt1 = "9" Then
                        If ARI.PA > 1 And ARI.Prezzo <> 0 Then
                            If (ARI.FluidoInt = 1 Or ARI.FluidoInt = 5 Or ARI.FluidoInt = 7) And ARI.FinCod.MATER = 1 And (ARI.TubMat = 1 Or ARI.TubMat = 2) Then
                                ARI.Prezzo = ARI.Prezzo / 0.95
                                ARI.Prezzo = Int(ARI.Prezzo + 1)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
End Class
