''' <summary>
''' Computes the cost, weight and selling price of a finned coil whose tubes use material codes 5, 7
''' or 8, and writes the results back into the ARI record passed by reference. The method first
''' rejects unsupported geometry, size and material combinations. It then builds the material cost
''' from masses times unit prices read from publicPrezzi, covering tubes, connecting pieces, fins,
''' collectors, distributors, capillaries and frame. Next it adds labour minutes per department, and
''' finally divides the total by a selling coefficient. publicPrezzi acts both as the price source
''' and as shared output (ErrPrezzo, PesoEffBatt, TotCostiBattCalc, collector data), so LetturaCod
''' must run first. Any step that sets ErrPrezzo to "Si" ends with a zero price.
''' </summary>
Public Class PrezziBattInox


    ''' <summary>
    ''' All results go through ARI and publicPrezzi. On success ARI.Prezzo holds the rounded price
    ''' and ARI.CoilWeight the weight. On any rejection ARI.Prezzo is 0 and publicPrezzi.ErrPrezzo
    ''' is "Si", sometimes with ARI.ErCode and ARI.ErMesg set. Several early exits leave before
    ''' weights and totals are written, so callers should test ErrPrezzo rather than the other
    ''' outputs. The method can also rewrite ARI.YF, ARI.SpessAleStd, ARI.Dati.SpessAle,
    ''' ARI.MatColl, ARI.MatFrame and ARI.ExtraPED.
    ''' </summary>
    Public Shared Sub PrezzoBattInoxFe(ByRef ARI As AriType.Aridata)
        'variabili generiche di appoggio
        Dim Appoggio1 As Single, Appoggio2 As Single, Appoggio3 As Single
        Dim VolumePacco As Double
        Dim StaghiAlLong As Single, StaghiAlCr As Single, StaghiAlCo As Single
        Dim CoeffVendita As Single
        Dim FattPasso As Single
        Dim PesoAletteNetto As Single
        Dim Pallino As Single
        Dim CostColle As Single
        Dim PrezzoAlCampana As Single
        Dim PrezzoDistributor As Single
        Dim CostoLamiera As Single
        Dim PrezzoQuadroFlange As Single
        Dim CostoAletta As Single
        Dim PrezzoStagnAlette As Single
        Dim PrezzoCeraUC As Single
        Dim CostoTubo As Single
        Dim TotCostoLamTelaio As Single
        Dim PrezzoAlRame As Single
        Dim PrezzoUsciColl As Single
        Dim TempoPassMin As Single, TempoPassMax As Single, TempoPassFisso As Single
        Dim DiamEst As Single 'diametro esterno tubo
        'efficienze dei reparti
        Dim EffReparto1 As Single, EffReparto2 As Single, EffReparto3 As Single, EffReparto4 As Single
        Dim EffReparto5 As Single, EffReparto6 As Single, EffReparto7 As Single, EffReparto8 As Single
        Dim EffReparto9 As Single, EffReparto10 As Single, EffReparto11 As Single
        Dim Efficienza As Single
        Dim ValFisso As Single
        Dim NEstremita As Single
        Dim LungCapill As Single
        Dim LargeurColl As Single
        Dim NElementiLav As Single
        Dim NDistrib As Integer
        Dim NCurveEsp As Single
        Dim NPassForcelle As Single
        Dim NTubiTot As Single
        Dim NCircuiti As Single
        Dim NTraversini As Single
        Dim NGruppiAlette As Single
        Dim IndDistrib As Integer
        Dim NTubiSald As Single
        Dim NCurveTubi As Single
        Dim AlettePerGruppo As Single
        Dim NRanghi As Integer
        Dim NTubiDiritti As Single
        Dim NForcelle As Single
        Dim TotTubi As Single
        Dim NTubiAlt As Single
        Dim PassoVertLamelle As Single
        Dim PassoOrizLamelle As Single
        Dim TestPrezzo As String
        Dim Perimetro As Single
        Dim DensityFin As Single, DensityFinNetta As Single
        Dim PeCapill As Single
        Dim PesoStaggiLong As Single, PesoStaggiCr As Single, PesoStaggiCo As Single
        Dim PeColl As Single
        Dim PeCiCi As Single
        Dim PeAlColl As Single
        Dim TubMassLin As Single
        Dim PesoAletta As Single
        Dim SpessoreEff As Single
        Dim PesoTelaio As Single
        Dim pesoColl As Single
        Dim PeUsciColl As Single
        Dim CostCar As String
        Dim SpessoreAletta As Single
        Dim DiamTub As Single
        Dim DiamTubUsci As Single
        Dim SpessStaggioLong As Single, SpessStaggioCr As Single, SpessStaggioCo As Single
        Dim LungStaggioLong As Single, LungStaggioCr As Single, LungStaggioCo As Single
        'variabili per i tempi di lavorazione
        Dim TempoUnit As Single
        Dim TempoPassaggi As Single
        Dim TempoFissoPass As Single
        Dim ValBase As Single
        Dim BaseMin As Single, BaseMax As Single
        Dim TempoColl As Single
        Dim TempoAttacco As Single
        Dim TempoDadi As Single
        Dim TempoDado As Single
        Dim TempoCapill As Single
        Dim ValCalc As Single
        Dim Fattore As Single
        Dim FattMin As Single, FattMax As Single, FattMed As Single
        Dim RapportoLavTD As Single
        Dim TempoCapUnit As Single
        Dim TempoSaldTubi As Single
        Dim TempoForcelle As Single
        Dim TempoRifinitura As Single
        Dim TempoSaldUnit As Single
        Dim TempoPressaggio As Single
        Dim TempoLavTD As Single
        Dim TempoFondelli As Single
        Dim Collarini As Single
        Dim TempoPassivaz As Single
        Dim TempoDistrib As Single
        Dim TempoEspansione As Single
        Dim TempoAttacchi As Single
        Dim TempoImballo As Single
        Dim TempoInserimento As Single
        Dim TempoSaldColl As Single
        Dim TempoSaldCapill As Single
        Dim TempoMarcatura As Single
        Dim TempoCurve As Single
        Dim TotCostoExtra As Single
        Dim TempoTelaio As Single
        Dim TempoCollaudo As Single
        Dim TempoFazzoletti As Single
        Dim TempoFinale As Single
        'tempi dei reparti
        Dim TempoReparto1 As Single, TempoReparto2 As Single, TempoReparto3 As Single, TempoReparto4 As Single
        Dim TempoReparto5 As Single, TempoReparto6 As Single, TempoReparto7 As Single, TempoReparto8 As Single
        Dim TempoReparto9 As Single, TempoReparto10 As Single, TempoReparto11 As Single
        Dim TempoSaldCurve As Single
        Dim TempoSupplem As Single
        Dim TempoFlangeExtra As Single
        Dim TempoProfili As Single
        Dim TempoCapillDistrib As Single
        Dim TempoVarie As Single
        Dim TempoTappi As Single
        Dim TempoUscite As Single
        Dim TempoTot As Single
        Dim TempoVernic As Single
        Dim TempoPerCurva As Single
        Dim TempoForcUnit As Single
        Dim Pendenza As Single, PendenzaA As Single, PendenzaB As Single
        Dim CoeffLogistico As Single
        Dim TempoPerTubo As Single
        'costi e pesi
        Dim PrezzoAlCP As Single
        Dim PrezzoRiinforzoCollettore As Single
        Dim PrezzoCapillari As Single
        Dim PrezzoColl As Single
        Dim PrezzoDistribTot As Single
        Dim TotCostoFrEst As Single
        Dim TotCostoFr As Single
        Dim PesoExtra As Single
        Dim CostoManodOpera As Single
        Dim TotCosto As Single
        Dim TotPeso As Single
        Dim PesoAccessori As Single
        Dim TempoFazzUnit As Single
        Dim TempoSaldCurva As Single
        Dim TempoCapDistrUnit As Single
        Dim TempoProfUnit As Single
        Dim TempoTaglio As Single
        Dim TempoAlette As Single
        Dim TempoTaglioUnit As Single
        Dim Indice As Integer
        Dim FlagDeflettori As Single

        ' Every accumulator that feeds TotCosto, TotPeso or the shared publicPrezzi totals is
        ' cleared first, so figures held in publicPrezzi from an earlier computation cannot leak
        ' into this one. ErrPrezzo starts at "No", and any later step that sets it to "Si" forces
        ' a zero result.
        PrezzoAlRame = 0
        PrezzoCeraUC = 0
        PrezzoAlCampana = 0
        PrezzoQuadroFlange = 0
        PrezzoUsciColl = 0
        PrezzoAlCP = 0
        PrezzoStagnAlette = 0
        PesoExtra = 0
        PrezzoColl = 0
        PrezzoRiinforzoCollettore = 0
        TempoSupplem = 0
        PrezzoDistribTot = 0
        publicPrezzi.TotCostoFlange = 0
        publicPrezzi.TotCostoControFlangeange = 0
        TotCostoFr = 0
        TotCostoFrEst = 0
        TotCostoLamTelaio = 0
        PesoAccessori = 0
        publicPrezzi.TotPesoFlange = 0
        publicPrezzi.TotPesoControFlange = 0
        publicPrezzi.TotPesoSetBulloni = 0
        publicPrezzi.ExtraPesoFlange = 0
        TotPeso = 0
        publicPrezzi.PesoEffBatt = 0
        TotCosto = 0
        TotCostoExtra = 0
        CostoManodOpera = 0
        publicPrezzi.TotCostiBattCalc = 0
        publicPrezzi.ErrPrezzo = "No"
        TotTubi = 0
        ' The prices read below (Tubo58x..., Aletta..., ExtraPrz, Sfrid..., Coeff...) are read
        ' from publicPrezzi only after this call. It must therefore stay ahead of every material
        ' block.
        publicPrezzi.LetturaCod(ARI)
        'vincoli geometrici e dimensionali
        If Not (Trim(ARI.REGISTRATION.User) = "3STC" Or RTrim(ARI.REGISTRATION.User) = "Pesi") Then
            If ARI.NC > (ARI.NT * 2) Then
                ARI.Prezzo = 0
                publicPrezzi.ErrPrezzo = "Si"
                ARI.ErCode = "057"
                ARI.ErMesg = "ATTENTION : Circuiting not possible"
                Exit Sub
            End If
        End If
        If Not (RTrim(ARI.REGISTRATION.User) = "3STC" Or RTrim(ARI.REGISTRATION.User) = "Pesi") Then
            ' Exceeding 16 here gives a zero price with the error flag set, but no ErCode or
            ' ErMesg.
            If ARI.NR > 16 Then
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                Exit Sub
            End If
        End If
        ' Only geometries 10 and 1 are priced. Each fixes both fin pitches and DiamEst, which
        ' every tube mass formula below uses. Geometry 2 and any other value leave at once, so
        ' every later test on ARI.Geometria only ever sees 1 or 10.
        If ARI.Geometria = 10 Then
            PassoOrizLamelle = 40
            PassoVertLamelle = 34.64
            DiamEst = 16.5
        ElseIf ARI.Geometria = 1 Then
            PassoOrizLamelle = 60
            PassoVertLamelle = 30
            DiamEst = 16.5
        ElseIf ARI.Geometria = 2 Then
            CostoTubo = 0
            publicPrezzi.ErrPrezzo = "Si"
            ARI.Prezzo = 0
            Exit Sub
        Else
            CostoTubo = 0
            publicPrezzi.ErrPrezzo = "Si"
            ARI.Prezzo = 0
            Exit Sub
        End If

        ' Repeats the ARI.NR limit and adds per-geometry ARI.NT limits (42 for geometry 1, 63 for
        ' geometry 10) plus a 5600 limit on ARI.IA. The users "3STC" and "Pesi" again skip all of
        ' these.
        If Not (RTrim(ARI.REGISTRATION.User) = "3STC" Or RTrim(ARI.REGISTRATION.User) = "Pesi") Then
            If ARI.NR > 16 Then
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                Exit Sub
            Else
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
                End If
            End If
            If ARI.IA > 5600 Then
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                Exit Sub
            End If
        End If
        ' Picks the tube unit price from the material code and ARI.TubThick: code 5 only at 1.5,
        ' codes 7 and 8 at 1 or 0.6, and anything else exits. SpessoreEff is the factor applied to
        ' every volume in the mass formulas. It is reassigned before each mass step, so this value
        ' of 8 is the one the tube, connecting piece and outlet masses use; the fin block changes
        ' it afterwards.
        If ARI.TubMat = 5 Then
            SpessoreEff = 8
            If ARI.TubThick = 1.5 Then
                CostoTubo = publicPrezzi.Tubo58x15Fe
            Else
                CostoTubo = 0
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                Exit Sub
            End If
        ElseIf ARI.TubMat = 7 Then
            SpessoreEff = 8
            If ARI.TubThick = 1 Then
                CostoTubo = publicPrezzi.Tubo58x10A304
            ElseIf ARI.TubThick = 0.6F Then
                CostoTubo = publicPrezzi.Tubo58x06A304
            Else
                CostoTubo = 0
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                Exit Sub
            End If
        ElseIf ARI.TubMat = 8 Then
            SpessoreEff = 8
            If ARI.TubThick = 1 Then
                CostoTubo = publicPrezzi.Tubo58x10A316
            ElseIf ARI.TubThick = 0.6F Then
                CostoTubo = publicPrezzi.Tubo58x06A316
            Else
                CostoTubo = 0
                publicPrezzi.ErrPrezzo = "Si"
                ARI.Prezzo = 0
                Exit Sub
            End If
        Else
            CostoTubo = 0
            publicPrezzi.ErrPrezzo = "Si"
            ARI.Prezzo = 0
            Exit Sub

        End If
        'numero totale dei tubi
        If ARI.HalfRow <> 0 Then
            TotTubi = ARI.RealTotNT
        Else
            TotTubi = ARI.NR * ARI.NT
        End If
        'calcolo il peso dei tubi
        LargeurColl = (ARI.IA + 50) * 1.02 / 1000 * TotTubi 'lunghezza totale tubi
        ' Linear mass is mean circumference × wall × SpessoreEff. With wall 1 it is (16.5 − 1) ×
        ' 3.14 × 1 × 8 / 1000 ≈ 0.389, so 85.68 m give about 33.4. The SfridTubiFe percentage
        ' raises the cost only, not pesoColl.
        TubMassLin = (DiamEst - ARI.TubThick) * 3.14 * ARI.TubThick * SpessoreEff / 1000 'massa lineare del tubo espressa in kg/m
        pesoColl = LargeurColl * TubMassLin
        PrezzoAlRame = pesoColl * CostoTubo * (1 + (publicPrezzi.SfridTubiFe / 100))
        ' calcolo il peso dei tubi di collegamento fra le righe
        If TotTubi = ARI.NC Then
            NCurveTubi = 0
        Else
            If ARI.NR = 1 Then
                NCurveTubi = TotTubi - ARI.NC
            Else
                If ARI.IA > 2900 Then
                    NCurveTubi = TotTubi - ARI.NC
                Else
                    NCurveTubi = TotTubi - ARI.NC
                End If
            End If
        End If
        ' Wall of the connecting pieces per material: 1.5 for code 5, 1 for codes 7 and 8. Other
        ' codes never reach here, because the tube block exits for them.
        If ARI.TubMat = 5 Then
            DiamTub = 1.5
        ElseIf ARI.TubMat = 7 Or ARI.TubMat = 8 Then
            DiamTub = 1
        Else
            DiamTub = 0
            publicPrezzi.ErrPrezzo = "Si"
        End If
        TubMassLin = (DiamEst - DiamTub) * 3.14 * DiamTub * SpessoreEff / 1000 'massa lineare del tubo espressa in kg/m
        ' Each piece is half the horizontal pitch times 3.14, plus 30. For geometry 10 that is (20
        ' × 3.14 + 30) / 1000 = 0.0928 m; for geometry 1 it is (30 × 3.14 + 30) / 1000 = 0.1242 m.
        ' These pieces are costed at the tube price without a scrap allowance.
        PeCiCi = ((PassoOrizLamelle / 2) * 3.14 + 30) / 1000 * NCurveTubi * TubMassLin
        PrezzoAlCampana = PeCiCi * CostoTubo
        If ARI.TubMat = 5 Then
            DiamTubUsci = 1.5
        ElseIf ARI.TubMat = 7 Or ARI.TubMat = 8 Then
            DiamTubUsci = 1.5
        Else
            DiamTubUsci = 0
            publicPrezzi.ErrPrezzo = "Si"
        End If
        ' Outlet pieces are 0.08 m each, two per ARI.NC, always at wall 1.5. For example, ARI.NC
        ' 20 gives 3.2 m.
        LargeurColl = 0.08 * ARI.NC * 2
        TubMassLin = (DiamEst - DiamTubUsci) * 3.14 * DiamTubUsci * SpessoreEff / 1000 'massa lineare del tubo espressa in kg/m
        PeUsciColl = LargeurColl * TubMassLin
        PrezzoUsciColl = PeUsciColl * CostoTubo
        'costo delle alette in funzione del materiale e dello spessore
        SpessoreAletta = ARI.YF
        If ARI.FinCod.MATER = 1 Then
            SpessoreEff = 2.7
            ' Single literals keep these equality tests exact against the Single SpessoreAletta.
            ' 0.25 needs no suffix because it is exact in binary. For code 1, thickness 0.15 is
            ' priced only for client "JALBERA"; any other client falls to the error branch.
            If SpessoreAletta = 0.13F Then
                CostoAletta = publicPrezzi.AlettaAl15
            ElseIf SpessoreAletta = 0.12F Then
                CostoAletta = publicPrezzi.AlettaAl12
            ElseIf SpessoreAletta = 0.15F And RTrim(ARI.REGISTRATION.Cliente) = "JALBERA" Then
                CostoAletta = publicPrezzi.AlettaAl15
            ElseIf SpessoreAletta = 0.18F Then
                CostoAletta = publicPrezzi.AlettaAl20
            ElseIf SpessoreAletta = 0.2F Then
                CostoAletta = publicPrezzi.AlettaAl20
            ElseIf SpessoreAletta = 0.23F Then
                CostoAletta = publicPrezzi.AlettaAl25
            ElseIf SpessoreAletta = 0.25 Then
                CostoAletta = publicPrezzi.AlettaAl25
            Else
                CostoAletta = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If
            ' When ARI.NR is 1 or less, fins thinner than 0.18 are raised to 0.18 and repriced at
            ' that rate. The new thickness is written into ARI.SpessAleStd, ARI.Dati.SpessAle and
            ' ARI.YF, so the caller sees the change.
            If ARI.NR <= 1 Then
                If SpessoreAletta < 0.18F Then
                    SpessoreAletta = 0.18
                    CostoAletta = publicPrezzi.AlettaAl20
                    ARI.SpessAleStd = 0.18
                    ARI.Dati.SpessAle = ".18"
                    ARI.YF = 0.18
                End If
            End If
        ElseIf ARI.FinCod.MATER = 4 Then
            SpessoreEff = 3
            If SpessoreAletta = 0.13F Then
                CostoAletta = publicPrezzi.AlettaAluver15
            ElseIf SpessoreAletta = 0.12F Then
                ' Thickness 0.12 is priced at the 0.15 rate scaled by 13/12.
                CostoAletta = ((publicPrezzi.AlettaAluver15 / 12) * 13)
            ElseIf SpessoreAletta = 0.15F Then
                CostoAletta = publicPrezzi.AlettaAluver15
            ElseIf SpessoreAletta = 0.18F Then
                CostoAletta = publicPrezzi.AlettaAluver25
            ElseIf SpessoreAletta = 0.23F Then
                CostoAletta = publicPrezzi.AlettaAluver25
            Else
                CostoAletta = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If
            If ARI.NR <= 1 Then
                If SpessoreAletta < 0.18F Then
                    SpessoreAletta = 0.18
                    CostoAletta = publicPrezzi.AlettaAluver25
                    ARI.SpessAleStd = 0.18
                    ARI.Dati.SpessAle = ".18"
                    ARI.YF = 0.18
                End If
            End If
        ElseIf ARI.FinCod.MATER = 2 Then
            SpessoreEff = 9
            If SpessoreAletta = 0.1F Then
                CostoAletta = publicPrezzi.AlettaCu12
            Else
                CostoAletta = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If
        ElseIf ARI.FinCod.MATER = 3 Then
            SpessoreEff = 9
            If SpessoreAletta = 0.1F Then
                CostoAletta = publicPrezzi.AlettaCu12
            Else
                CostoAletta = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If
        ElseIf ARI.FinCod.MATER = 6 Then
            SpessoreEff = 8
            If SpessoreAletta = 0.2F Then
                CostoAletta = publicPrezzi.AlettaFe15
            Else
                CostoAletta = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If
        ElseIf ARI.FinCod.MATER = 8 Then
            SpessoreEff = 8
            If SpessoreAletta = 0.15F Then
                CostoAletta = publicPrezzi.AlettaA30415
            Else
                CostoAletta = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If
        ElseIf ARI.FinCod.MATER = 9 Then
            SpessoreEff = 8
            If SpessoreAletta = 0.15F Then
                CostoAletta = publicPrezzi.AlettaA31615
            Else
                CostoAletta = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If
        Else
            SpessoreEff = 0
            CostoAletta = 0
            publicPrezzi.ErrPrezzo = "Si"
        End If
        'peso delle alette
        If SpessoreAletta = 0 Then
            publicPrezzi.ErrPrezzo = "No"
            PesoAletta = 0
            PrezzoAlCP = 0
            CostoAletta = 0
            PesoAletteNetto = 0
            PesoExtra = 0
        Else
            ' An ARI.NR below 1 counts as 1, so the fin count never drops to zero.
            If ARI.NR < 1 Then
                NRanghi = 1
            Else
                NRanghi = CInt(ARI.NR)
            End If
            ' Mass per cell is pitch × pitch × thickness × SpessoreEff / 10^6. For geometry 10 at
            ' 0.15 with SpessoreEff 2.7 this is about 0.000561. The cell count is ARI.IA / ARI.PA
            ' × NRanghi × ARI.NT: with values 1000, 5, 4 and 20 that gives 16000 cells and about
            ' 8.98 in total.
            DensityFin = PassoOrizLamelle * PassoVertLamelle * SpessoreAletta * SpessoreEff / 1000000
            PesoAletta = ARI.IA / ARI.PA * NRanghi * ARI.NT * DensityFin
            PrezzoAlCP = PesoAletta * CostoAletta * (1 + (publicPrezzi.SfridAlette / 100))
            ' The net figure removes a fixed 132.665 from each cell area before applying the same
            ' formula. PeAlColl feeds only publicPrezzi.PesoEffBatt; the gross PesoAletta drives
            ' the cost and TotPeso.
            DensityFinNetta = ((PassoOrizLamelle * PassoVertLamelle) - 132.665) * SpessoreAletta * SpessoreEff / 1000000
            PeAlColl = ARI.IA / ARI.PA * NRanghi * ARI.NT * DensityFinNetta
        End If
        ' A nonzero thickness with zero fin cost means no price was found for that material and
        ' thickness pair.
        If PrezzoAlCP = 0 And SpessoreAletta > 0 Then
            publicPrezzi.ErrPrezzo = "Si"
        End If
        ' Only fin code 3 carries the extra StagnAlette charge, applied per unit of fin mass.
        If ARI.FinCod.MATER = 3 Then
            PrezzoStagnAlette = PesoAletta * publicPrezzi.StagnAlette
        Else
            PrezzoStagnAlette = 0
        End If
        ' verifica alette in rame con passo ridotto
        If ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
            If SpessoreAletta = 0.1F And ARI.PA > 4 Then
                ARI.Prezzo = 0
                ARI.ErCode = "014"
                ARI.ErMesg = "ATTENTION : Copper fins with spacing not possible (<= 4.0 mm) - PLEASE CHECK INPUT DATA "
                If Trim(ARI.REGISTRATION.User) <> "3STC" Then
                    publicPrezzi.ErrPrezzo = "Si"
                End If
                Exit Sub
            End If
        End If
        'calcola il costo dei collettori
        Indice = ARI.jDiam
        ' For "ED" and "CO" with ARI.NC / ARI.NCGas = 1 no collector is priced. NCol is 0, the
        ' weight and cost are 0, and DiamCol is set to 16 for the later time steps.
        If ((Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") And ARI.NC / ARI.NCGas = 1) Then
            publicPrezzi.DiamCol = 16
            publicPrezzi.SpessCol = ARI.TubThick
            publicPrezzi.NCol = 0
            PeColl = 0
            PrezzoColl = 0
        ElseIf Indice > 0 Then
            ' Collector count: ARI.NCGas for "ED", twice ARI.NCGas for "CO", and a fixed 2
            ' otherwise.
            If Trim(ARI.FunctionString) = "ED" Then
                publicPrezzi.NCol = ARI.NCGas
            ElseIf Trim(ARI.FunctionString) = "CO" Then
                publicPrezzi.NCol = ARI.NCGas * 2
            Else
                publicPrezzi.NCol = 2
            End If
            If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                ' DiamInch is a 6-character slice starting at (Indice − 1) × 6 + 1. For "ED"/"CO",
                ' Indice 2 yields "1     "; for other functions, Indice 4 yields "1 1/2 ". The
                ' trailing spaces are kept, and the time tables below compare against these padded
                ' values. The "ED"/"CO" list holds 7 sizes and the other list 10.
                publicPrezzi.DiamInch = Mid("3/4   1     1 1/4 2     2 1/2 3     4     ", ((Indice - 1) * 6) + 1, 6)
            Else
                publicPrezzi.DiamInch = Mid("1/2   1     1 1/4 1 1/2 2     2 1/2 3     4     5     6     ", ((Indice - 1) * 6) + 1, 6)
            End If
            ' Collector material label, DiamCol, SpessCol and unit price follow the tube material.
            ' The ARI.CatPed values "Cat. 2" to "Cat. 4" select the second wall column and the
            ' labels "Fe ASTM", "A304 40s" or "A316 40s". Each table string is laid out in
            ' 4-character fields, listed in the same order as the DiamInch list of the same
            ' function.
            If ARI.TubMat = 5 Then
                SpessoreEff = 8
                If Trim(ARI.CatPed) = "Cat. 2" Or Trim(ARI.CatPed) = "Cat. 3" Or Trim(ARI.CatPed) = "Cat. 4" Then
                    publicPrezzi.MatCol = "Fe ASTM"
                    If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "28  36  42  60  76  89  114     ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.873.383.563.915.165.496.02    ", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOSTASTM(Indice)
                    Else
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "21  33  42  48  60  76  89  114 139 165 ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.773.383.563.683.915.165.496.026.557.11", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOSTASTM(Indice)
                    End If
                Else
                    publicPrezzi.MatCol = "Fe"
                    If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "28  36  42  60  76  89  114     ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.9 2.9 2.9 3.2 3.2 3.6 4.0     ", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOSTFE(Indice)
                    Else
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "21  33  42  48  60  76  89  114 139 165 ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.9 2.9 2.9 2.9 3.2 3.2 3.6 4.0 5.0 5.0 ", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOSTFE(Indice)
                    End If
                End If
            ElseIf ARI.TubMat = 7 Then 'calcolo per collettore inox (304)
                SpessoreEff = 8
                If Trim(ARI.CatPed) = "Cat. 2" Or Trim(ARI.CatPed) = "Cat. 3" Or Trim(ARI.CatPed) = "Cat. 4" Then
                    publicPrezzi.MatCol = "A304 40s"
                    If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "28  36  42  60  76  89  114     ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.873.383.563.915.165.496.02    ", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOST304(Indice)
                    Else
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "21  33  42  48  60  76  89  114 139 165 ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.773.383.563.683.915.165.496.026.557.11", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOST304(Indice)
                    End If
                Else
                    publicPrezzi.MatCol = "A304 10s"
                    If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "28  36  42  60  76  89  114     ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.102.772.772.773.053.053.05    ", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOST304(Indice)
                    Else
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "21  33  42  48  60  76  89  114 139 165 ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.102.772.772.772.773.053.053.053.403.40", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOST304(Indice)
                    End If
                End If
            ElseIf ARI.TubMat = 8 Then 'calcolo per collettore inox (316)
                SpessoreEff = 8
                If Trim(ARI.CatPed) = "Cat. 2" Or Trim(ARI.CatPed) = "Cat. 3" Or Trim(ARI.CatPed) = "Cat. 4" Then
                    publicPrezzi.MatCol = "A316 40s"
                    If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "28  36  42  60  76  89  108     ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.873.383.563.915.165.496.02    ", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOST316(Indice)
                    Else
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "21  33  42  48  60  76  89  114 139 165 ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.773.383.563.683.915.165.496.026.557.11", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOST316(Indice)
                    End If
                Else
                    publicPrezzi.MatCol = "A316 10s"
                    If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "28  36  42  60  76  89  108     ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.102.772.772.773.053.053.05    ", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOST316(Indice)
                    Else
                        publicPrezzi.DiamCol = CSng(AirUt2.fng(Indice, "21  33  42  48  60  76  89  114 139 165 ", 4))
                        publicPrezzi.SpessCol = CSng(AirUt2.fng(Indice, "2.102.772.772.772.773.053.053.053.403.40", 4))
                        CostColle = publicPrezzi.ExtraPrz.ColleCOST316(Indice)
                    End If
                End If
            Else
                CostColle = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If
            ' The collector material label chosen above is copied into ARI.MatColl.
            ARI.MatColl = publicPrezzi.MatCol
            ' Uses the same mean-circumference formula as the tubes. Every material branch resets
            ' SpessoreEff to 8, so the fin value set earlier does not carry into the collector
            ' mass.
            TubMassLin = ((publicPrezzi.DiamCol - publicPrezzi.SpessCol) * 3.14 * publicPrezzi.SpessCol * SpessoreEff / 1000)
            If ARI.FluidoInt = 3 And ARI.PosizVap = 1 Then
                ' Each collector length is ARI.NT × horizontal pitch + 150; for example, ARI.NT 20
                ' in geometry 10 gives 0.95 m. When ARI.FluidoInt is 3 and ARI.PosizVap is 1, one
                ' further piece of ARI.IA + 180 + 2 × DiamCol is added once, not once per
                ' collector.
                PeColl = ((ARI.NT * PassoOrizLamelle) + 150) / 1000 * publicPrezzi.NCol * TubMassLin + ((ARI.IA + 180 + (publicPrezzi.DiamCol * 2)) / 1000 * TubMassLin)
            Else
                PeColl = ((ARI.NT * PassoOrizLamelle) + 150) / 1000 * publicPrezzi.NCol * TubMassLin
            End If
            PrezzoColl = PeColl * CostColle * (1 + (publicPrezzi.SfridoColl / 100))
            ' Collectors were expected on this branch, so a zero cost (no unit price for this
            ' size) is an error.
            If PrezzoColl = 0 Then
                publicPrezzi.ErrPrezzo = "Si"
            End If
        Else
            publicPrezzi.ErrPrezzo = "Si"
        End If
        'calcolo rinforzo collettori
        If Indice >= 9 Then
            If ARI.TubMat = 5 Then
                PrezzoRiinforzoCollettore = publicPrezzi.CostoAttFe5 * publicPrezzi.NCol
            ElseIf ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                PrezzoRiinforzoCollettore = publicPrezzi.CostoAttInox5 * publicPrezzi.NCol
            End If
        Else
            PrezzoRiinforzoCollettore = 0
        End If
        'calcolo distributori
        If Trim(ARI.FunctionString) = "ED" And ARI.NC / ARI.NCGas = 1 Then
            PrezzoDistributor = 0
            PrezzoDistribTot = 0
        Else
            If Trim(ARI.FunctionString) = "ED" Then
                If ARI.NC / 2 / ARI.NCGas = Int(ARI.NC / 2 / ARI.NCGas) Then
                    IndDistrib = CInt(ARI.NC / 2 / ARI.NCGas)
                Else
                    IndDistrib = CInt(Int(ARI.NC / 2 / ARI.NCGas) + 1)
                End If
                If IndDistrib > 18 Then
                    publicPrezzi.ErrPrezzo = "Si"
                    PrezzoDistributor = 0
                    PrezzoDistribTot = 0
                Else
                    PrezzoDistributor = publicPrezzi.ExtraPrz.Distributori(IndDistrib)
                End If
            Else
                PrezzoDistributor = 0
                PrezzoDistribTot = 0
            End If
            PrezzoDistribTot = PrezzoDistributor * ARI.NCGas
            If Trim(ARI.FunctionString) = "ED" And PrezzoDistribTot = 0 Then
                publicPrezzi.ErrPrezzo = "Si"
            End If
        End If
        'calcolo capillari
        If Trim(ARI.FunctionString) = "ED" And ARI.NC / ARI.NCGas = 1 Then
            PeCapill = 0
            PrezzoCapillari = 0
        Else
            If Trim(ARI.FunctionString) = "ED" Then
                SpessoreEff = 8
                LungCapill = ARI.NT * PassoOrizLamelle / 2 + 250
                If LungCapill < 700 Then
                    LungCapill = 700
                End If
                TubMassLin = (ARI.Capil.DiamOut - 1) * 3.14 * 1 * SpessoreEff / 1000
                PeCapill = LungCapill * ARI.NC / 1000 * TubMassLin
            Else
                PeCapill = 0
                PrezzoCapillari = 0
            End If
            PrezzoCapillari = PeCapill * publicPrezzi.CostoCapillInox
            If Trim(ARI.FunctionString) = "ED" And PrezzoCapillari = 0 Then
                publicPrezzi.ErrPrezzo = "Si"
            End If
        End If

        'materiale del telaio
        If ARI.InDataFrameMat <= 0 Then
            If ARI.TubMat = 5 Then
                publicPrezzi.MatTelaio = "FeZn"
            ElseIf ARI.TubMat = 7 Then
                publicPrezzi.MatTelaio = "A304"
            ElseIf ARI.TubMat = 8 Then
                publicPrezzi.MatTelaio = "A316"
            End If
        Else
            If ARI.InDataFrameMat = 0 Then
                publicPrezzi.MatTelaio = "FeZn"
            ElseIf ARI.InDataFrameMat = 1 Then
                publicPrezzi.MatTelaio = "FeZn"
            ElseIf ARI.InDataFrameMat = 2 Then
                publicPrezzi.MatTelaio = "A304"
            ElseIf ARI.InDataFrameMat = 3 Then
                publicPrezzi.MatTelaio = "A316"
            ElseIf ARI.InDataFrameMat = 4 Then
                publicPrezzi.MatTelaio = "A304"
            End If

        End If
        ARI.MatFrame = publicPrezzi.MatTelaio
        ' Sets the sheet price by frame material, then SpessStaggioCo and SpessStaggioCr from
        ' pesoColl + PesoAletta and ARI.IA. For example, 250 with ARI.IA 3000 gives 2 and 1.5,
        ' while 250 with ARI.IA 4000 gives 2 and 2. Above 1500 both are 0, which zeroes the frame
        ' cost and raises the flag below.
        If publicPrezzi.MatTelaio = "FeZn" Then
            CostoLamiera = publicPrezzi.ExtraPrz.CostoLAM(2)
            SpessoreEff = 8
            If pesoColl + PesoAletta <= 150 Then
                SpessStaggioCo = 1.5
                SpessStaggioCr = 1.5
            ElseIf pesoColl + PesoAletta > 150 And pesoColl + PesoAletta <= 300 And ARI.IA < 3500 Then
                SpessStaggioCo = 2
                SpessStaggioCr = 1.5
            ElseIf pesoColl + PesoAletta > 150 And pesoColl + PesoAletta <= 300 And ARI.IA > 3499 Then
                SpessStaggioCo = 2
                SpessStaggioCr = 2
            ElseIf pesoColl + PesoAletta > 300 And pesoColl + PesoAletta <= 400 Then
                SpessStaggioCo = 2.5
                SpessStaggioCr = 2
            ElseIf pesoColl + PesoAletta > 400 And pesoColl + PesoAletta <= 500 And ARI.IA < 4000 Then
                SpessStaggioCo = 2.5
                SpessStaggioCr = 2
            ElseIf pesoColl + PesoAletta > 400 And pesoColl + PesoAletta <= 500 And ARI.IA > 3999 Then
                SpessStaggioCo = 3
                SpessStaggioCr = 2.5
            ElseIf pesoColl + PesoAletta > 500 And pesoColl + PesoAletta <= 800 Then
                SpessStaggioCo = 3
                SpessStaggioCr = 3
            ElseIf pesoColl + PesoAletta > 800 And pesoColl + PesoAletta <= 1100 Then
                SpessStaggioCo = 4
                SpessStaggioCr = 3
            ElseIf pesoColl + PesoAletta > 1100 And pesoColl + PesoAletta <= 1500 Then
                SpessStaggioCo = 4
                SpessStaggioCr = 4
            ElseIf pesoColl + PesoAletta > 1500 Then
                SpessStaggioCo = 0
                SpessStaggioCr = 0
            End If
        ElseIf publicPrezzi.MatTelaio = "A304" Or publicPrezzi.MatTelaio = "A316" Then
            If publicPrezzi.MatTelaio = "A304" Then
                CostoLamiera = publicPrezzi.ExtraPrz.CostoLAM(3)
            ElseIf publicPrezzi.MatTelaio = "A316" Then
                CostoLamiera = publicPrezzi.ExtraPrz.CostoLAM(4)
            End If
            SpessoreEff = 8
            If pesoColl + PesoAletta <= 150 Then
                SpessStaggioCo = 1.5
                SpessStaggioCr = 1.5
            ElseIf pesoColl + PesoAletta > 150 And pesoColl + PesoAletta <= 300 And ARI.IA < 3500 Then
                SpessStaggioCo = 2
                SpessStaggioCr = 1.5
            ElseIf pesoColl + PesoAletta > 150 And pesoColl + PesoAletta <= 300 And ARI.IA > 3499 Then
                SpessStaggioCo = 2
                SpessStaggioCr = 2
            ElseIf pesoColl + PesoAletta > 150 And pesoColl + PesoAletta <= 300 And ARI.IA > 3499 Then
                SpessStaggioCo = 2.5
                SpessStaggioCr = 2
            ElseIf pesoColl + PesoAletta > 300 And pesoColl + PesoAletta <= 400 Then
                SpessStaggioCo = 2.5
                SpessStaggioCr = 2
            ElseIf pesoColl + PesoAletta > 400 And pesoColl + PesoAletta <= 500 And ARI.IA < 4000 Then
                SpessStaggioCo = 2.5
                SpessStaggioCr = 2.5
            ElseIf pesoColl + PesoAletta > 400 And pesoColl + PesoAletta <= 500 And ARI.IA > 3999 Then
                SpessStaggioCo = 3
                SpessStaggioCr = 2.5
            ElseIf pesoColl + PesoAletta > 500 And pesoColl + PesoAletta <= 800 Then
                SpessStaggioCo = 3
                SpessStaggioCr = 3
            ElseIf pesoColl + PesoAletta > 800 And pesoColl + PesoAletta <= 1100 Then
                SpessStaggioCo = 4
                SpessStaggioCr = 3
            ElseIf pesoColl + PesoAletta > 1100 And pesoColl + PesoAletta <= 1500 Then
                SpessStaggioCo = 4
                SpessStaggioCr = 4
            ElseIf pesoColl + PesoAletta > 1500 Then
                SpessStaggioCo = 0
                SpessStaggioCr = 0
            End If
        Else
            CostoLamiera = 0
            SpessoreEff = 0
        End If
        ' NTraversini is one per full 1200 of ARI.IA when ARI.NR is 1 or less and fins are at most
        ' 0.14 thick; otherwise it is one per full 1900. For example, ARI.IA 2500 gives 2 or 1.
        If ARI.NR <= 1 And SpessoreAletta <= 0.14 Then
            NTraversini = Int(ARI.IA / 1200)
        ElseIf ARI.NR <= 1 And SpessoreAletta > 0.14 Then
            NTraversini = Int(ARI.IA / 1900)
        ElseIf ARI.NR = 2 Then
            NTraversini = Int(ARI.IA / 1900)
        ElseIf ARI.NR > 2 Then
            NTraversini = Int(ARI.IA / 1900)
        End If
        ' The three fixed values enter each profile's developed width. With ARI.FrameDepth 200 and
        ' SpessStaggioCo 2, LungStaggioCo = 200 + 80 + 24 − 16 = 288. Two such profiles along
        ' ARI.IA 1000 then weigh 288 × 1000 × 2 × 2 × 8 / 10^6 ≈ 9.2. The NTraversini profiles
        ' reuse the SpessStaggioCr thickness.
        StaghiAlCo = 40
        StaghiAlCr = 40
        StaghiAlLong = 20
        SpessStaggioLong = SpessStaggioCr
        LungStaggioCo = ARI.FrameDepth + (2 * StaghiAlCo) + 24 - (8 * SpessStaggioCo)
        PesoStaggiCo = LungStaggioCo * ARI.IA * 2 * SpessStaggioCo * SpessoreEff / 1000000
        LungStaggioCr = ARI.FrameDepth + (2 * StaghiAlCr) + 24 - (8 * SpessStaggioCr)
        PesoStaggiCr = LungStaggioCr * (ARI.NT * PassoOrizLamelle + (StaghiAlCo * 2)) * 2 * SpessStaggioCr * SpessoreEff / 1000000
        LungStaggioLong = ARI.FrameDepth + (2 * StaghiAlLong) - (4 * SpessStaggioLong)
        PesoStaggiLong = LungStaggioLong * (ARI.NT * PassoOrizLamelle) * NTraversini * SpessStaggioLong * SpessoreEff / 1000000
        PesoTelaio = PesoStaggiCo + PesoStaggiCr + PesoStaggiLong
        TotCostoLamTelaio = PesoTelaio * CostoLamiera * (1 + (publicPrezzi.ExtraPrz.SfridTelai / 100))
        ' A zero frame depth or an out-of-range weight band gives no frame cost, and any zero
        ' frame cost is treated as an error.
        If ARI.FrameDepth = 0 Or SpessStaggioCo = 0 Or SpessStaggioCr = 0 Then
            TotCostoLamTelaio = 0
        End If
        If TotCostoLamTelaio = 0 Then
            publicPrezzi.ErrPrezzo = "Si"
        End If
        'calcolo pesi totali
        TotPeso = pesoColl + PeCiCi + PeUsciColl + PesoAletta + PeColl + PeCapill + PesoTelaio
        publicPrezzi.PesoEffBatt = pesoColl + PeCiCi + PeUsciColl + PeAlColl + PeColl + PeCapill + PesoTelaio
        'calcolo totalizzatori
        TotCosto = PrezzoAlRame + PrezzoCeraUC + PrezzoAlCampana + PrezzoUsciColl + PrezzoAlCP + PrezzoStagnAlette + PrezzoColl + PrezzoRiinforzoCollettore + TotCostoFr + TotCostoFrEst + TotCostoLamTelaio + PrezzoDistribTot + PrezzoCapillari
        ' First checkpoint. If any material step raised the flag, the weights, costs and price are
        ' zeroed and no labour time is computed; the method then ends without reaching a further
        ' exit.
        If publicPrezzi.ErrPrezzo = "Si" Then
            TotPeso = 0
            publicPrezzi.PesoEffBatt = 0
            ARI.CoilWeight = TotPeso
            TotCosto = 0
            publicPrezzi.TotCostiBattCalc = 0
            CostoManodOpera = 0
            TotCostoExtra = 0
            PesoExtra = 0
            ARI.Prezzo = 0
        Else
            'calcolo dei tempi di lavorazione
            TempoAlette = 0
            TempoTaglio = 0
            TempoForcelle = 0
            TempoRifinitura = 0
            TempoSaldTubi = 0
            TempoTelaio = 0
            Collarini = 0
            TempoAttacchi = 0
            publicPrezzi.TEMPOSALDFLA = 0
            TempoFlangeExtra = 0
            TempoTappi = 0
            TempoFondelli = 0
            TempoMarcatura = 0
            TempoPressaggio = 0
            TempoInserimento = 0
            TempoEspansione = 0
            TempoLavTD = 0
            TempoCurve = 0
            TempoVarie = 0
            TempoFazzoletti = 0
            TempoSaldCurve = 0
            TempoSaldColl = 0
            TempoProfili = 0
            TempoDistrib = 0
            TempoSaldCapill = 0
            TempoCapillDistrib = 0
            TempoPassivaz = 0
            TempoFinale = 0
            TempoVernic = 0
            TempoReparto1 = 0
            TempoReparto2 = 0
            TempoReparto3 = 0
            TempoReparto4 = 0
            TempoReparto5 = 0
            TempoReparto6 = 0
            TempoReparto7 = 0
            TempoReparto8 = 0
            TempoReparto9 = 0
            TempoReparto10 = 0
            TempoReparto11 = 0
            ' Each department's summed minutes are later divided by its factor. For example, 0.469
            ' makes department 3 count TempoTelaio about 2.13 times. Department 8's factor is
            ' applied directly inside TempoFinale.
            EffReparto1 = 0.857
            EffReparto2 = 0.387
            EffReparto3 = 0.469
            EffReparto4 = 0.857
            EffReparto5 = 0.731
            EffReparto6 = 0.939
            EffReparto7 = 0.911
            EffReparto8 = 0.467
            EffReparto9 = 1
            EffReparto10 = 0.684
            EffReparto11 = 0.819
            TestPrezzo = ""
            'tipo di collegamento dei tubi: diritti, forcelle o misto
            If ARI.Geometria = 10 Then
                If Trim(ARI.REGISTRATION.User) = "3STC" Or RTrim(ARI.REGISTRATION.Cliente) = "3STCSPEC" Then
                    If ARI.NC = ARI.NT * ARI.NR And ARI.NR > 3 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                        publicPrezzi.ErrPrezzo = "Si"
                        ARI.Prezzo = 0
                        Exit Sub
                    ElseIf ARI.NC = ARI.NT * ARI.NR And ARI.NR = 3 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.NC > ARI.NT * 2.1 Then
                        TestPrezzo = ""
                        NTubiDiritti = 0
                        NForcelle = 0
                        publicPrezzi.ErrPrezzo = "Si"
                        ARI.Prezzo = 0
                        Exit Sub
                    ElseIf ARI.NR = 1 Or ARI.NR < 1 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.IA > 2800 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf TotTubi = ARI.NC Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.IA > 1500 And ARI.PA < 2.3 And ARI.PA > 1.5 And SpessoreAletta < 0.14 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf ARI.NR = 4 And ARI.NC = ARI.NT * 2 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf ARI.NR = 7 And ARI.NC > ARI.NT * 1.6 Then
                        ' With ARI.NR 7 and ARI.NC above 1.6 × ARI.NT, 17.8 percent of the
                        ' positions become Forcelle, rounded down, and the rest stay straight. For
                        ' example, ARI.NT 20 gives 140 × 0.178 = 24.92 → 24 Forcelle covering 48
                        ' positions, plus 92 straight tubes.
                        TestPrezzo = "Misto"
                        NForcelle = Int(ARI.NR * ARI.NT * 0.178)
                        NTubiDiritti = (ARI.NR * ARI.NT) - (NForcelle * 2)
                    ElseIf ARI.NC = ARI.NT * 2 Then
                        ' Four times ARI.NT positions stay straight and the rest pair into
                        ' Forcelle. For example, ARI.NT 20 with ARI.NR 6 gives 80 straight tubes
                        ' and (120 − 80) / 2 = 20 Forcelle.
                        TestPrezzo = "Misto"
                        NTubiDiritti = ARI.NT * 4
                        NForcelle = (ARI.NR * ARI.NT - NTubiDiritti) / 2
                    ElseIf ARI.NC > ARI.NT * 1.55 And ARI.NC < ARI.NT * 2 Then
                        TestPrezzo = "Misto"
                        NTubiDiritti = ARI.NT * 4
                        NForcelle = (ARI.NR * ARI.NT - NTubiDiritti) / 2
                    ElseIf ARI.NC <= ARI.NT * 1.55 Then
                        ' Up to 1.55 × ARI.NT, every pair of positions becomes one Forcella;
                        ' ARI.NR 4 and ARI.NT 20 give 40.
                        TestPrezzo = "Forcelle"
                        NTubiDiritti = 0
                        NForcelle = ARI.NR * ARI.NT / 2
                    End If
                Else
                    If ARI.NC > ARI.NT * 2.1 Then
                        TestPrezzo = ""
                        NTubiDiritti = 0
                        NForcelle = 0
                        publicPrezzi.ErrPrezzo = "Si"
                        ARI.Prezzo = 0
                        Exit Sub
                    ElseIf ARI.NR <= 1 And SpessoreAletta <= 0.15 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.IA > 2800 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf TotTubi = ARI.NC Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.IA > 1500 And ARI.PA < 2.3 And ARI.PA > 1.5 And SpessoreAletta < 0.14 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf ARI.NR = 4 And ARI.NC = ARI.NT * 2 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf ARI.NR = 7 And ARI.NC > ARI.NT * 1.6 Then
                        TestPrezzo = "Misto"
                        NForcelle = Int(ARI.NR * ARI.NT * 0.178)
                        NTubiDiritti = (ARI.NR * ARI.NT) - (NForcelle * 2)
                    ElseIf ARI.NC = ARI.NT * 2 Then
                        TestPrezzo = "Misto"
                        NTubiDiritti = ARI.NT * 4
                        NForcelle = (ARI.NR * ARI.NT - NTubiDiritti) / 2
                    ElseIf ARI.NC > ARI.NT * 1.55 And ARI.NC < ARI.NT * 2 Then
                        TestPrezzo = "Misto"
                        NTubiDiritti = ARI.NT * 4
                        NForcelle = (ARI.NR * ARI.NT - NTubiDiritti) / 2
                    ElseIf ARI.NC <= ARI.NT * 1.55 Then
                        TestPrezzo = "Forcelle"
                        NTubiDiritti = 0
                        NForcelle = ARI.NR * ARI.NT / 2
                    End If
                End If
            ElseIf ARI.Geometria = 1 Then
                If Trim(ARI.REGISTRATION.User) = "3STC" Or RTrim(ARI.REGISTRATION.Cliente) = "3STCSPEC" Then
                    If ARI.NC = ARI.NT * ARI.NR And ARI.NR > 3 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                        publicPrezzi.ErrPrezzo = "Si"
                        ARI.Prezzo = 0
                        Exit Sub
                    ElseIf ARI.NC = ARI.NT * ARI.NR And ARI.NR = 3 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.NC > ARI.NT * 2.1 Then
                        TestPrezzo = ""
                        NTubiDiritti = 0
                        NForcelle = 0
                        publicPrezzi.ErrPrezzo = "Si"
                        ARI.Prezzo = 0
                        Exit Sub
                    ElseIf ARI.NR <= 1 And SpessoreAletta <= 0.15 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.IA > 2800 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf TotTubi = ARI.NC Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.IA > 1500 And ARI.PA < 2.3 And ARI.PA > 1.5 And SpessoreAletta < 0.14 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf ARI.NR = 4 And ARI.NC = ARI.NT * 2 Then
                        ' Geometry 1 never uses "Misto". The case of ARI.NR 4 with ARI.NC = 2 ×
                        ' ARI.NT, and anything up to 2.05 × ARI.NT, becomes all "Forcelle".
                        TestPrezzo = "Forcelle"
                        NTubiDiritti = 0
                        NForcelle = ARI.NR * ARI.NT / 2
                    ElseIf ARI.NC <= ARI.NT * 2.05 Then
                        TestPrezzo = "Forcelle"
                        NTubiDiritti = 0
                        NForcelle = ARI.NR * ARI.NT / 2
                    End If
                Else
                    If ARI.NC > ARI.NT * 2.1 Then
                        TestPrezzo = ""
                        NTubiDiritti = 0
                        NForcelle = 0
                        publicPrezzi.ErrPrezzo = "Si"
                        ARI.Prezzo = 0
                        Exit Sub
                    ElseIf ARI.NR <= 1 And SpessoreAletta <= 0.15 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.IA > 2800 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf TotTubi = ARI.NC Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = TotTubi
                        NForcelle = 0
                    ElseIf ARI.IA > 1500 And ARI.PA < 2.3 And ARI.PA > 1.5 And SpessoreAletta < 0.14 Then
                        TestPrezzo = "Diritti"
                        NTubiDiritti = ARI.NR * ARI.NT
                        NForcelle = 0
                    ElseIf ARI.NR = 4 And ARI.NC = ARI.NT * 2 Then
                        TestPrezzo = "Forcelle"
                        NTubiDiritti = 0
                        NForcelle = ARI.NR * ARI.NT / 2
                    ElseIf ARI.NC <= ARI.NT * 2.05 Then
                        TestPrezzo = "Forcelle"
                        NTubiDiritti = 0
                        NForcelle = ARI.NR * ARI.NT / 2
                    End If
                End If
            End If
            ' NCircuiti is ARI.NC / ARI.NCGas when ARI.FluidoInt is 4, or when it is 3 with
            ' ARI.NCGas above 1; otherwise it is the full ARI.NC. It drives the collar, collector
            ' weld, distributor and capillary times.
            If ARI.FluidoInt = 4 Or (ARI.FluidoInt = 3 And ARI.NCGas > 1) Then
                NCircuiti = ARI.NC / ARI.NCGas
            Else
                NCircuiti = ARI.NC
            End If
            TempoTaglioUnit = 1.2
            ' Cutting costs 1.2 per straight tube or Forcella. Forming costs 1 per Forcella, and
            ' only for the "Forcelle" and "Misto" layouts.
            TempoTaglio = NTubiDiritti * TempoTaglioUnit + NForcelle * TempoTaglioUnit
            TempoForcUnit = 1
            If TestPrezzo = "Forcelle" Or TestPrezzo = "Misto" Then
                TempoForcelle = NForcelle * TempoForcUnit
            Else
                TempoForcelle = 0
            End If
            TempoSaldUnit = 1
            ' For "Diritti", every tube beyond ARI.NC needs a weld, so 80 tubes and ARI.NC 20 give
            ' 60. For "Forcelle" and "Misto" the Forcelle are subtracted as well: 80 − 20 − 40 =
            ' 20.
            If TestPrezzo = "Diritti" Then
                NTubiSald = TotTubi - ARI.NC
            ElseIf TestPrezzo = "Forcelle" Then
                NTubiSald = ARI.NR * ARI.NT - ARI.NC - NForcelle
            ElseIf TestPrezzo = "Misto" Then
                NTubiSald = ARI.NR * ARI.NT - ARI.NC - NForcelle
            End If
            TempoSaldTubi = NTubiSald * TempoSaldUnit
            'tempo di impilaggio delle alette
            AlettePerGruppo = 12
            If ARI.FinCod.MATER = 1 Then
                Appoggio1 = 0.54
            ElseIf ARI.FinCod.MATER = 2 Then
                Appoggio1 = 0.54
            ElseIf ARI.FinCod.MATER = 3 Then
                Appoggio1 = 0.54
            ElseIf ARI.FinCod.MATER = 4 Then
                Appoggio1 = 0.54
            ElseIf ARI.FinCod.MATER = 6 Then
                Appoggio1 = 1.08
                AlettePerGruppo = 6
            ElseIf ARI.FinCod.MATER = 8 Then
                Appoggio1 = 1.08
                AlettePerGruppo = 6
            ElseIf ARI.FinCod.MATER = 9 Then
                Appoggio1 = 1.08
                AlettePerGruppo = 6
            Else
                NGruppiAlette = 0
                TempoAlette = 0
                Pallino = 0
                publicPrezzi.ErrPrezzo = "Si"
            End If
            If SpessoreAletta = 0 Then
                NGruppiAlette = 0
                TempoAlette = 0
                Pallino = 0
            Else
                If ARI.NR < 1 Then
                    NRanghi = 1
                Else
                    NRanghi = CInt(ARI.NR)
                End If
                NGruppiAlette = ARI.IA / ARI.PA * ARI.NT * NRanghi / AlettePerGruppo
                If ARI.Geometria = 10 Then
                    NGruppiAlette = (NGruppiAlette / 1)
                End If
                TempoAlette = NGruppiAlette * Appoggio1 / 100
                Pallino = NGruppiAlette / TempoAlette
            End If
            'tempo di costruzione del telaio
            Perimetro = ARI.NT * PassoOrizLamelle * 2 + ARI.IA * 2
            If Perimetro <= 5000 Then
                If ARI.NR < 4 Then
                    ValBase = 14
                    Fattore = 0.0016
                ElseIf ARI.NR >= 4 And ARI.NR <= 8 Then
                    ValBase = 16
                    Fattore = 0.0018
                ElseIf ARI.NR > 8 Then
                    ValBase = 18
                    Fattore = 0.0021
                End If
            ElseIf Perimetro > 5000 Then
                If ARI.NR < 4 Then
                    ValBase = 16
                    Fattore = 0.0024
                ElseIf ARI.NR >= 4 And ARI.NR <= 8 Then
                    ValBase = 18
                    Fattore = 0.0027
                ElseIf ARI.NR > 8 Then
                    ValBase = 22
                    Fattore = 0.0031
                End If
            End If
            ValCalc = Perimetro * Fattore
            TempoTelaio = ValCalc + ValBase
            'tempo di foratura e saldatura collarini sui collettori
            If publicPrezzi.DiamInch = "1/2   " Then
                ValBase = 6.5
                Fattore = 1
            ElseIf publicPrezzi.DiamInch = "3/4   " Then
                ValBase = 12
                Fattore = 0.84
            ElseIf publicPrezzi.DiamInch = "1     " Then
                ValBase = 13
                Fattore = 0.84
            ElseIf publicPrezzi.DiamInch = "1 1/4 " Then
                ValBase = 14
                Fattore = 0.84
            ElseIf publicPrezzi.DiamInch = "1 1/2 " Then
                ValBase = 15
                Fattore = 0.84
            ElseIf publicPrezzi.DiamInch = "2     " Then
                ValBase = 16
                Fattore = 0.84
            ElseIf publicPrezzi.DiamInch = "2 1/2 " Then
                ValBase = 18
                Fattore = 0.84
            ElseIf publicPrezzi.DiamInch = "3     " Then
                ValBase = 20
                Fattore = 0.84
            ElseIf publicPrezzi.DiamInch = "4     " Then
                ValBase = 23
                Fattore = 0.84
            ElseIf publicPrezzi.DiamInch = "5     " Then
                ValBase = 43
                Fattore = 0.84
            ElseIf publicPrezzi.DiamInch = "6     " Then
                ValBase = 58
                Fattore = 0.84
            Else
                ValBase = 0
                Fattore = 0
            End If
            ValCalc = NCircuiti * Fattore
            Collarini = (ValCalc + ValBase) * publicPrezzi.NCol
            If publicPrezzi.DiamInch = "6     " Then
                TempoDado = 1.5
                TempoDadi = ARI.NC * 2 * TempoDado
                Collarini = Collarini + TempoDadi
            End If
            'tempo degli attacchi dei collettori
            If publicPrezzi.DiamInch = "1/2   " Then
                TempoAttacco = 1.5
            ElseIf publicPrezzi.DiamInch = "3/4   " Then
                TempoAttacco = 1.8
            ElseIf publicPrezzi.DiamInch = "1     " Then
                TempoAttacco = 2.1
            ElseIf publicPrezzi.DiamInch = "1 1/4 " Then
                TempoAttacco = 2.3
            ElseIf publicPrezzi.DiamInch = "1 1/2 " Then
                TempoAttacco = 2.5
            ElseIf publicPrezzi.DiamInch = "2     " Then
                TempoAttacco = 2.8
            ElseIf publicPrezzi.DiamInch = "2 1/2 " Then
                TempoAttacco = 5.1
            ElseIf publicPrezzi.DiamInch = "3     " Then
                TempoAttacco = 6.1
            ElseIf publicPrezzi.DiamInch = "4     " Then
                TempoAttacco = 7.1
            ElseIf publicPrezzi.DiamInch = "5     " Then
                TempoAttacco = 25
            ElseIf publicPrezzi.DiamInch = "6     " Then
                TempoAttacco = 35
            Else
                TempoAttacco = 0
            End If
            TempoAttacchi = TempoAttacco * publicPrezzi.NCol
            If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                TempoAttacchi = 0
            End If
            If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                TempoTappi = 0
            End If
            ' For "ED" and "CO", TipoAtt becomes "A saldare" and each collector gets 2 + 0.053 ×
            ' DiamCol; for example, DiamCol 42 gives about 4.23. With NCol 0 the total is 0.
            If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                publicPrezzi.TipoAtt = "A saldare"
                ValBase = 2    'tempo dei fondelli
                Fattore = 0.053
                ValCalc = publicPrezzi.DiamCol * Fattore
                TempoFondelli = (ValBase + ValCalc) * publicPrezzi.NCol
            Else
                TempoFondelli = 0
            End If
            'tempo dei fazzoletti
            TempoFazzUnit = 3
            If ARI.Geometria = 10 Then
                TempoFazzoletti = 0
                If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                    TempoFazzoletti = ARI.NC * 2 * TempoFazzUnit
                    CostCar = "SI"
                ElseIf ARI.TubMat = 5 Then
                    If ARI.NR < 3 And ARI.NC = ARI.NR * ARI.NT Then
                        CostCar = "NO"
                        TempoFazzoletti = 0
                    ElseIf ARI.NC > ARI.NT * 2 Then
                        TempoFazzoletti = 0
                        CostCar = ""
                        ARI.Prezzo = 0
                        publicPrezzi.ErrPrezzo = "Si"
                    ElseIf ARI.NR = 4 And ARI.NC = ARI.NT * 2 Then
                        CostCar = "NO"
                        TempoFazzoletti = 0
                    ElseIf ARI.NC > ARI.NT * 1.2 And ARI.NC < ARI.NT * 2.05 Then
                        TempoFazzoletti = ARI.NC * 2 * TempoFazzUnit
                        CostCar = "SI"
                    ElseIf ARI.NC <= ARI.NT * 1.2 Then
                        CostCar = "NO"
                        TempoFazzoletti = 0
                    End If

                End If
            ElseIf ARI.Geometria = 1 Then
                TempoFazzoletti = 0
                If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                    TempoFazzoletti = ARI.NC * 2 * TempoFazzUnit
                    CostCar = "SI"
                ElseIf ARI.TubMat = 5 Then
                    If ARI.NR < 3 And ARI.NC = ARI.NR * ARI.NT Then
                        CostCar = "NO"
                        TempoFazzoletti = 0
                    ElseIf ARI.NC <= ARI.NT * 2.05 Then
                        CostCar = "NO"
                        TempoFazzoletti = 0
                    ElseIf ARI.NC > ARI.NT * 2 Then
                        TempoFazzoletti = 0
                        CostCar = ""
                        ARI.Prezzo = 0
                        publicPrezzi.ErrPrezzo = "Si"
                    End If
                End If
            End If
            'tempo di saldatura dei distributori
            If Trim(ARI.FunctionString) = "ED" Then
                If ARI.NC / ARI.NCGas = 1 Then
                    TempoDistrib = 0
                Else
                    NDistrib = ARI.NCGas
                    ValFisso = 10
                    Fattore = 0.83
                    TempoCapUnit = 3
                    TempoCapill = NCircuiti * TempoCapUnit
                    ValCalc = NCircuiti * Fattore
                    TempoDistrib = (ValFisso + TempoCapill + ValCalc) * NDistrib
                End If
            Else
                TempoDistrib = 0
            End If
            'tempo di pressaggio del pacco
            Appoggio1 = 8
            Appoggio2 = 30
            Appoggio3 = 90
            TempoPassMin = 6
            TempoPassMax = 8
            TempoPassFisso = 6
            Efficienza = 0.65
            If ARI.NR <= 6 Then
                Indice = 1
            ElseIf ARI.NR <= 12 Then
                Indice = 2
            ElseIf ARI.NR <= 18 Then
                Indice = 3
            ElseIf ARI.NR <= 24 Then
                Indice = 4
            ElseIf ARI.NR <= 30 Then
                Indice = 5
            Else
                ' Beyond 30, Int of ARI.NR / 6 + 0.99 rounds up; for example, 31 gives Int(6.16) =
                ' 6.
                Indice = CInt(Int(ARI.NR / 6 + 0.99))
            End If
            If ARI.NT <= 20 Then
                Indice = Indice * 1
            ElseIf ARI.NT > 20 And ARI.NT <= 40 Then
                Indice = Indice * 2
            ElseIf ARI.NT > 40 Then
                Indice = Indice * 3
            End If
            NPassForcelle = Indice * (NTraversini + 1)
            If ARI.IA <= 3000 Then
                PendenzaA = (Appoggio2 - Appoggio1) / 3000
            Else
                PendenzaA = (Appoggio3 - Appoggio2) / 3000
            End If
            PendenzaB = (TempoPassMax - TempoPassMin) / 6000
            If ARI.IA <= 3000 Then
                TempoUnit = Appoggio1 + ARI.IA * PendenzaA
            Else
                TempoUnit = Appoggio2 + (ARI.IA - 3000) * PendenzaA
            End If
            TempoPassaggi = (TempoPassMin + ARI.IA * PendenzaB) * NPassForcelle
            TempoFissoPass = TempoPassFisso * NPassForcelle
            TempoPressaggio = (TempoUnit + TempoPassaggi + TempoFissoPass) / Efficienza
            ' With no fins there is nothing to press.
            If SpessoreAletta = 0 Then
                TempoPressaggio = 0
            End If
            'tempo di inserimento dei tubi
            Appoggio1 = 0.2
            Appoggio2 = 0.7
            Appoggio3 = 2.2
            Efficienza = 0.65
            If ARI.IA <= 3000 Then
                PendenzaA = (Appoggio2 - Appoggio1) / 3000
            Else
                PendenzaA = (Appoggio3 - Appoggio2) / 3000
            End If
            If ARI.IA <= 3000 Then
                TempoUnit = Appoggio1 + ARI.IA * PendenzaA
            Else
                TempoUnit = Appoggio2 + (ARI.IA - 3000) * PendenzaA
            End If
            If TestPrezzo = "Diritti" Then
                TempoInserimento = NTubiDiritti * TempoUnit / Efficienza
                Indice = CInt(NTubiDiritti)
            ElseIf TestPrezzo = "Forcelle" Then
                TempoInserimento = NForcelle * TempoUnit * 1.5 / Efficienza
                Indice = CInt(NForcelle)
            ElseIf TestPrezzo = "Misto" Then
                TempoInserimento = NTubiDiritti * TempoUnit / Efficienza
                TempoInserimento = NForcelle * TempoUnit * 1.5 / Efficienza + TempoInserimento
                Indice = CInt(NTubiDiritti + NForcelle)
            End If
            TempoPerTubo = TempoInserimento / Indice
            ' Each counted element costs 0.2. "Diritti" counts two per tube, or one when TotTubi
            ' equals ARI.NC. "Forcelle" counts one per position, and "Misto" two per straight tube
            ' and two per Forcella.
            RapportoLavTD = 0.2
            If TestPrezzo = "Diritti" Then
                If TotTubi = ARI.NC Then
                    NElementiLav = TotTubi
                Else
                    NElementiLav = TotTubi * 2
                End If
            ElseIf TestPrezzo = "Forcelle" Then
                NElementiLav = ARI.NR * ARI.NT
            ElseIf TestPrezzo = "Misto" Then
                NElementiLav = NTubiDiritti * 2 + NForcelle * 2
            End If
            TempoLavTD = NElementiLav * RapportoLavTD
            'tempo di espansione dei tubi
            If SpessoreAletta = 0 Then
                TempoEspansione = 0
                TempoPerCurva = 0
            Else
                Appoggio1 = 0.1
                Appoggio2 = 0.7
                Appoggio3 = 1
                Efficienza = 0.65
                Pendenza = (Appoggio2 - Appoggio1) / 6000
                TempoUnit = Appoggio1 + ARI.IA * Pendenza
                If TestPrezzo = "Diritti" Then
                    NCurveEsp = NTubiDiritti / 2
                ElseIf TestPrezzo = "Forcelle" Then
                    NCurveEsp = NForcelle
                ElseIf TestPrezzo = "Misto" Then
                    NCurveEsp = NTubiDiritti / 2 + NForcelle
                End If
                TempoEspansione = NCurveEsp * (TempoUnit + Appoggio3) / Efficienza
                TempoPerCurva = TempoEspansione / NCurveEsp
                If ARI.PA < 0.1 Then
                    TempoEspansione = 0
                End If
                If FlagDeflettori = 1 Then
                    TempoEspansione = 0
                End If
            End If
            ' Outlet handling costs 0.4 each, but only when CostCar is "NO". The count is ARI.NC,
            ' or twice it unless TotTubi equals ARI.NC. With any other CostCar, NTubiAlt stays 0.
            CoeffLogistico = 0.4
            If SpessoreAletta = 0 Then
                TempoUscite = 0
                NTubiAlt = 0
                CoeffLogistico = 0
            Else
                If CostCar = "NO" Then
                    If TotTubi = ARI.NC Then
                        NTubiAlt = ARI.NC
                    Else
                        NTubiAlt = ARI.NC * 2
                    End If
                End If
                TempoUscite = NTubiAlt * CoeffLogistico
            End If
            ' 10 plus 0.05 per counted end. "Diritti" counts two per tube, "Forcelle" one per
            ' position, and "Misto" two per straight tube plus one per Forcella.
            ValFisso = 10
            Fattore = 0.05
            If SpessoreAletta = 0 Then
                TempoCurve = 0
                NEstremita = 0
            Else
                If TestPrezzo = "Diritti" Then
                    NEstremita = TotTubi * 2
                ElseIf TestPrezzo = "Forcelle" Then
                    NEstremita = ARI.NR * ARI.NT
                ElseIf TestPrezzo = "Misto" Then
                    NEstremita = NTubiDiritti * 2 + NForcelle
                End If
                TempoCurve = NEstremita * Fattore + ValFisso
            End If
            ' publicPrezzi.TEMPOPUL is added to department 10. It is zeroed here for other
            ' functions and left to PrezziBattCu.PuliziaTubiFreon for "ED" and "CO".
            If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                PrezziBattCu.PuliziaTubiFreon(ARI)
            Else
                publicPrezzi.TEMPOPUL = 0
            End If
            'tempo di saldatura delle curve
            TempoSaldCurva = 7
            If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                If ARI.TubThick = 0.6F Then
                    TempoSaldCurva = 9.5
                End If
            End If
            TempoSaldCurve = NTubiSald * TempoSaldCurva
            If ARI.NC = TotTubi Then
                TempoSaldCurve = 0
            End If
            'tempo di saldatura dei tubi sui collettori
            Fattore = 0.019
            ValFisso = 3
            TempoColl = ValFisso - NCircuiti * Fattore
            If TempoColl < 1 Then
                TempoColl = 1
            End If
            TempoSaldColl = TempoColl * NCircuiti * publicPrezzi.NCol
            TempoProfUnit = 3
            TempoProfili = TempoProfUnit * NCircuiti * publicPrezzi.NCol
            If publicPrezzi.DiamCol = 0 Then
                TempoProfili = 0
            End If
            'tempo di saldatura dei capillari
            If Trim(ARI.FunctionString) = "ED" Then
                Fattore = 0.1
                ValFisso = 5
                TempoSaldCapill = (ValFisso + NCircuiti * Fattore) * NCircuiti * NDistrib
            Else
                TempoSaldCapill = 0
            End If
            If Trim(ARI.FunctionString) = "ED" Then
                If ARI.NC / ARI.NCGas = 1 Then
                    TempoSaldCapill = 0
                Else
                    TempoCapDistrUnit = 7
                    TempoCapillDistrib = NCircuiti * TempoCapDistrUnit * NDistrib
                End If
            Else
                TempoSaldCapill = 0
                TempoCapillDistrib = 0
            End If
            'tempo di passivazione per inox
            If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                ValFisso = 10
                Fattore = 0.12
                TempoPassivaz = ARI.NR * ARI.NT * Fattore + ValFisso
            Else
                TempoPassivaz = 0
            End If
            'tempo di collaudo
            BaseMin = 1
            BaseMax = 8
            FattMin = 0.153
            FattMax = 0.063
            FattMed = 0.081
            FattPasso = 10 - ARI.PA
            If ARI.PA < 0.1 Then
                FattPasso = 5
            End If
            If FattPasso < 5 Then
                FattPasso = 5
            End If
            VolumePacco = ARI.IA * ARI.NT * PassoOrizLamelle / 1000000 * ARI.NR * FattPasso
            If ARI.Geometria = 10 Then
                TempoCollaudo = BaseMax + VolumePacco * FattMax
            ElseIf ARI.Geometria = 1 Then
                TempoCollaudo = BaseMax + VolumePacco * FattMax
            End If
            If VolumePacco <= 100 Then
                TempoCollaudo = BaseMin + VolumePacco * FattMin
            End If
            ' 1.8, plus 0.053 per ARI.NR × ARI.NT, plus the test time, all divided by department
            ' 8's factor. "ED" and "CO" then add 10 per ARI.NCGas outside that division.
            ValBase = 1.8
            Fattore = 0.053
            NTubiTot = ARI.NR * ARI.NT
            ValCalc = NTubiTot * Fattore
            TempoFinale = (ValCalc + ValBase + TempoCollaudo) / EffReparto8
            If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
                TempoFinale += 10 * ARI.NCGas
            End If
            'tempo di verniciatura
            ValBase = 1
            Fattore = 1.71
            ValCalc = (ARI.NT * PassoOrizLamelle + ARI.IA) * 2 / 1000 * Fattore
            TempoVernic = ValCalc + ValBase
            If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                TempoVernic = 0
            End If
            TempoImballo = 0
            ' ExtraFlangeTot, ExtraPesoFlange and ExtraProtection are read from publicPrezzi only
            ' after this call, so it must stay ahead of the lines that add them. The flange extras
            ' enter cost and both weights only on this path.
            ProtezioneSuperfic.Protezioni(ARI)
            TotCosto += publicPrezzi.ExtraFlangeTot
            publicPrezzi.PesoEffBatt += publicPrezzi.ExtraPesoFlange
            TotPeso += publicPrezzi.ExtraPesoFlange
            ARI.CoilWeight = TotPeso
            ' Any exact, untrimmed ARI.CatPed value from "Cat. 1" to "Cat. 4" raises the flag and
            ' clears publicPrezzi.ExtraPED. The second checkpoint below then zeroes the price.
            If ARI.CatPed = "Cat. 1" Or ARI.CatPed = "Cat. 2" Or ARI.CatPed = "Cat. 3" Or ARI.CatPed = "Cat. 4" Then
                publicPrezzi.ErrPrezzo = "Si"
                publicPrezzi.ExtraPED = 0
            End If
            'tempi dei reparti
            TempoReparto1 = TempoAlette / EffReparto1
            TempoReparto3 = TempoTelaio / EffReparto3
            TempoReparto6 = (Collarini + TempoAttacchi + publicPrezzi.TEMPOSALDFLA + TempoFlangeExtra + TempoTappi + TempoFondelli) / EffReparto6
            TempoReparto10 = (TempoTaglio + TempoForcelle + TempoSaldTubi + TempoPressaggio + TempoInserimento + TempoEspansione + TempoLavTD + TempoUscite + TempoCurve + publicPrezzi.TEMPOPUL) / EffReparto10
            TempoReparto11 = (TempoVarie + TempoSaldCurve + TempoFazzoletti + TempoSaldColl + TempoProfili + TempoDistrib + TempoSaldCapill + TempoCapillDistrib + TempoPassivaz + TempoFinale) / EffReparto11
            TempoReparto9 = TempoVernic / EffReparto9
            TempoTot = TempoReparto1 + TempoReparto2 + TempoReparto3 + TempoReparto6 + TempoReparto10 + TempoReparto11 + TempoReparto8 + TempoReparto9
            ' Total time is divided by 60 and multiplied by publicPrezzi.CostoOrario; for example,
            ' 600 gives 10 × CostoOrario. TotCostiBattCalc is that labour cost plus the material
            ' cost.
            CostoManodOpera = TempoTot / 60 * publicPrezzi.CostoOrario
            publicPrezzi.TotCostiBattCalc = TotCosto + CostoManodOpera
            ' Second checkpoint. It catches flags raised by the layout choice, the CostCar rules
            ' or the ARI.CatPed test.
            If publicPrezzi.ErrPrezzo = "Si" Then
                TotPeso = 0
                publicPrezzi.PesoEffBatt = 0
                ARI.CoilWeight = TotPeso
                TotCosto = 0
                publicPrezzi.TotCostiBattCalc = 0
                CostoManodOpera = 0
                TotCostoExtra = 0
                ARI.Prezzo = 0
            Else
                ' Only client "3STC" gets the ARI.Dati.CoeffPrezzo percentage, which lowers the
                ' divisor. For example, CoeffInox 0.6 with 10 gives 0.54, so a cost of 1000
                ' becomes about 1851.85. Code 5 uses CoeffFe, and codes 7 and 8 use CoeffInox.
                If RTrim(ARI.REGISTRATION.Cliente) = "3STC" Then
                    publicPrezzi.PMultiplier = CSng(AirUt2.DecP(ARI.Dati.CoeffPrezzo))
                Else
                    publicPrezzi.PMultiplier = 0
                End If
                If ARI.TubMat = 5 Then
                    CoeffVendita = (publicPrezzi.CoeffFe * (1 - (publicPrezzi.PMultiplier / 100)))
                ElseIf ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                    CoeffVendita = (publicPrezzi.CoeffInox * (1 - (publicPrezzi.PMultiplier / 100)))
                End If
                ARI.Prezzo = publicPrezzi.TotCostiBattCalc / CoeffVendita
                ' ARI.ExtraPED is added as ExtraPED / CoeffPED. A zero CoeffPED drops the extra
                ' and, for any client except "3STC", fails the price. ExtraProtection adds
                ' ExtraProtection / CoeffTratSuperficiale + TraspVernEuroCad, and a zero
                ' coefficient fails the price for every client.
                If ARI.ExtraPED > 0 Then
                    If publicPrezzi.CoeffPED = 0 Then
                        ARI.ExtraPED = 0
                        If RTrim(ARI.REGISTRATION.Cliente) <> "3STC" Then
                            publicPrezzi.ErrPrezzo = "Si"
                            ARI.Prezzo = 0
                        End If
                    Else
                        ARI.Prezzo = ARI.Prezzo + ARI.ExtraPED / publicPrezzi.CoeffPED
                    End If
                End If
                If publicPrezzi.ExtraProtection > 0 Then
                    If publicPrezzi.CoeffTratSuperficiale = 0 Then
                        publicPrezzi.ExtraProtection = 0
                        publicPrezzi.ErrPrezzo = "Si"
                        ARI.Prezzo = 0
                    Else
                        ARI.Prezzo = ARI.Prezzo + (publicPrezzi.ExtraProtection / publicPrezzi.CoeffTratSuperficiale + publicPrezzi.TraspVernEuroCad)
                    End If
                End If
                ' Always rounds up to the next whole unit, even when the figure is already
                ' whole: 1587.3 gives 1588 and 1500 gives 1501. A price zeroed by an error above
                ' stays zero, and the weights are zeroed as well.
                If publicPrezzi.ErrPrezzo = "Si" Then
                    publicPrezzi.PesoEffBatt = 0
                    ARI.CoilWeight = 0
                Else
                    ARI.Prezzo = Int(ARI.Prezzo) + 1
                End If
                ' Users other than "3STC" get a zero price and weight whenever ARI.NCGas is above
                ' 1. This happens after rounding and without setting ErrPrezzo.
                If RTrim(ARI.REGISTRATION.User) = "3STC" Then
                Else
                    If ARI.NCGas > 1 Then
                        ARI.Prezzo = 0
                        ARI.CoilWeight = 0
                    End If
                End If
                ' Codes 7 and 8 get code 083 and the finish message unless ExtraProtection is
                ' positive and InDataProtection is 4. This message leaves ARI.Prezzo unchanged.
                If ARI.TubMat = 7 Or ARI.TubMat = 8 Then
                    If publicPrezzi.ExtraProtection > 0 And publicPrezzi.InDataProtection = 4 Then
                    Else
                        ARI.ErCode = "083"
                        ARI.ErMesg = "Finish: with a stainless steel paint - no pickling and passivation welds "
                    End If
                End If
            End If
        End If
    End Sub


End Class
