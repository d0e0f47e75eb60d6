' Computes a price and a weight for the configuration held in ARI. It weighs each material part
' (tubes, bends, collectors, fins, distributors, capillaries, frame sheet and small fittings) and
' multiplies each weight by a unit price from publicPrezzi. It then adds labour minutes costed
' with publicPrezzi.CostoOrario and turns the totals into ARI.Prezzo and ARI.CoilWeight.
' PrezzoBattCu drives the whole path: it calls publicPrezzi.LetturaCod before any unit price is
' read, calls PuliziaTubiFreon for the ED and CO functions, and calls
' ProtezioneSuperfic.Protezioni before the extra flange cost and weight are added. Shared state
' passes through publicPrezzi fields, above all ErrPrezzo ("Si" or "No"), which many checks set
' without leaving and which later gates turn into a zero price.
Option Strict Off
''' <summary>
''' Holds only shared methods and keeps no instance state; everything they share goes through ARI
''' and publicPrezzi.
''' </summary>
Public Class PrezziBattCu
   ''' <summary>
   ''' Reads ARI and writes ARI.Prezzo, ARI.CoilWeight, ARI.MatColl, ARI.MatFrame and, in one
   ''' copper-fin case, ARI.ErCode and ARI.ErMesg; ByRef lets the caller see these writes. A zero
   ''' ARI.Prezzo means no price. It is also zero in some cases where ErrPrezzo stays "No", such as
   ''' a blank ARI.OutConnection or too many ARI.NCGas.
   ''' </summary>
   Public Shared Sub PrezzoBattCu(ByRef ARI As AriType.Aridata)
      '-----------------------------------------------------------------------------------------------
      'VARIABILI LOCALI
      '-----------------------------------------------------------------------------------------------

      '===COSTI MATERIALI===
      '---tubi scambio---
      Dim Tubo As Single
      Dim TTubiScambio As Single
      Dim PrezzoTubiFin As Single
      Dim StagnatTubi As Single
      Dim PesoTubiNO As Single
      Dim NRigheF As Single
      Dim NRighe As Single
      Dim AG As Single
      Dim Cx As Single
      Dim CMat As Single
      Dim HFin As Single
      Dim SpessoreCorrugato As Single
      Dim altezzacorrugato As Single
      '---curve---
      Dim sfCu As Single
      Dim PrezzoCurve As Single
      Dim CurveBat As Single
      Dim CurveCosto As Single
      '---posizionamento collettori---
      Dim ColleSpes As Single
      Dim QColle As Single
      Dim Cosll As Single
      Dim PosiCollett As Single
      '---alette---
      Dim spess_lamiera_fla As Single
      Dim Alette As Single
      Dim AA As Single
      Dim Pval As Single
      Dim CostoAlette As Single
      Dim T6 As Single
      Dim Pvalf As Single
      Dim TTAlette As Single
      Dim Caly As Single
      Dim AlettaF As Single
      Dim N12 As Integer
      '---collettori---
      Dim iDiam As Integer
      Dim CostoColl As Single
      Dim PesoCollett As Single
      Dim Mano_coll As Single
      '--Bocche collettori
      Dim CostoBocc As Single
      Dim Ottone As Single
      '---distributori---
      Dim NumDist As Integer
      Dim CostoDistrib As Single
      Dim PrezzoDistributori As Single
      Dim Lungcapill As Single
      Dim PesoCapillCu As Single
      Dim PrezzoCapillCu As Single
      '---telaio---
      Dim CostolamieraGalFe As Single
      Dim SpessoreFlange As Single
      Dim SpessLamTel As Single
      Dim SpessoreLam As Single
      Dim HCoil As Single
      Dim lava As Single
      Dim lari As Single
      Dim ALza As Single
      Dim ProfondFla As Single
      Dim ProfondTub As Single
      Dim ProfondPan As Single
      Dim PesoFlangia As Single
      Dim PesoLamTub As Single
      Dim PesoLamPan As Single
      Dim PesoLamTelaio As Single
      Dim CostoLamieraFE As Single
      '---attacchi---
      Dim PrezzoAttaccoG As Single
      Dim PesoAttaccoG As Single
      Dim PesoAttaccoGFinale As Single
      Dim PrezzoAttaccoE As Single
      Dim PrezzoAttaccoL As Single
      Dim PesoAttaccoL As Single
      Dim PesoAttaccoLFinale As Single
      Dim PrezzoAttaccoC As Single
      '---totali---
      Dim PesoCoil As Single
      Dim TotalCostBat As Single
      Dim CostoManodopBatt As Single
      Dim Costotot As Single
      Dim SetExtraFlange As Single
      Dim CostoVenditaEuro As Single
      Dim Prez_EquivDpHc32 As Single
      Dim CoeffCor As Single
      Dim F39 As Single

      '===COSTI LAVORAZIONI===
      Dim Rend1 As Single, Rend2 As Single, Rend3 As Single, Rend4 As Single, Rend5 As Single, Rend6 As Single
      Dim Rend7 As Single, Rend8 As Single, Rend9 As Single, Rend10 As Single, Rend11 As Single
      Dim BA As Single, AB As Single, Ilar As Single, BB As Single, LungLD As Single, BC As Single, AC As Single
      Dim NS As Single, TTubiGrezziEq As Single, Alzi As Single
      Dim BG As Single, F254 As Single, F35 As Single, F36 As Single, F38 As Single, F82 As Single
      Dim OreMont As Single, N43 As Single, XX As Single, NColl As Single, Cont As Single
      Dim L5FsaldaturaFilettD As Single
      Dim L5FsaldaturaFilettFe As String
      Dim OreMancolla As Single, OreMancolla2 As Single
      Dim FPresello As Single, PrezzoPresello As Single
      Dim TubiaAttaccoAttrezz As Single, S6 As Single
      Dim OREADATTORE As Single, OREATTACCHI As Single, X2Attrezzaggio As Single
      Dim NumAtt As Integer, ParteFissa As Single, FattAtt As Single, PrezzoAtt As Single
      Dim NColonnine As Integer, BF As Single, Nperni As Single, TempoPerno As Single, TTBulloni As Single
      Dim J6Min As Single, J6Base As Single, AL As Single, AM As Single, AN As Single, AQ7 As Single
      Dim F42 As Double
      Dim J6 As Single, PerditaTubiCoppaH2O As Single
      Dim ParteFissOreBase As Single, PrezzoAttacI As Single
      Dim M4 As Single, OreTappeFat As Single, TempoTaglio_manicotto As Single
      Dim OreSaldInterne As Single
      Dim OreCarr As Single, OreMontFin As Single, OREMONTAGGIO As Single, OreMontaggio2 As Single
      Dim OREATTREZZ As Single, OreCollegamento As Single, OREATTTGAS As Single
      Dim TempoColle As Single, TempoColle2 As Single
      Dim FattSconto As Single, F255 As Single

      '---------------------------------------------------------------
      TTubiScambio = 0
      StagnatTubi = 0
      CurveCosto = 0
      PrezzoTubiFin = 0
      PosiCollett = 0
      CostoAlette = 0
      TTAlette = 0
      AlettaF = 0
      Mano_coll = 0
      CostoBocc = 0
      Ottone = 0
      OREADATTORE = 0
      PrezzoDistributori = 0
      publicPrezzi.TotCostoFlange = 0
      publicPrezzi.TotCostoControFlangeange = 0
      PrezzoAttaccoE = 0
      PrezzoAttaccoC = 0
      CostoLamieraFE = 0
      SetExtraFlange = 0
      publicPrezzi.TotPesoFlange = 0
      publicPrezzi.TotPesoControFlange = 0
      publicPrezzi.TotPesoSetBulloni = 0
      publicPrezzi.ExtraPesoFlange = 0
      PesoCoil = 0
      publicPrezzi.PesoEffBatt = 0
      TotalCostBat = 0
      Costotot = 0
      CostoManodopBatt = 0
      publicPrezzi.TotCostiBattCalc = 0
      publicPrezzi.ErrPrezzo = "No"
      NRigheF = 0
      CostoVenditaEuro = 0
      ARI.Prezzo = 0
      Prez_EquivDpHc32 = 0

      ' Keep this call ahead of the first read of a publicPrezzi price, scrap percentage or
      ' coefficient below.
      Call publicPrezzi.LetturaCod(ARI)

      ' A non-zero ARI.CircNotPossib ends pricing with an error for every registration user except
      ' one specific user name, which goes on to the normal calculation.
      If ARI.CircNotPossib <> 0 Then
         If Trim(ARI.REGISTRATION.User) <> "CALVATRA" Then
            publicPrezzi.ErrPrezzo = "Si"
            ARI.Prezzo = 0
            Exit Sub
         End If
      End If

      ' The geometry code sets three dimensions used throughout. SpessoreCorrugato multiplies
      ' ARI.NT in every length and frame formula and sets the bend length, altezzacorrugato enters
      ' the fin weight, and HFin is the diameter term of the tube weight factor Cx. Any code other
      ' than 10, 1, 2 or 3 exits at once with an error.
      If ARI.Geometria = 10 Then                '0.4*0.5
         SpessoreCorrugato = 40
         altezzacorrugato = 34.64
         HFin = 16.5
      ElseIf ARI.Geometria = 1 Then               '0.6*0.5
         SpessoreCorrugato = 60
         altezzacorrugato = 30
         HFin = 16.5
      ElseIf ARI.Geometria = 2 Then               '0.3*0.3 lineare
         SpessoreCorrugato = 30
         altezzacorrugato = 30
         HFin = 16.5
      ElseIf ARI.Geometria = 3 Then            '0.3*0.3 sfalsata
         SpessoreCorrugato = 30
         altezzacorrugato = 25.98
         HFin = 12.7
      Else
         Tubo = 0
         publicPrezzi.ErrPrezzo = "Si"
         ARI.Prezzo = 0
         Exit Sub
      End If

      'ERRORI VARI
      If ARI.TubMat = 1 Or ARI.TubMat = 2 Then
         CMat = 9
         If (ARI.Geometria = 1 Or ARI.Geometria = 2 Or ARI.Geometria = 10) Then
            If ARI.TubThick = 0.4F Then
               Tubo = publicPrezzi.Tubo58x04Cu
            ElseIf ARI.TubThick = 0.5F Then
               Tubo = publicPrezzi.Tubo58x05Cu
            ElseIf ARI.TubThick = 0.7F Then
               Tubo = publicPrezzi.Tubo58x07Cu
            ElseIf ARI.TubThick = 1 Then
               Tubo = publicPrezzi.Tubo58x10Cu
            Else
               Tubo = 0
               publicPrezzi.ErrPrezzo = "Si"
               ARI.Prezzo = 0
               Exit Sub
            End If
         ElseIf ARI.Geometria = 3 Then
            If ARI.TubThick = 0.35F Then
               Tubo = publicPrezzi.Tubo12x035Cu
            ElseIf ARI.TubThick = 0.5F Then
               Tubo = publicPrezzi.Tubo12x050Cu
            ElseIf ARI.TubThick = 0.7F Then
               Tubo = publicPrezzi.Tubo12x070Cu
            Else
               Tubo = 0
               publicPrezzi.ErrPrezzo = "Si"
               ARI.Prezzo = 0
               Exit Sub
            End If
         End If
      Else
         Tubo = 0
         publicPrezzi.ErrPrezzo = "Si"
         ARI.Prezzo = 0
         Exit Sub
      End If

      ' Limits applied to every other user: ARI.NR at most 16; ARI.NT at most 42, 84, 63 or 84 for
      ' geometries 1, 2, 10 and 3; and ARI.IA at most 5600. Exceeding any of them exits with an
      ' error.
      If RTrim(ARI.REGISTRATION.User) <> "CALVATRA" Then 'This user is able to make special coils
         If ARI.NR > 16 Then
            publicPrezzi.ErrPrezzo = "Si"
            ARI.Prezzo = 0
            Exit Sub
         End If
         If ARI.Geometria = 1 Then                '0.6
            If ARI.NT > 42 Then
               publicPrezzi.ErrPrezzo = "Si"
               ARI.Prezzo = 0
               Exit Sub
            End If
         ElseIf ARI.Geometria = 2 Then            '0.3 lineare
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
         ElseIf ARI.Geometria = 3 Then         '0.3 sfalsata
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
      '---------------------------------------------
      If ARI.HalfRow Then
         NRigheF = ARI.RealTotNT 'nr file effettivo
      Else
         NRigheF = ARI.NR * ARI.NT
      End If
      ' AG gives each tube ARI.IA plus 50, plus 2 %, in metres. Cx is the factor that turns these
      ' metres into the kg noted on PesoTubiNO. Example: ARI.IA 1000 and NRigheF 24 give AG = 1050
      ' * 1.02 / 1000 * 24 = 25.704. Geometry 10 with a 0.4 wall gives Cx = 16.1 * 3.14 * 0.4 * 9
      ' / 1000 ≈ 0.182, so PesoTubiNO ≈ 4.68.
      AG = (ARI.IA + 50) * 1.02 / 1000 * NRigheF
      Cx = (HFin - ARI.TubThick) * 3.14 * ARI.TubThick * CMat / 1000
      PesoTubiNO = AG * Cx 'kg/bat
      ' SfridTubiFe is a percentage allowance, so 5 multiplies the tube cost by 1.05. A zero
      ' result, from a zero unit price, zero length or zero wall, ends pricing with an error.
      TTubiScambio = PesoTubiNO * Tubo * (1 + publicPrezzi.SfridTubiFe / 100)
      If TTubiScambio = 0 Then
         publicPrezzi.ErrPrezzo = "Si"
         ARI.Prezzo = 0 'ERR
         Exit Sub
      End If

      'stagnatura tubi
      If ARI.TubMat = 2 Then
         StagnatTubi = PesoTubiNO * publicPrezzi.StagnaTubi
      Else
         StagnatTubi = 0
      End If

      'CURVE
      If NRigheF = ARI.NC Then
         NRighe = 0
      Else
         NRighe = NRigheF - ARI.NC
      End If

      ' The bend wall sfCu and its unit price follow tube material, geometry and tube wall. For
      ' geometries 1 and 10, a 0.5 tube wall takes a 0.7 bend wall priced at Tubo58x10Cu. Unlisted
      ' walls exit with an error.
      If ARI.TubMat = 1 Or ARI.TubMat = 2 Then
         CMat = 9
         If (ARI.Geometria = 1 Or ARI.Geometria = 10) Then
            If ARI.TubThick = 0.4F Then
               sfCu = 0.5
               PrezzoCurve = publicPrezzi.Tubo58x04Cu
            ElseIf ARI.TubThick = 0.5F Then
               sfCu = 0.7
               PrezzoCurve = publicPrezzi.Tubo58x10Cu
            ElseIf ARI.TubThick = 0.7F Then
               sfCu = 1
               PrezzoCurve = publicPrezzi.Tubo58x10Cu
            ElseIf ARI.TubThick = 1 Then
               sfCu = 1
               PrezzoCurve = publicPrezzi.Tubo58x10Cu
            Else
               PrezzoCurve = 0
               sfCu = 0
               publicPrezzi.ErrPrezzo = "Si"
               ARI.Prezzo = 0 'ERR
               Exit Sub
            End If
         ElseIf ARI.Geometria = 2 Then      '0.3 lineare
            sfCu = 1
            PrezzoCurve = publicPrezzi.Tubo58x10Cu
         ElseIf ARI.Geometria = 3 Then
            If ARI.TubThick = 0.35F Then
               sfCu = 0.5
               PrezzoCurve = publicPrezzi.Tubo12x050Cu
            ElseIf ARI.TubThick = 0.5F Then
               sfCu = 0.7
               PrezzoCurve = publicPrezzi.Tubo12x070Cu
            ElseIf ARI.TubThick = 0.7F Then
               sfCu = 0.7
               PrezzoCurve = publicPrezzi.Tubo12x070Cu
            Else
               PrezzoCurve = 0
               publicPrezzi.ErrPrezzo = "Si"
               ARI.Prezzo = 0 'ERR
               Exit Sub
            End If
         End If
      Else
         sfCu = 0
         publicPrezzi.ErrPrezzo = "Si"
      End If

      ' Cx is recomputed with the bend wall. Each bend is half of 3.14 times SpessoreCorrugato
      ' plus 30 mm of straight: with 40 that is 62.8 + 30 = 92.8 mm, so 60 bends make 5.568 m
      ' times Cx.
      Cx = (HFin - sfCu) * 3.14 * sfCu * CMat / 1000
      CurveBat = (SpessoreCorrugato / 2 * 3.14 + 30) / 1000 * NRighe * Cx
      CurveCosto = CurveBat * PrezzoCurve 'euro / batt.

      'distributore
      If ARI.Geometria = 3 Then
         ColleSpes = 0.5
         QColle = publicPrezzi.Tubo12x050Cu
         If ARI.TubThick = 0.7F Then
            ColleSpes = 0.7
            QColle = publicPrezzi.Tubo12x070Cu
         End If
      Else
         ColleSpes = 0.7
         QColle = publicPrezzi.Tubo58x10Cu
         If ARI.TubThick = 1 Then
            ColleSpes = 1
            QColle = publicPrezzi.Tubo58x10Cu
         End If
      End If
      AG = 0.08 * ARI.NC * 2  'm
      Cx = (HFin - ColleSpes) * 3.14 * ColleSpes * CMat / 1000
      Cosll = AG * Cx
      PosiCollett = Cosll * QColle 'euro
      ' The fin thickness comes from ARI.YF, and CMat now switches to the fin material factor.
      ' Unlisted thicknesses set ErrPrezzo without leaving, so pricing continues to the first
      ' error gate after the material total.
      spess_lamiera_fla = ARI.YF
      If ARI.FinCod.MATER = 1 Then
         CMat = 2.7
         If ARI.Geometria = 3 Then
            ' For geometry 3, a thickness of 0.115 is rewritten as 0.12 so that the next test
            ' prices it.
            If spess_lamiera_fla = 0.115F Then spess_lamiera_fla = 0.12
            If spess_lamiera_fla = 0.12F Then
               Alette = publicPrezzi.AlettaAl12_P3012
            ElseIf spess_lamiera_fla = 0.15F And RTrim(ARI.REGISTRATION.Cliente) = "JALBERA" Then
               Alette = publicPrezzi.AlettaAl12_P3012
            ElseIf spess_lamiera_fla = 0.23F Then
               Alette = publicPrezzi.AlettaAl23_P3012
            Else
               Alette = 0
               publicPrezzi.ErrPrezzo = "Si"
            End If
         Else
            If spess_lamiera_fla = 0.13F Then
               Alette = publicPrezzi.AlettaAl15
            ElseIf spess_lamiera_fla = 0.12F Then                        'non usata dal 2008
               Alette = publicPrezzi.AlettaAl12
            ElseIf spess_lamiera_fla = 0.15F And RTrim(ARI.REGISTRATION.Cliente) = "JALBERA" Then
               Alette = publicPrezzi.AlettaAl15
            ElseIf spess_lamiera_fla = 0.18F Then                       'non usata dal 2008
               Alette = publicPrezzi.AlettaAl20
            ElseIf spess_lamiera_fla = 0.2F Then
               Alette = publicPrezzi.AlettaAl20
            ElseIf spess_lamiera_fla = 0.23F Then
               Alette = publicPrezzi.AlettaAl25
            ElseIf spess_lamiera_fla = 0.25F Then
               Alette = publicPrezzi.AlettaAl25
            Else
               Alette = 0
               publicPrezzi.ErrPrezzo = "Si"
            End If
         End If
      ElseIf ARI.FinCod.MATER = 4 Then
         CMat = 3
         If ARI.Geometria = 3 Then
            If spess_lamiera_fla = 0.12F Then
               Alette = publicPrezzi.AlettaAluver15
            ElseIf spess_lamiera_fla = 0.13F Then
               Alette = publicPrezzi.AlettaAluver15
            ElseIf spess_lamiera_fla = 0.18F Then
               Alette = publicPrezzi.AlettaAluver15
            ElseIf spess_lamiera_fla = 0.23F Then
               Alette = publicPrezzi.AlettaAluver25
            Else
               Alette = 0
               publicPrezzi.ErrPrezzo = "Si"
            End If
         Else
            If spess_lamiera_fla = 0.13F Then
               Alette = publicPrezzi.AlettaAluver15
            ElseIf spess_lamiera_fla = 0.12F Then
               ' The 0.12 thickness scales AlettaAluver15 by 13/12, e.g. 12.00 becomes 13.00.
               Alette = publicPrezzi.AlettaAluver15 / 12 * 13
            ElseIf spess_lamiera_fla = 0.15F Then
               Alette = publicPrezzi.AlettaAluver15
            ElseIf spess_lamiera_fla = 0.18F Then
               Alette = publicPrezzi.AlettaAluver25
            ElseIf spess_lamiera_fla = 0.25F Then
               Alette = publicPrezzi.AlettaAluver25
            ElseIf spess_lamiera_fla = 0.23F Then
               Alette = publicPrezzi.AlettaAluver25
            Else
               Alette = 0
               publicPrezzi.ErrPrezzo = "Si"
            End If
         End If
      ElseIf ARI.FinCod.MATER = 2 Then
         CMat = 9
         If spess_lamiera_fla = 0.1F Then
            Alette = publicPrezzi.AlettaCu12
         ElseIf RTrim(ARI.REGISTRATION.Cliente) = "CALVATRA" Then
            If spess_lamiera_fla = 0.2F Then
               Alette = publicPrezzi.AlettaCu12
            Else
               Alette = 0
               publicPrezzi.ErrPrezzo = "Si"
            End If
         Else
            Alette = 0
            publicPrezzi.ErrPrezzo = "Si"
         End If
      ElseIf ARI.FinCod.MATER = 3 Then
         CMat = 9
         If spess_lamiera_fla = 0.1F Then
            Alette = publicPrezzi.AlettaCu12
         ElseIf RTrim(ARI.REGISTRATION.Cliente) = "CALVATRA" Then
            If spess_lamiera_fla = 0.2F Then
               Alette = publicPrezzi.AlettaCu12
            Else
               Alette = 0
               publicPrezzi.ErrPrezzo = "Si"
            End If
         Else
            Alette = 0
            publicPrezzi.ErrPrezzo = "Si"
         End If
      Else
         CMat = 0
         Alette = 0
         publicPrezzi.ErrPrezzo = "Si"
      End If
      ' With a zero fin thickness or ARI.PA below 0.1, no fin weight or cost is computed and
      ' ErrPrezzo goes back to "No". That reset is needed because a zero thickness matches none of
      ' the lookups above, which then raise the flag. Later blocks repeat this same test, so a
      ' change here must be carried to all of them.
      If spess_lamiera_fla = 0 Or ARI.PA < 0.1 Then
         'ha la sola funzione AC
         publicPrezzi.ErrPrezzo = "No"
         Pval = 0
         CostoAlette = 0
         Alette = 0
         Caly = 0
         AlettaF = 0
      Else
         ' N12 treats ARI.NR below 1 as 1, so the fin count is not zeroed by it.
         If ARI.NR < 1 Then
            N12 = 1
         Else
            N12 = ARI.NR
         End If
         ' AA is the weight of one fin element: SpessoreCorrugato * altezzacorrugato mm² times
         ' thickness and CMat, over 1e6. Pval multiplies AA by ARI.IA / ARI.PA, N12 and ARI.NT.
         ' Example: geometry 10, thickness 0.12 and CMat 2.7 give AA ≈ 0.000449; ARI.IA 2000,
         ' ARI.PA 2.5, N12 4 and ARI.NT 20 give 64000 elements, so Pval ≈ 28.7. A zero fin cost
         ' ends pricing.
         AA = SpessoreCorrugato * altezzacorrugato * spess_lamiera_fla * CMat / 1000000
         Pval = ARI.IA / ARI.PA * N12 * ARI.NT * AA
         CostoAlette = Pval * Alette * (1 + publicPrezzi.SfridAlette / 100)
         If CostoAlette = 0 Then
            publicPrezzi.ErrPrezzo = "Si"
            ARI.Prezzo = 0
            Exit Sub
         End If

         'calcolo area netta senza buchi
         T6 = (SpessoreCorrugato * altezzacorrugato - 132.665) * spess_lamiera_fla * CMat / 1000000
         ' Pvalf uses the reduced area T6 and feeds only publicPrezzi.PesoEffBatt, whereas Pval
         ' feeds PesoCoil, the fin cost and the frame thickness choice.
         Pvalf = ARI.IA / ARI.PA * N12 * ARI.NT * T6
      End If
      'saldatura
      If ARI.FinCod.MATER = 3 Then
         publicPrezzi.ErrPrezzo = "Si"
         ARI.Prezzo = 0
         TTAlette = 0
         publicPrezzi.StagnAlette = 0
         TTAlette = Pval * publicPrezzi.StagnAlette
      Else
         TTAlette = 0
      End If

      If spess_lamiera_fla = 0 Or ARI.PA < 0.1 Then
         TTAlette = 0
         'ha la sola funzione AC
      End If

      ' Copper fins of thickness 0.1 with ARI.PA above 4 always get error code 014 and its
      ' message. The price flag is raised for every customer name but one.
      If ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
         If spess_lamiera_fla = 0.1F And ARI.PA > 4 Then
            ARI.ErCode = "014"
            ARI.ErMesg = "ATTENTION : Copper fins with spacing not possible (<= 4.0 mm) - PLEASE CHECK INPUT DATA "
            If Trim(ARI.REGISTRATION.Cliente) <> "CALVATRA" Then
               publicPrezzi.ErrPrezzo = "Si"
            End If
         End If
      End If

      ' iDiam starts as ARI.jDiam. The geometry 3 branches below lower it by one after the
      ' diameter lookup, and the cost tables and the brass and steel fitting checks further down
      ' use the lowered value.
      iDiam = ARI.jDiam
      'Calcolo prezzo exp. coll.   - Lavorazione+costo mater.
      If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") And ARI.NC / ARI.NCGas = 1 Then
         publicPrezzi.DiamCol = 16
         publicPrezzi.SpessCol = ARI.TubThick
         publicPrezzi.NCol = 0
         PesoCollett = 0
         Mano_coll = 0
         publicPrezzi.MatCol = "--"
      Else
         ' NCol is ARI.NCGas for ED, twice ARI.NCGas for CO and 2 otherwise. An iDiam of 0 or less
         ' raises the error flag instead.
         If iDiam > 0 Then
            If Trim(ARI.FunctionString) = "ED" Then
               publicPrezzi.NCol = ARI.NCGas
            ElseIf Trim(ARI.FunctionString) = "CO" Then
               publicPrezzi.NCol = ARI.NCGas * 2
            Else
               publicPrezzi.NCol = 2
            End If

            ' Copper is used when ARI.InDataCollMat is 2, or for ED and CO. The diameter and wall
            ' lists handed to AirUt2.fng with iDiam depend on the function and, for other
            ' functions, on geometry 3. Copper collectors are costed from ExtraPrz.ColleCOSTCU
            ' with CMat 9.
            If ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
               publicPrezzi.MatCol = "Cu"
               If Trim(ARI.FunctionString) = "ED" Then
                  publicPrezzi.DiamCol = CSng(AirUt2.fng(iDiam, "28  36  42  60  76  89  108     ", 4))
                  publicPrezzi.SpessCol = CSng(AirUt2.fng(iDiam, "2.0 2.0 2.0 2.0 2.0 2.0 2.5 0.0 ", 4))
               ElseIf Trim(ARI.FunctionString) = "CO" Then
                  publicPrezzi.DiamCol = CSng(AirUt2.fng(iDiam, "18  22  28  36  42  60  76  89  108 ", 4))
                  publicPrezzi.SpessCol = CSng(AirUt2.fng(iDiam, "2.0 2.0 2.0 2.0 2.5 2.0 2.0 2.0 2.5 ", 4))
               Else
                  If ARI.Geometria = 3 Then 'geometria 0.3*0.3 sfalsata
                     publicPrezzi.DiamCol = CSng(AirUt2.fng(iDiam, "22  28  36  42  48  60  76  89  108     ", 4))
                     publicPrezzi.SpessCol = CSng(AirUt2.fng(iDiam, "1.0 1.0 1.0 1.0 1.5 1.5 2.0 2.0 2.5 0.0 ", 4))
                     If iDiam > 2 Then
                        iDiam = iDiam - 1  'categoria inferiore alla 36
                     End If
                  Else
                     publicPrezzi.DiamCol = CSng(AirUt2.fng(iDiam, "22  36  42  48  60  76  89  108     ", 4))
                     publicPrezzi.SpessCol = CSng(AirUt2.fng(iDiam, "1.0 1.0 1.0 1.5 1.5 2.0 2.0 2.5 0.0 ", 4))
                  End If
               End If
               CostoColl = publicPrezzi.ExtraPrz.ColleCOSTCU(iDiam)
               CMat = 9
            ElseIf ARI.InDataCollMat <= 1 Then
               publicPrezzi.MatCol = "Fe"
               If ARI.Geometria = 3 Then 'geometria 0.3*0.3 sfalsata
                  ' DiamInch is a six-character slot taken with Mid: iDiam 3 starts at (3 - 1) * 6
                  ' + 1 = 13 and gives "1     ". Steel collectors use ExtraPrz.ColleCOSTFE with
                  ' CMat 8, and an ARI.InDataCollMat above 2 gets no cost and the error flag.
                  publicPrezzi.DiamInch = Mid("1/2   3/4   1     1 1/4 1 1/2 2     2 1/2 3     4     5     ", (iDiam - 1) * 6 + 1, 6)
                  publicPrezzi.DiamCol = CSng(AirUt2.fng(iDiam, "21  27  33  42  48  60  76  89  114 139 ", 4))
                  publicPrezzi.SpessCol = CSng(AirUt2.fng(iDiam, "2.9 2.9 2.9 2.9 2.9 3.2 3.2 3.6 4.0 5.0 ", 4))
                  If iDiam > 2 Then
                     iDiam = iDiam - 1  'categoria inferiore alla 33.7
                  End If
                  CostoColl = publicPrezzi.ExtraPrz.ColleCOSTFE(iDiam)
               Else
                  publicPrezzi.DiamInch = Mid("1/2   1     1 1/4 1 1/2 2     2 1/2 3     4     5     ", (iDiam - 1) * 6 + 1, 6)
                  publicPrezzi.DiamCol = CSng(AirUt2.fng(iDiam, "21  33  42  48  60  76  89  114 139 ", 4))
                  publicPrezzi.SpessCol = CSng(AirUt2.fng(iDiam, "2.9 2.9 2.9 2.9 3.2 3.2 3.6 4.0 5.0 ", 4))
                  CostoColl = publicPrezzi.ExtraPrz.ColleCOSTFE(iDiam)
               End If
               CMat = 8
            Else
               CostoColl = 0
               publicPrezzi.ErrPrezzo = "Si"
            End If
            ' Collector length is ARI.NT * SpessoreCorrugato + 150 mm for each of the NCol
            ' collectors, times Cx built from DiamCol and SpessCol. ARI.NT 20, SpessoreCorrugato
            ' 40 and NCol 2 give 0.95 * 2 = 1.9 m. SfridoColl adds its percentage, and a zero cost
            ' raises the error flag.
            Cx = (publicPrezzi.DiamCol - publicPrezzi.SpessCol) * 3.14 * publicPrezzi.SpessCol * CMat / 1000
            PesoCollett = (ARI.NT * SpessoreCorrugato + 150) / 1000 * publicPrezzi.NCol * Cx     'kg/batt
            Mano_coll = PesoCollett * CostoColl * (1 + publicPrezzi.SfridoColl / 100)           ' euro/bat.
            If Mano_coll = 0 Then
               publicPrezzi.ErrPrezzo = "Si"
            End If
         Else
            publicPrezzi.ErrPrezzo = "Si"
         End If
      End If
      ' ARI.MatColl receives MatCol as set above, "--" when no collector is priced.
      ARI.MatColl = publicPrezzi.MatCol

      ' For copper collectors outside ED and CO, brass ends are priced per collector from
      ' BocchelliOt, for iDiam 1 to 8 only.
      If ARI.InDataCollMat = 2 Then
         If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
            CostoBocc = 0
            Ottone = 0
         Else
            If (iDiam < 9 And iDiam > 0) Then
               CostoBocc = publicPrezzi.ExtraPrz.BocchelliOt(iDiam)
            Else
               CostoBocc = 0
            End If
            Ottone = CostoBocc * publicPrezzi.NCol
         End If
      Else
         CostoBocc = 0
         Ottone = 0
      End If
      ' For steel collectors with iDiam of 10 and above (geometry 3) or 9 and above (otherwise),
      ' CostoAttFe5 per collector sets Ottone. iDiam here is the value after any decrement above.
      If ARI.InDataCollMat <= 1 Then
         If ARI.Geometria = 3 Then 'geometria 0.3*0.3 sfalsata
            If iDiam >= 10 Then
               Ottone = publicPrezzi.CostoAttFe5 * publicPrezzi.NCol
               CostoBocc = publicPrezzi.CostoAttFe5
            End If
         Else
            If iDiam >= 9 Then
               Ottone = publicPrezzi.CostoAttFe5 * publicPrezzi.NCol
               CostoBocc = publicPrezzi.CostoAttFe5
            End If
         End If
      End If

      ' Distributors are priced for ED alone, when ARI.NC differs from ARI.NCGas. NumDist rounds
      ' ARI.NC / 2 / ARI.NCGas up: 24 / 2 / 2 = 6 stays 6, while 26 / 2 / 2 = 6.5 becomes 7.
      ' ExtraPrz.Distributori is read up to 18; above that the cost is zero, which for ED raises
      ' the error flag.
      If (Trim(ARI.FunctionString) = "ED" And ARI.NC / ARI.NCGas = 1) Then
         CostoDistrib = 0
         PrezzoDistributori = 0
      Else
         If Trim(ARI.FunctionString) = "ED" Then
            If ARI.NC / 2 / ARI.NCGas = Int(ARI.NC / 2 / ARI.NCGas) Then
               NumDist = ARI.NC / 2 / ARI.NCGas
            Else
               NumDist = Int(ARI.NC / 2 / ARI.NCGas) + 1
            End If

            If NumDist > 18 Then
               CostoDistrib = 0
               PrezzoDistributori = 0
            Else
               CostoDistrib = publicPrezzi.ExtraPrz.Distributori(NumDist)
            End If
         Else
            CostoDistrib = 0
            PrezzoDistributori = 0
         End If

         ' This product runs for every function that reaches this branch and overwrites the zero
         ' assignments above; for CO and others it is zero because CostoDistrib is.
         PrezzoDistributori = CostoDistrib * ARI.NCGas

         If PrezzoDistributori = 0 And Trim(ARI.FunctionString) = "ED" Then
            publicPrezzi.ErrPrezzo = "Si"
         End If
      End If

      'CAPILLARI DISTRIBUTORI
      If (Trim(ARI.FunctionString) = "ED" And ARI.NC / ARI.NCGas = 1) Then
         PesoCapillCu = 0
         PrezzoCapillCu = 0
      Else
         If Trim(ARI.FunctionString) = "ED" Then
            CMat = 9
            Lungcapill = ARI.NT * SpessoreCorrugato / 2 + 250
            If Lungcapill < 700 Then Lungcapill = 700
            Cx = 21.98 * CMat / 1000
            PesoCapillCu = Lungcapill * ARI.NC / 1000 * Cx
         Else
            PesoCapillCu = 0
            PrezzoCapillCu = 0
         End If

         PrezzoCapillCu = PesoCapillCu * publicPrezzi.CostoCapillCu

         If Trim(ARI.FunctionString) = "ED" And PrezzoCapillCu = 0 Then
            publicPrezzi.ErrPrezzo = "Si"
         End If
      End If

      If ARI.InDataFrameMat = 0 Then  'FeZn
         publicPrezzi.MatTelaio = "FeZn"
      ElseIf ARI.InDataFrameMat = 1 Then  'FeZn
         publicPrezzi.MatTelaio = "FeZn"
      ElseIf ARI.InDataFrameMat = 2 Then  'A304
         publicPrezzi.MatTelaio = "A304"
      ElseIf ARI.InDataFrameMat = 3 Then  'A316
         publicPrezzi.MatTelaio = "A316"
      ElseIf ARI.InDataFrameMat = 4 Then  'Al
         publicPrezzi.MatTelaio = "Al"
      End If
      ' ARI.MatFrame takes the requested material before the next check. When an "Al" frame moves
      ' to "A304" because PesoTubiNO + Pval exceeds 300, pricing uses A304 while ARI.MatFrame
      ' still reads "Al".
      ARI.MatFrame = publicPrezzi.MatTelaio

      If publicPrezzi.MatTelaio = "Al" And (PesoTubiNO + Pval > 300) Then
         publicPrezzi.MatTelaio = "A304"
      End If

      ' Flange and sheet thicknesses step with PesoTubiNO + Pval, and ARI.IA splits two bands. For
      ' example, 350 gives 2.5 and 2, and 250 gives 2 and 1.5 when ARI.IA is below 3500. Above
      ' 1500 both are 0, which zeroes the frame cost and raises the error flag below. The
      ' stainless grades use the same bands with CostoLAM(3) or CostoLAM(4), and "Al" uses its own
      ' lower bands with CMat 2.7.
      If publicPrezzi.MatTelaio = "FeZn" Then
         CostolamieraGalFe = publicPrezzi.ExtraPrz.CostoLAM(2)
         CMat = 8
         If (PesoTubiNO + Pval) <= 150 Then
            SpessoreFlange = 1.5
            SpessLamTel = 1.5
         ElseIf (PesoTubiNO + Pval) > 150 And (PesoTubiNO + Pval) <= 300 And ARI.IA < 3500 Then
            SpessoreFlange = 2
            SpessLamTel = 1.5
         ElseIf (PesoTubiNO + Pval) > 150 And (PesoTubiNO + Pval) <= 300 And ARI.IA > 3499 Then
            SpessoreFlange = 2
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 300 And (PesoTubiNO + Pval) <= 400 Then
            SpessoreFlange = 2.5
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 400 And (PesoTubiNO + Pval) <= 500 And ARI.IA < 4000 Then
            SpessoreFlange = 2.5
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 400 And (PesoTubiNO + Pval) <= 500 And ARI.IA > 3999 Then
            SpessoreFlange = 3
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 500 And (PesoTubiNO + Pval) <= 800 Then
            SpessoreFlange = 3
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 800 And (PesoTubiNO + Pval) <= 1100 Then
            SpessoreFlange = 4
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 1100 And (PesoTubiNO + Pval) <= 1500 Then
            SpessoreFlange = 4
            SpessLamTel = 4
         ElseIf (PesoTubiNO + Pval) > 1500 Then
            SpessoreFlange = 0
            SpessLamTel = 0
         End If
      ElseIf publicPrezzi.MatTelaio = "A304" Or publicPrezzi.MatTelaio = "A316" Then
         If publicPrezzi.MatTelaio = "A304" Then
            CostolamieraGalFe = publicPrezzi.ExtraPrz.CostoLAM(3)
         ElseIf publicPrezzi.MatTelaio = "A316" Then
            CostolamieraGalFe = publicPrezzi.ExtraPrz.CostoLAM(4)
         End If
         CMat = 8
         If (PesoTubiNO + Pval) <= 150 Then
            SpessoreFlange = 1.5
            SpessLamTel = 1.5
         ElseIf (PesoTubiNO + Pval) > 150 And (PesoTubiNO + Pval) <= 300 And ARI.IA < 3500 Then
            SpessoreFlange = 2
            SpessLamTel = 1.5
         ElseIf (PesoTubiNO + Pval) > 150 And (PesoTubiNO + Pval) <= 300 And ARI.IA > 3499 Then
            SpessoreFlange = 2
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 300 And (PesoTubiNO + Pval) <= 400 Then
            SpessoreFlange = 2.5
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 400 And (PesoTubiNO + Pval) <= 500 And ARI.IA < 4000 Then
            SpessoreFlange = 2.5
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 400 And (PesoTubiNO + Pval) <= 500 And ARI.IA > 3999 Then
            SpessoreFlange = 3
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 500 And (PesoTubiNO + Pval) <= 800 Then
            SpessoreFlange = 3
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 800 And (PesoTubiNO + Pval) <= 1100 Then
            SpessoreFlange = 4
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 1100 And (PesoTubiNO + Pval) <= 1500 Then
            SpessoreFlange = 4
            SpessLamTel = 4
         ElseIf (PesoTubiNO + Pval) > 1500 Then
            SpessoreFlange = 0
            SpessLamTel = 0
         End If
      ElseIf publicPrezzi.MatTelaio = "Al" Then
         CostolamieraGalFe = publicPrezzi.ExtraPrz.CostoLAM(5)
         CMat = 2.7
         If (PesoTubiNO + Pval) <= 100 Then
            SpessoreFlange = 2
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 100 And (PesoTubiNO + Pval) <= 200 Then
            SpessoreFlange = 3
            SpessLamTel = 2
         ElseIf (PesoTubiNO + Pval) > 200 And (PesoTubiNO + Pval) <= 300 Then
            SpessoreFlange = 3
            SpessLamTel = 2
         Else
            SpessoreFlange = 0
            SpessLamTel = 0
         End If
      Else
         CostolamieraGalFe = 0
         CMat = 0
      End If

      ' HCoil is Int(ARI.IA / 1900) for fin materials 1 and 4 and Int(ARI.IA / 1500) for 2 and 3;
      ' ARI.IA 4000 gives 2 in both cases. It multiplies PesoLamPan and sets the pin count below.
      If ARI.FinCod.MATER = 1 Or ARI.FinCod.MATER = 4 Then
         HCoil = Int(ARI.IA / 1900)
      ElseIf ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
         HCoil = Int(ARI.IA / 1500)
      End If
      lava = 40
      lari = 40
      ALza = 20
      SpessoreLam = SpessLamTel

      ' Three sheet parts are weighed in mm and divided by 1e6: PesoFlangia along ARI.IA,
      ' PesoLamTub across ARI.NT * SpessoreCorrugato plus 80, and HCoil panels. Example:
      ' ARI.FrameDepth 200 with flange 2 gives ProfondFla = 200 + 80 + 24 - 16 = 288. For ARI.IA
      ' 2000 and CMat 8, PesoFlangia = 288 * 2000 * 2 * 2 * 8 / 1e6 ≈ 18.43.
      ProfondFla = ARI.FrameDepth + 2 * lava + 24 - 8 * SpessoreFlange
      PesoFlangia = ProfondFla * ARI.IA * 2 * SpessoreFlange * CMat / 1000000

      ProfondTub = ARI.FrameDepth + 2 * lari + 24 - 8 * SpessLamTel
      PesoLamTub = ProfondTub * (ARI.NT * SpessoreCorrugato + lava * 2) * 2 * SpessLamTel * CMat / 1000000

      ProfondPan = ARI.FrameDepth + 2 * ALza - 4 * SpessoreLam
      PesoLamPan = ProfondPan * (ARI.NT * SpessoreCorrugato) * HCoil * SpessoreLam * CMat / 1000000

      PesoLamTelaio = PesoFlangia + PesoLamTub + PesoLamPan

      'costo lamiera in euro
      CostoLamieraFE = PesoLamTelaio * CostolamieraGalFe * (1 + publicPrezzi.ExtraPrz.SfridTelai / 100)
      ' A zero frame depth or thickness forces the frame cost to zero, and a zero frame cost
      ' raises the error flag, so a frame is required for a price.
      If ARI.FrameDepth = 0 Or SpessoreFlange = 0 Or SpessLamTel = 0 Then
         CostoLamieraFE = 0
      End If
      If CostoLamieraFE = 0 Then
         publicPrezzi.ErrPrezzo = "Si"
      End If

      'attacchini
      If ARI.TubMat = 1 Or ARI.TubMat = 2 Then
         PrezzoAttaccoG = 1
         PesoAttaccoG = (NRighe * 2) + (ARI.NC * 2)
         PesoAttaccoGFinale = PesoAttaccoG * PrezzoAttaccoG / 1000
      Else
         PesoAttaccoG = 0
         PesoAttaccoGFinale = 0
         PrezzoAttaccoE = 0
      End If
      PrezzoAttaccoE = PesoAttaccoGFinale * publicPrezzi.CostoLegaTubi

      If ARI.TubMat = 1 Or ARI.TubMat = 2 Then
         'costo Ottone attacchini
         PrezzoAttaccoL = 1
         PesoAttaccoL = ARI.NC * 2
         PesoAttaccoLFinale = PesoAttaccoL * PrezzoAttaccoL / 1000
      Else
         PesoAttaccoL = 0
         PesoAttaccoLFinale = 0
         PrezzoAttaccoC = 0
      End If
      PrezzoAttaccoC = PesoAttaccoLFinale * publicPrezzi.CostoLegaColl

      ' PesoCoil uses Pval where PesoEffBatt uses Pvalf; the other eight terms are the same in
      ' both.
      PesoCoil = PesoTubiNO + CurveBat + Cosll + Pval + PesoCollett + PesoCapillCu + PesoLamTelaio + PesoAttaccoGFinale + PesoAttaccoLFinale

      publicPrezzi.PesoEffBatt = PesoTubiNO + CurveBat + Cosll + Pvalf + PesoCollett + PesoCapillCu + PesoLamTelaio + PesoAttaccoGFinale + PesoAttaccoLFinale

      ' TotalCostBat sums thirteen material costs, and CostoBocc reaches it through Ottone alone.
      ' The gate below is where flags raised without Exit Sub take effect: it zeroes weights,
      ' totals and price, then returns.
      TotalCostBat = TTubiScambio + StagnatTubi + CurveCosto + PosiCollett + CostoAlette + TTAlette + Mano_coll + Ottone + PrezzoAttaccoE + PrezzoAttaccoC + CostoLamieraFE + PrezzoDistributori + PrezzoCapillCu
      If publicPrezzi.ErrPrezzo = "Si" Then
         PesoCoil = 0
         publicPrezzi.PesoEffBatt = 0
         ARI.CoilWeight = PesoCoil
         TotalCostBat = 0
         publicPrezzi.TotCostiBattCalc = 0
         CostoManodopBatt = 0
         Costotot = 0
         AlettaF = 0
         ARI.Prezzo = 0
         Exit Sub
      End If

      ' Labour terms are reset, then built from fixed times and rates. They count as minutes,
      ' since the total is divided by 60 before CostoOrario is applied, and the Rend values divide
      ' groups of them when the totals are formed.
      TTubiGrezziEq = 0
      Ilar = 0
      LungLD = 0
      OreMont = 0
      OreMancolla = 0
      S6 = 0
      publicPrezzi.TEMPOSALDFLA = 0
      OREATTACCHI = 0
      X2Attrezzaggio = 0
      TTBulloni = 0
      OreSaldInterne = 0
      PerditaTubiCoppaH2O = 0
      ParteFissOreBase = 0
      PrezzoAtt = 0
      PrezzoAttacI = 0
      OreTappeFat = 0
      TempoTaglio_manicotto = 0
      OreCarr = 0
      OreMontFin = 0
      OREMONTAGGIO = 0
      OREATTTGAS = 0
      OREATTREZZ = 0
      OreCollegamento = 0
      Rend1 = 0.857
      Rend2 = 0.387
      Rend3 = 0.469
      Rend4 = 0.857
      Rend5 = 0.731
      Rend6 = 0.939
      Rend7 = 0.911
      Rend8 = 0.467
      Rend9 = 1.095
      Rend10 = 0.684
      Rend11 = 0.819

      ' Ilar grows with NRigheF and ARI.IA, with larger constants for walls above 0.5. NRigheF 80,
      ' ARI.IA 2000 and a 0.4 wall give 80 * (0.0027 * 2000 + 3.5) / 100 = 7.12.
      If ARI.TubThick <= 0.5F Then
         BA = 3.5
         AB = 0.0027
      ElseIf ARI.TubThick > 0.5F Then
         BA = 5.6
         AB = 0.0081
      End If
      Ilar = NRigheF * (AB * ARI.IA + BA) / 100
      ' LungLD is 0.1 per NRighe tube, e.g. 6 for 60; it enters OREATTREZZ divided by 1.
      BB = 0.1
      LungLD = NRighe * BB
      BC = 12
      If ARI.FinCod.MATER = 1 Then
         AC = 0.54
      ElseIf ARI.FinCod.MATER = 2 Then
         AC = 0.54
      ElseIf ARI.FinCod.MATER = 3 Then
         AC = 0.54
      ElseIf ARI.FinCod.MATER = 4 Then
         AC = 0.54
      End If
      ' NS is ARI.IA / ARI.PA * ARI.NT * N12 over BC 12, halved for geometries 2 and 3.
      ' TTubiGrezziEq is NS * AC / 100, and AC is 0.54 for each of fin materials 1 to 4.
      If spess_lamiera_fla = 0 Or ARI.PA < 0.1 Then
         NS = 0
         TTubiGrezziEq = 0
         Alzi = 0
         'ha la sola funzione AC
      Else
         If ARI.NR < 1 Then
            N12 = 1
         Else
            N12 = ARI.NR
         End If
         NS = ARI.IA / ARI.PA * ARI.NT * N12 / BC
         If ARI.Geometria = 10 Then
            NS = NS / 1
         ElseIf ARI.Geometria = 2 Then 'geometria 0.3*0.3 lineare
            NS = NS / 2
         ElseIf ARI.Geometria = 3 Then 'geometria 0.3*0.3 sfalsata
            NS = NS / 2
         End If
         TTubiGrezziEq = NS * AC / 100
         Alzi = NS / TTubiGrezziEq
      End If
      'CAVALLOTTI
      BG = ARI.NT * SpessoreCorrugato * 2 + ARI.IA * 2
      If BG <= 5000 Then
         If ARI.NR < 4 Then
            F254 = 14
            F35 = 0.0016
         ElseIf ARI.NR >= 4 And ARI.NR <= 8 Then
            F254 = 16
            F35 = 0.0018
         ElseIf ARI.NR > 8 Then
            F254 = 18
            F35 = 0.0021
         End If
      ElseIf BG > 5000 Then
         If ARI.NR < 4 Then
            F254 = 16
            F35 = 0.0024
         ElseIf ARI.NR >= 4 And ARI.NR <= 8 Then
            F254 = 18
            F35 = 0.0027
         ElseIf ARI.NR > 8 Then
            F254 = 22
            F35 = 0.0031
         End If
      End If
      F36 = BG * F35
      OreMont = F36 + F254
      If ARI.NR = 1 Then 'righe
         N43 = 4
      ElseIf ARI.NR = 2 Then
         N43 = 4
      ElseIf ARI.NR = 3 Then
         N43 = 6
      ElseIf ARI.NR = 4 Then
         N43 = 6
      ElseIf ARI.NR = 5 Then
         N43 = 6
      ElseIf ARI.NR = 6 Then
         N43 = 8
      ElseIf ARI.NR = 7 Then
         N43 = 8
      ElseIf ARI.NR = 8 Then
         N43 = 8
      ElseIf ARI.NR = 9 Then
         N43 = 10
      ElseIf ARI.NR = 10 Then
         N43 = 12
      ElseIf ARI.NR = 11 Then
         N43 = 12
      ElseIf ARI.NR = 12 Then
         N43 = 14
      ElseIf ARI.NR = 13 Then
         N43 = 17
      ElseIf ARI.NR = 14 Then
         N43 = 16
      ElseIf ARI.NR = 15 Then
         N43 = 16
      ElseIf ARI.NR = 16 Then
         N43 = 16
      ElseIf ARI.NR > 16 Then
         N43 = ARI.NR
      End If

      ' XX = Int(ARI.NR * ARI.NT / N43 + 0.49) rounds up from a fraction of 0.51. ARI.NR 4, ARI.NT
      ' 20 and N43 6 give Int(13.33 + 0.49) = 13.
      XX = Int(ARI.NR * ARI.NT / N43 + 0.49)

      ' Branch for the copper-collector cases. NColl is ARI.NC, or ARI.NC / ARI.NCGas for ED and
      ' CO. Each DiamCol has fixed minutes F254 and a per-NColl F35, with OreMancolla = (NColl *
      ' F35 + F254) * NCol. DiamCol 42, NColl 10 and NCol 2 give (8.6 + 22) * 2 = 61.2; an
      ' unlisted diameter gives 0.
      If ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" And Trim(ARI.REGISTRATION.Cliente) <> "FENDEMEX" Then ' parte fissa costo attacchi collettori
         If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then
            NColl = ARI.NC / ARI.NCGas ' numero collettori
         Else
            NColl = ARI.NC ' numero collettori
         End If
         If publicPrezzi.DiamCol = 22 Then
            F254 = 8
            F35 = 1
         ElseIf publicPrezzi.DiamCol = 28 Then
            F254 = 18
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 35 Then
            F254 = 20
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 36 Then
            F254 = 20
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 42 Then
            F254 = 22
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 48 Then
            F254 = 24
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 60 Then
            F254 = 26
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 54 Then
            F254 = 26
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 76 Then
            F254 = 30
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 90 Then
            F254 = 34
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 89 Then
            F254 = 34
            F35 = 0.86
         ElseIf publicPrezzi.DiamCol = 108 Then
            F254 = 43
            F35 = 0.86
         Else
            F254 = 0
            F35 = 0
         End If
         F36 = NColl * F35
         OreMancolla = (F36 + F254) * publicPrezzi.NCol

         ' For ED and CO, XX is divided by ARI.NCGas so that it compares with NColl per collector.
         ' If NColl reaches XX, the collector diameter is used and XX is raised to NColl.
         ' Otherwise, functions other than ED and CO choose a size from the step list with Cont.
         If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then
            NColl = ARI.NC / ARI.NCGas
            XX = XX / ARI.NCGas
         Else
            NColl = ARI.NC
         End If

         If NColl >= XX Then   'FilettD
            L5FsaldaturaFilettD = publicPrezzi.DiamCol
            XX = NColl
         Else
            If Trim(ARI.FunctionString) = "ED" Then
               L5FsaldaturaFilettD = publicPrezzi.DiamCol
            ElseIf Trim(ARI.FunctionString) = "CO" Then
               L5FsaldaturaFilettD = publicPrezzi.DiamCol
            Else
               ' The loop stops at the first Cont whose list entry is at least XX; if none is, the
               ' For loop ends with Cont at 10.
               For Cont = 1 To 9
                  If XX <= AirUt2.fng(Cont, "  1  3  6 13 22 38 54 90140   ", 3) Then Exit For
               Next
               L5FsaldaturaFilettD = CSng(AirUt2.fng(Cont, "22  36  42  48  60  76  89  108     ", 4))
            End If
         End If

         ' This second table uses a lower per-unit rate and multiplies it by XX. DiamCol 42 with
         ' XX 13 gives (5.2 + 12) * NCol for OreMancolla2.
         If L5FsaldaturaFilettD = 22 Then
            F254 = 6.5
            F35 = 1
         ElseIf L5FsaldaturaFilettD = 28 Then
            F254 = 10
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 35 Then
            F254 = 11
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 36 Then
            F254 = 11
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 42 Then
            F254 = 12
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 48 Then
            F254 = 13
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 60 Then
            F254 = 14
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 54 Then
            F254 = 14
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 76 Then
            F254 = 15
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 90 Then
            F254 = 17
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 89 Then
            F254 = 17
            F35 = 0.4
         ElseIf L5FsaldaturaFilettD = 108 Then
            F254 = 19
            F35 = 0.4
         Else
            F254 = 0
            F35 = 0
         End If
         F36 = XX * F35
         OreMancolla2 = (F36 + F254) * publicPrezzi.NCol
      ElseIf ARI.InDataCollMat <= 1 Or Trim(ARI.REGISTRATION.Cliente) = "FENDEMEX" And (ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then
         If RTrim(ARI.REGISTRATION.Cliente) = "FENDEMEX" And (ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then
            If publicPrezzi.DiamCol = 22 Then    '1/2
               publicPrezzi.DiamInch = "1/2   "
            End If
            If publicPrezzi.DiamCol = 28 Then '3/4
               publicPrezzi.DiamInch = "3/4   "
            End If
            If publicPrezzi.DiamCol = 35 Or publicPrezzi.DiamCol = 36 Then '1
               publicPrezzi.DiamInch = "1     "
            End If
            If publicPrezzi.DiamCol = 42 Then
               publicPrezzi.DiamInch = "1 1/4 "
            End If
            If publicPrezzi.DiamCol = 48 Then
               publicPrezzi.DiamInch = "1 1/2 "
            End If
            If publicPrezzi.DiamCol = 60 Then
               publicPrezzi.DiamInch = "2     "
            End If
            If publicPrezzi.DiamCol = 76 Then
               publicPrezzi.DiamInch = "2 1/2 "
            End If
            If publicPrezzi.DiamCol = 90 Or publicPrezzi.DiamCol = 89 Then
               publicPrezzi.DiamInch = "3     "
            End If
            If publicPrezzi.DiamCol = 108 Then
               publicPrezzi.DiamInch = "4     "
            End If
         End If
         NColl = ARI.NC

         ' Steel times are keyed on DiamInch, with OreMancolla = (ARI.NC * F35 + F254) * NCol. "2
         ' " with ARI.NC 20 and NCol 2 gives (16.8 + 16) * 2 = 65.6.
         If publicPrezzi.DiamInch = "1/2   " Then
            F254 = 6.5
            F35 = 1
         ElseIf publicPrezzi.DiamInch = "3/4   " Then
            F254 = 12
            F35 = 0.84
         ElseIf publicPrezzi.DiamInch = "1     " Then
            F254 = 13
            F35 = 0.84
         ElseIf publicPrezzi.DiamInch = "1 1/4 " Then
            F254 = 14
            F35 = 0.84
         ElseIf publicPrezzi.DiamInch = "1 1/2 " Then
            F254 = 15
            F35 = 0.84
         ElseIf publicPrezzi.DiamInch = "2     " Then
            F254 = 16
            F35 = 0.84
         ElseIf publicPrezzi.DiamInch = "2 1/2 " Then
            F254 = 18
            F35 = 0.84
         ElseIf publicPrezzi.DiamInch = "3     " Then
            F254 = 20
            F35 = 0.84
         ElseIf publicPrezzi.DiamInch = "4     " Then
            F254 = 23
            F35 = 0.84
         ElseIf publicPrezzi.DiamInch = "5     " Then
            F254 = 43
            F35 = 0.84
         ElseIf publicPrezzi.DiamInch = "6     " Then
            F254 = 58
            F35 = 0.84
         Else
            F254 = 0
            F35 = 0
         End If
         F36 = NColl * F35
         OreMancolla = (F36 + F254) * publicPrezzi.NCol

         ' Same step selection as the copper branch, but the chosen size is inch text taken with
         ' Mid: Cont 4 starts at (4 - 1) * 6 + 1 = 19 and gives "1 1/2 ".
         If NColl >= XX Then   'FilettFe
            L5FsaldaturaFilettFe = publicPrezzi.DiamInch
            XX = NColl
         Else
            For Cont = 1 To 9
               If XX <= AirUt2.fng(Cont, "  1  3  6 13 22 38 54 90140   ", 3) Then Exit For
            Next
            L5FsaldaturaFilettFe = Mid("1/2   1     1 1/4 1 1/2 2     2 1/2 3     4     5     ", (Cont - 1) * 6 + 1, 6)
            L5FsaldaturaFilettD = CSng(AirUt2.fng(Cont, "21  33  42  48  60  76  89  114 139 ", 4))
         End If

         If L5FsaldaturaFilettFe = "1/2   " Then
            F254 = 6.5
            F35 = 1
         ElseIf L5FsaldaturaFilettFe = "3/4   " Then
            F254 = 10
            F35 = 0.4
         ElseIf L5FsaldaturaFilettFe = "1     " Then
            F254 = 11
            F35 = 0.4
         ElseIf L5FsaldaturaFilettFe = "1 1/4 " Then
            F254 = 12
            F35 = 0.4
         ElseIf L5FsaldaturaFilettFe = "1 1/2 " Then
            F254 = 13
            F35 = 0.4
         ElseIf L5FsaldaturaFilettFe = "2     " Then
            F254 = 14
            F35 = 0.4
         ElseIf L5FsaldaturaFilettFe = "2 1/2 " Then
            F254 = 15
            F35 = 0.4
         ElseIf L5FsaldaturaFilettFe = "3     " Then
            F254 = 17
            F35 = 0.4
         ElseIf L5FsaldaturaFilettFe = "4     " Then
            F254 = 19
            F35 = 0.4
         ElseIf L5FsaldaturaFilettFe = "5     " Then
            F254 = 36
            F35 = 0.4
         ElseIf L5FsaldaturaFilettFe = "6     " Then
            F254 = 50
            F35 = 0.4
         Else
            F254 = 0
            F35 = 0
         End If
         F36 = XX * F35
         OreMancolla2 = (F36 + F254) * publicPrezzi.NCol

         ' Size "6     " adds 1.5 twice per ARI.NC to OreMancolla, so ARI.NC 20 adds 60.
         If publicPrezzi.DiamInch = "6     " Then
            FPresello = 1.5
            PrezzoPresello = ARI.NC * 2 * FPresello
            OreMancolla = OreMancolla + PrezzoPresello
         End If
      End If

      ' TipoAtt defaults to "Filett." and becomes "a sald." for ED and CO below.
      publicPrezzi.TipoAtt = "Filett."

      '---------------------------------------------------------------------------------------------
      If publicPrezzi.DiamInch = "1/2   " Or publicPrezzi.DiamCol = 22 Then
         TubiaAttaccoAttrezz = 1.5
      ElseIf publicPrezzi.DiamInch = "3/4   " Or publicPrezzi.DiamCol = 28 Then
         TubiaAttaccoAttrezz = 1.8
      ElseIf publicPrezzi.DiamInch = "1     " Or publicPrezzi.DiamCol = 36 Then
         TubiaAttaccoAttrezz = 2.1
      ElseIf publicPrezzi.DiamInch = "1 1/4 " Or publicPrezzi.DiamCol = 42 Then
         TubiaAttaccoAttrezz = 2.3
      ElseIf publicPrezzi.DiamInch = "1 1/2 " Or publicPrezzi.DiamCol = 48 Then
         TubiaAttaccoAttrezz = 2.5
      ElseIf publicPrezzi.DiamInch = "2     " Or publicPrezzi.DiamCol = 60 Or publicPrezzi.DiamCol = 54 Then
         TubiaAttaccoAttrezz = 2.8
      ElseIf publicPrezzi.DiamInch = "2 1/2 " Or publicPrezzi.DiamCol = 76 Then
         TubiaAttaccoAttrezz = 5.1
      ElseIf publicPrezzi.DiamInch = "3     " Or publicPrezzi.DiamCol = 89 Or publicPrezzi.DiamCol = 90 Then
         TubiaAttaccoAttrezz = 6.1
      ElseIf publicPrezzi.DiamInch = "4     " Or publicPrezzi.DiamCol = 108 Then
         TubiaAttaccoAttrezz = 7.1
      ElseIf publicPrezzi.DiamInch = "5     " Then
         TubiaAttaccoAttrezz = 25
      ElseIf publicPrezzi.DiamInch = "6     " Then
         TubiaAttaccoAttrezz = 35
      Else
         TubiaAttaccoAttrezz = 0
      End If
      S6 = TubiaAttaccoAttrezz * publicPrezzi.NCol

      If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then
         S6 = 0
      End If
      If ARI.InDataCollMat = 2 Then
         S6 = 0
      End If
      If (publicPrezzi.InDataFlang = 1 Or publicPrezzi.InDataFlang = 2 Or publicPrezzi.InDataFlang = 3 Or publicPrezzi.InDataFlang = 5 Or publicPrezzi.InDataFlang = 6 _
          Or publicPrezzi.InDataFlang = 7 Or publicPrezzi.InDataFlang = 9 Or publicPrezzi.InDataFlang = 10 Or publicPrezzi.InDataFlang = 11) Then
         S6 = 0
      End If

      OREADATTORE = 0
      OREATTACCHI = 0
      'attacco distributore (bocchette)
      If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
         publicPrezzi.TipoAtt = "a sald."
         F254 = 2
         F35 = 0.053
         F36 = publicPrezzi.DiamCol * F35
         X2Attrezzaggio = (F254 + F36) * publicPrezzi.NCol
      Else
         X2Attrezzaggio = 0
      End If
      'attacchi distributori
      If Trim(ARI.FunctionString) = "ED" Then
         'numero attacchi
         If ARI.NC / ARI.NCGas = 1 Then
            PrezzoAtt = 0
         Else
            NumAtt = ARI.NCGas
            ParteFissa = 5
            F35 = 0.2
            FattAtt = 2
            F38 = NColl * FattAtt
            F36 = NColl * F35
            PrezzoAtt = (ParteFissa + F38 + F36) * NumAtt
         End If
      Else
         PrezzoAtt = 0
      End If
      ' NColonnine is 1 per started group of 6 in ARI.NR up to 30 (ARI.NR 8 gives 2), and
      ' Int(ARI.NR / 6 + 0.99) does the same for whole values above. It is then doubled or tripled
      ' when ARI.NT * SpessoreCorrugato exceeds 1440 or 2880; above 4320 it is left unscaled.
      If ARI.NR <= 6 Then
         NColonnine = 1
      ElseIf ARI.NR <= 12 Then
         NColonnine = 2
      ElseIf ARI.NR <= 18 Then
         NColonnine = 3
      ElseIf ARI.NR <= 24 Then
         NColonnine = 4
      ElseIf ARI.NR <= 30 Then
         NColonnine = 5
      Else
         NColonnine = Int(ARI.NR / 6 + 0.99)
      End If
      BF = ARI.NT * SpessoreCorrugato
      If BF <= 1440 Then
         NColonnine = NColonnine * 1
      ElseIf BF <= 2880 Then
         NColonnine = NColonnine * 2
      ElseIf BF <= 4320 Then
         NColonnine = NColonnine * 3
      End If
      ' Each pin takes 8, on top of a fixed 30, plus 0.3 per metre of NRigheF tubes of length
      ' ARI.IA. HCoil 2 and NColonnine 4 give 12 pins, so 30 + 96 = 126, and NRigheF 80 with
      ' ARI.IA 2000 adds 48. A zero fin thickness halves the total and clears Nperni.
      Nperni = (HCoil + 1) * NColonnine
      F35 = 0.3
      TempoPerno = 8
      ParteFissa = 30
      F254 = ParteFissa + Nperni * TempoPerno
      F36 = NRigheF * ARI.IA / 1000 * F35
      TTBulloni = F36 + F254
      If spess_lamiera_fla = 0 Then
         TTBulloni = TTBulloni / 2
         Nperni = 0
      End If
      ' For ED and CO, PuliziaTubiFreon sets publicPrezzi.TEMPOPUL; otherwise it is zeroed here so
      ' a value from an earlier call is not reused.
      If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then
         Call PuliziaTubiFreon(ARI)
      Else
         publicPrezzi.TEMPOPUL = 0
      End If
      ' F42 is ARI.IA * ARI.NT * SpessoreCorrugato / 1e6 times ARI.NR and AQ7. AQ7 is 10 - ARI.PA
      ' but at least 5, and 5 when ARI.PA is below 0.1. Up to F42 100, 1 + 0.153 * F42 replaces
      ' the geometry formula. Example: 2000, 20, 40, ARI.NR 4 and ARI.PA 2.5 give 1.6 * 4 * 7.5 =
      ' 48, so J6 = 8.344.
      J6Min = 1
      J6Base = 8
      AL = 0.153
      AM = 0.063
      AN = 0.081
      AQ7 = 10 - ARI.PA
      If ARI.PA < 0.1 Then
         AQ7 = 5
      End If
      If AQ7 < 5 Then
         AQ7 = 5
      End If
      F42 = ARI.IA * ARI.NT * SpessoreCorrugato / 1000000 * ARI.NR * AQ7
      If ARI.Geometria = 1 Then
         J6 = J6Base + F42 * AM
      ElseIf ARI.Geometria = 10 Then
         J6 = J6Base + F42 * AM
      ElseIf ARI.Geometria = 2 Then
         J6 = J6Base + F42 * AN
      ElseIf ARI.Geometria = 3 Then
         J6 = J6Base + F42 * AN
      End If
      If F42 <= 100 Then
         J6 = J6Min + F42 * AL
      End If
      ' PerditaTubiCoppaH2O is 0.41 per NRighe tube plus J6.
      F254 = 0.41
      PerditaTubiCoppaH2O = NRighe * F254 + J6

      ' Geometry 10 with a 0.4 wall, like geometry 3 with 0.35 below, outside ED and CO and within
      ' the ARI.IA, ARI.NR and ARI.NC limits shown, counts ARI.NR * ARI.NT / 2 - ARI.NC tubes
      ' instead of NRighe. For example, 4 * 20 / 2 - 20 = 20 replaces 60.
      If ARI.Geometria = 10 And ARI.TubThick = 0.4F Then
         If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then

         Else
            If ARI.IA >= 320 And ARI.IA < 3541 And ARI.NR > 1 Then
               If ARI.NC <= ARI.NT * 2 Then
                  PerditaTubiCoppaH2O = (ARI.NR * ARI.NT / 2 - ARI.NC) * F254 + J6
               End If
            End If
         End If
      End If

      If ARI.Geometria = 3 And ARI.TubThick = 0.35F Then
         If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then

         Else
            If ARI.IA >= 320 And ARI.IA < 3541 And ARI.NR > 1 Then
               If ARI.NC <= ARI.NT * 2 Then
                  PerditaTubiCoppaH2O = (ARI.NR * ARI.NT / 2 - ARI.NC) * F254 + J6
               End If
            End If
         End If
      End If

      ' Categories "Cat. 1" to "Cat. 4" add one minute per tube of ARI.NR * ARI.NT. The same
      ' categories later require a non-zero publicPrezzi.ExtraPED or the error flag is raised.
      If ARI.CatPed = "Cat. 1" Or ARI.CatPed = "Cat. 2" Or ARI.CatPed = "Cat. 3" Or ARI.CatPed = "Cat. 4" Then
         F82 = 1
         PerditaTubiCoppaH2O = PerditaTubiCoppaH2O + ARI.NR * ARI.NT * F82
      Else
         'nop
      End If

      ' ParteFissOreBase per collector is 2 plus 0.44 per NColl below DiamCol 90, or 0.5 per NColl
      ' from 90 up.
      F254 = 2
      AL = 0.44
      AM = 0.5
      If publicPrezzi.DiamCol < 90 Then
         F36 = NColl * AL
         ParteFissOreBase = (F254 + F36) * publicPrezzi.NCol
      ElseIf publicPrezzi.DiamCol >= 90 Then
         F36 = NColl * AM
         ParteFissOreBase = (F254 + F36) * publicPrezzi.NCol
      End If

      ' For ED with distributors, PrezzoAttacI is (5 + 2.5 * ARI.NCGas) * ARI.NCGas, so 2 gives
      ' 20.
      If Trim(ARI.FunctionString) = "ED" Then
         If ARI.NC / ARI.NCGas = 1 Then
            PrezzoAttacI = 0
         Else
            F254 = 5
            F35 = 2.5
            F36 = ARI.NCGas * F35
            PrezzoAttacI = (F36 + F254) * ARI.NCGas
         End If
      Else
         PrezzoAttacI = 0
      End If

      ' J6 is worked out again because AL and AM were reused with other values for
      ' ParteFissOreBase; resetting the constants first yields the same J6 as before.
      J6Min = 1
      J6Base = 8
      AL = 0.153
      AM = 0.063
      AN = 0.081
      AQ7 = 10 - ARI.PA
      If ARI.PA < 0.1 Then
         AQ7 = 5
      End If

      If AQ7 < 5 Then
         AQ7 = 5
      End If

      F42 = ARI.IA * ARI.NT * SpessoreCorrugato / 1000000 * ARI.NR * AQ7

      If ARI.Geometria = 1 Then
         J6 = J6Base + F42 * AM
      ElseIf ARI.Geometria = 10 Then
         J6 = J6Base + F42 * AM
      ElseIf ARI.Geometria = 2 Then
         J6 = J6Base + F42 * AN
      ElseIf ARI.Geometria = 3 Then
         J6 = J6Base + F42 * AN
      End If
      If F42 <= 100 Then
         J6 = J6Min + F42 * AL
      End If

      ' OreTappeFat is 0.053 per tube of ARI.NR * ARI.NT, plus 1.8 and J6, with 5 more per
      ' ARI.NCGas for ED and CO. 80 tubes give 4.24 + 1.8 + J6.
      F254 = 1.8
      F35 = 0.053
      M4 = ARI.NR * ARI.NT
      F36 = M4 * F35
      OreTappeFat = F36 + F254 + J6

      If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
         OreTappeFat = OreTappeFat + 5 * ARI.NCGas
      End If

      ' Time is 1.71 per metre of twice (ARI.NT * SpessoreCorrugato + ARI.IA), plus 1. Adding 800
      ' and 2000 gives 5.6 m, so 9.576 + 1 = 10.576. It is zeroed for copper collectors and for ED
      ' and CO.
      F254 = 1
      F35 = 1.71 'FISSO TEMPO PER LA DEVIAZIONE SOTTO MANICOTTI
      F36 = (ARI.NT * SpessoreCorrugato + ARI.IA) * 2 / 1000 * F35
      TempoTaglio_manicotto = F36 + F254
      If ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
         TempoTaglio_manicotto = 0
      End If

      ' Protezioni runs once all material costs are known and before publicPrezzi.ExtraFlangeTot,
      ' ExtraPesoFlange, TEMPOSALDFLA and ExtraPED are read below, so those reads see what it
      ' leaves.
      Call ProtezioneSuperfic.Protezioni(ARI)

      TotalCostBat = TotalCostBat + publicPrezzi.ExtraFlangeTot
      publicPrezzi.PesoEffBatt = publicPrezzi.PesoEffBatt + publicPrezzi.ExtraPesoFlange
      PesoCoil = PesoCoil + publicPrezzi.ExtraPesoFlange

      If (ARI.CatPed = "Cat. 1" Or ARI.CatPed = "Cat. 2" Or ARI.CatPed = "Cat. 3" Or ARI.CatPed = "Cat. 4") Then
         If publicPrezzi.ExtraPED = 0 Then
            publicPrezzi.ErrPrezzo = "Si"
         End If
      End If
      ' Time groups are divided by their Rend factors. TempoColle and TempoColle2 differ only in
      ' OreMancolla versus OreMancolla2: TempoColle gives the labour cost, and TempoColle2 drives
      ' the sale price formulas.
      OreCarr = TTubiGrezziEq / Rend1
      OreMontFin = OreMont / Rend3
      OREMONTAGGIO = OreMancolla / Rend6 + S6 / Rend6 + publicPrezzi.TEMPOSALDFLA / Rend6 + PrezzoAtt / Rend6 + OREADATTORE / Rend6 + OREATTACCHI / Rend6 + X2Attrezzaggio / Rend6
      OreMontaggio2 = OreMancolla2 / Rend6 + S6 / Rend6 + publicPrezzi.TEMPOSALDFLA / Rend6 + PrezzoAtt / Rend6 + OREADATTORE / Rend6 + OREATTACCHI / Rend6 + X2Attrezzaggio / Rend6
      OREATTREZZ = Ilar / Rend2 + LungLD / 1 + TTBulloni / Rend4 + publicPrezzi.TEMPOPUL / Rend4
      OreCollegamento = PerditaTubiCoppaH2O / Rend7 + OreSaldInterne / Rend7 + ParteFissOreBase / Rend7 + PrezzoAttacI / Rend7 + OreTappeFat / Rend8
      OREATTTGAS = TempoTaglio_manicotto / Rend9
      TempoColle = OreCarr + OreMontFin + OREMONTAGGIO + OREATTREZZ + OreCollegamento + OREATTTGAS
      TempoColle2 = OreCarr + OreMontFin + OreMontaggio2 + OREATTREZZ + OreCollegamento + OREATTTGAS

      ' For example, 600 minutes at CostoOrario 30 cost 600 / 60 * 30 = 300.
      CostoManodopBatt = TempoColle / 60 * publicPrezzi.CostoOrario
      publicPrezzi.TotCostiBattCalc = TotalCostBat + CostoManodopBatt

      ARI.CoilWeight = PesoCoil

      ' Second error gate, catching flags raised by the collector and frame checks, the PED check
      ' and the protection call. It zeroes weights and totals and returns with ARI.Prezzo still 0
      ' from the reset.
      If publicPrezzi.ErrPrezzo = "Si" Then
         PesoCoil = 0
         publicPrezzi.PesoEffBatt = 0
         ARI.CoilWeight = PesoCoil
         TotalCostBat = 0
         publicPrezzi.TotCostiBattCalc = 0
         CostoManodopBatt = 0
         Costotot = 0
         Exit Sub
      End If

      ' With PMultiplier at 0, CoeffCor is the plain coefficient for the fin material. PMultiplier
      ' is set to MaggPrezzoMisto further down for the sale price.
      publicPrezzi.PMultiplier = 0
      If ARI.FinCod.MATER = 1 Then
         CoeffCor = publicPrezzi.CoeffCuAl * (1 - publicPrezzi.PMultiplier / 100)
      ElseIf ARI.FinCod.MATER = 2 Then
         CoeffCor = publicPrezzi.CoeffCuCu * (1 - publicPrezzi.PMultiplier / 100)
      ElseIf ARI.FinCod.MATER = 3 Then
         CoeffCor = publicPrezzi.CoeffCuCu * (1 - publicPrezzi.PMultiplier / 100)
      ElseIf ARI.FinCod.MATER = 4 Then
         CoeffCor = publicPrezzi.CoeffCuAluver * (1 - publicPrezzi.PMultiplier / 100)
      End If

      If spess_lamiera_fla = 0 Or ARI.PA < 0.1 Then
         publicPrezzi.TotCostiBattCalc = publicPrezzi.TotCostiBattCalc - CostoAlette
      End If

      ' This coefficient price, plus the ExtraPED term, becomes the final price for copper fins
      ' through Prez_EquivDpHc32, and it serves as the zero test near the end. For other fins it
      ' is replaced by the rounded CostoVenditaEuro.
      ARI.Prezzo = (publicPrezzi.TotCostiBattCalc + publicPrezzi.ExtraVictaulicTot) / CoeffCor
      ' ExtraPED is converted with CoeffPED: 100 with 0.8 adds 125. A zero CoeffPED is an error
      ' except for one specific user name.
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

      ' A zero CoeffThermoguard discards ExtraProtection, so the protection block below adds
      ' nothing.
      If publicPrezzi.ExtraProtection > 0 Then
         If publicPrezzi.CoeffThermoguard = 0 Then
            publicPrezzi.ExtraProtection = 0
         End If
      End If
      F39 = 0
      ' For fin materials 2 and 3 the price so far is copied here; the protection extra below is
      ' added to this copy.
      If ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
         Prez_EquivDpHc32 = ARI.Prezzo
      End If
      ' Unless the special name appears as user or customer, a six-space ARI.OutConnection zeroes
      ' the price. ErrPrezzo is not raised, so the exit check keeps the weights.
      If Not (Trim(ARI.REGISTRATION.User) = "CALVATRA" Or RTrim(ARI.REGISTRATION.Cliente) = "CALVATRA") Then
         If ARI.OutConnection = "      " Then
            ARI.Prezzo = 0
         End If
      End If

      ' Without fins, Pval is taken out of both reported weights.
      If spess_lamiera_fla = 0 Or ARI.PA < 0.1 Then
         PesoCoil = PesoCoil - Pval
         publicPrezzi.PesoEffBatt = PesoCoil
         ARI.CoilWeight = PesoCoil
      End If

      ' MaggPrezzoMisto is a percentage: each sale price is divided by (1 - value / 100), so 10
      ' turns 90 into 100.
      publicPrezzi.PMultiplier = publicPrezzi.MaggPrezzoMisto

      ' For geometry 10 and fin materials 1 and 4, FattSconto = 1 - 0.000219 * TotalCostBat with a
      ' floor of 0.94, reached near 274; TotalCostBat 200 gives 0.9562. Material is marked up 1.18
      ' or 1.2, TempoColle2 is priced at 26 per hour, and ARI.NR up to 4 adds 3 to 8 %. Copper
      ' fins use 1.25 without FattSconto.
      If ARI.Geometria = 10 Then                'Tubi=0.4 *0.5
         If ARI.FinCod.MATER = 1 Then
            FattSconto = 1 - 0.000219 * TotalCostBat
            If FattSconto < 0.94 Then
               FattSconto = 0.94
            End If
            CostoVenditaEuro = (TotalCostBat * 1.18 + TempoColle2 / 60 * 26.0) * FattSconto
            If ARI.NR <= 1 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.04
            ElseIf ARI.NR = 2 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.03
            ElseIf ARI.NR = 3 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.03
            ElseIf ARI.NR = 4 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.03
            End If
            CostoVenditaEuro = CostoVenditaEuro / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 4 Then
            FattSconto = 1 - 0.000219 * TotalCostBat
            If FattSconto < 0.94 Then
               FattSconto = 0.94
            End If
            CostoVenditaEuro = (TotalCostBat * 1.2 + TempoColle2 / 60 * 26.0) * FattSconto
            If ARI.NR <= 1 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.08
            ElseIf ARI.NR = 2 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.03
            ElseIf ARI.NR = 3 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.03
            ElseIf ARI.NR = 4 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.03
            End If
            CostoVenditaEuro = CostoVenditaEuro / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 2 Then  ' in rame
            CostoVenditaEuro = (TotalCostBat * 1.25 + TempoColle2 / 60 * 26) / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 3 Then  ' in rame INOX
            CostoVenditaEuro = (TotalCostBat * 1.25 + TempoColle2 / 60 * 26) / (1 - publicPrezzi.PMultiplier / 100)
         End If
      ElseIf ARI.Geometria = 1 Then                  'Tubi=0.6 *0.5
         If ARI.FinCod.MATER = 1 Then
            FattSconto = 1 - 0.00025 * TotalCostBat
            If FattSconto < 0.95 Then
               FattSconto = 0.95
            End If
            CostoVenditaEuro = (TotalCostBat * 1.17 + TempoColle2 / 60 * 26.5) * FattSconto
            If ARI.NR <= 1 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.08
            ElseIf ARI.NR = 2 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.02
            ElseIf ARI.NR = 3 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.03
            End If
            CostoVenditaEuro = CostoVenditaEuro / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 4 Then
            FattSconto = 1 - 0.00025 * TotalCostBat
            If FattSconto < 0.95 Then
               FattSconto = 0.95
            End If
            CostoVenditaEuro = (TotalCostBat * 1.2 + TempoColle2 / 60 * 26.5) * FattSconto
            If ARI.NR <= 1 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.08
            ElseIf ARI.NR = 2 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.02
            ElseIf ARI.NR = 3 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.03
            End If
            CostoVenditaEuro = CostoVenditaEuro / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 2 Then   'in rame
            CostoVenditaEuro = (TotalCostBat * 1.25 + TempoColle2 / 60 * 26.5) / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 3 Then  ' in rame INOX
            CostoVenditaEuro = (TotalCostBat * 1.25 + TempoColle2 / 60 * 26.5) / (1 - publicPrezzi.PMultiplier / 100)
         End If
      ElseIf ARI.Geometria = 2 Then      '0.3 lineare*0.3
         If ARI.FinCod.MATER = 1 Then
            FattSconto = 1 - 0.00025 * TotalCostBat
            If FattSconto < 0.93 Then
               FattSconto = 0.93
            End If
            CostoVenditaEuro = (TotalCostBat * 1.16 + TempoColle2 / 60 * 24) * FattSconto
            If ARI.NR <= 1 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.08
            ElseIf ARI.NR = 2 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.05
            End If
            CostoVenditaEuro = CostoVenditaEuro / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 4 Then
            FattSconto = 1 - 0.00025 * TotalCostBat
            If FattSconto < 0.93 Then
               FattSconto = 0.93
            End If
            CostoVenditaEuro = (TotalCostBat * 1.16 + TempoColle2 / 60 * 24) * FattSconto
            If ARI.NR <= 1 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.08
            ElseIf ARI.NR = 2 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.05
            End If
            CostoVenditaEuro = CostoVenditaEuro / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 2 Then  'in rame
            CostoVenditaEuro = (TotalCostBat * 1.25 + TempoColle2 / 60 * 24) / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 3 Then  'in INOXrame
            CostoVenditaEuro = (TotalCostBat * 1.25 + TempoColle2 / 60 * 24) / (1 - publicPrezzi.PMultiplier / 100)
         End If
      ElseIf ARI.Geometria = 3 Then '0.3*0.3 sfalsata
         If ARI.FinCod.MATER = 1 Then ' in alluminio
            FattSconto = 1 + 0.00045 * ARI.IA
            If FattSconto > 1.18 Then
               FattSconto = 1.18
            End If
            F255 = 1 - ARI.NT * 0.006
            If F255 < 0.8 Then
               F255 = 0.8
            End If

            FattSconto = FattSconto * F255
            If FattSconto > 1.15 Then
               FattSconto = 1.15
            End If
            CostoVenditaEuro = TotalCostBat * 1.1 * FattSconto + TempoColle2 / 60 * 24 * F255
            If ARI.NR <= 1 Then
               ' For ARI.NR up to 3, F255 is reused as a length factor around ARI.IA 2000. ARI.NR
               ' 1 with ARI.IA 3000 gives 1.048; shorter ARI.IA floors at 1, or at 0.98 for ARI.NR
               ' 2.
               F255 = 1 + 0.000048 * (ARI.IA - 2000)
               If F255 < 1 Then
                  F255 = 1
               End If
               CostoVenditaEuro = CostoVenditaEuro * 1.07 * F255
            ElseIf ARI.NR = 2 Then
               F255 = 1 + 0.000033 * (ARI.IA - 2000)
               If F255 < 0.98 Then
                  F255 = 0.98
               End If
               CostoVenditaEuro = CostoVenditaEuro * 1.02 * F255
            ElseIf ARI.NR = 3 Then
               F255 = 1 + 0.000033 * (ARI.IA - 2000)
               If F255 < 1 Then
                  F255 = 1
               End If
               CostoVenditaEuro = CostoVenditaEuro * 1 * F255
            ElseIf ARI.NR = 4 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.01
            End If
            CostoVenditaEuro = CostoVenditaEuro / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 4 Then
            FattSconto = 1 + 0.00045 * ARI.IA
            If FattSconto > 1.18 Then
               FattSconto = 1.18
            End If
            F255 = 1 - ARI.NT * 0.007
            If F255 < 0.8 Then
               F255 = 0.8
            End If
            FattSconto = FattSconto * F255
            If FattSconto > 1.15 Then
               FattSconto = 1.15
            End If
            CostoVenditaEuro = TotalCostBat * 1.11 * FattSconto + TempoColle2 / 60 * 24.0 * F255
            If ARI.NR <= 1 Then
               F255 = 1 + 0.000048 * (ARI.IA - 2000)
               If F255 < 1 Then
                  F255 = 1
               End If
               CostoVenditaEuro = CostoVenditaEuro * 1.07 * F255
            ElseIf ARI.NR = 2 Then
               F255 = 1 + 0.000033 * (ARI.IA - 2000)
               If F255 < 0.98 Then
                  F255 = 0.98
               End If
               CostoVenditaEuro = CostoVenditaEuro * 1.02 * F255
            ElseIf ARI.NR = 3 Then
               F255 = 1 + 0.000033 * (ARI.IA - 2000)
               If F255 < 1 Then
                  F255 = 1
               End If
               CostoVenditaEuro = CostoVenditaEuro * 1 * F255
            ElseIf ARI.NR = 4 Then
               CostoVenditaEuro = CostoVenditaEuro * 1.01
            End If
            CostoVenditaEuro = CostoVenditaEuro / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 2 Then
            CostoVenditaEuro = (TotalCostBat * 1.25 + TempoColle2 / 60 * 26) / (1 - publicPrezzi.PMultiplier / 100)
         ElseIf ARI.FinCod.MATER = 3 Then
            CostoVenditaEuro = (TotalCostBat * 1.25 + TempoColle2 / 60 * 26) / (1 - publicPrezzi.PMultiplier / 100)
         End If
      End If

      ' Without fins, the geometry-specific price is replaced by one formula with a 1.18 markup,
      ' 26 per hour and no FattSconto.
      If spess_lamiera_fla = 0 Or ARI.PA < 0.1 Then
         CostoVenditaEuro = (TotalCostBat * 1.18 + TempoColle2 / 60 * 26.0) / (1 - publicPrezzi.PMultiplier / 100)
         CostoVenditaEuro = CostoVenditaEuro - CostoAlette
      End If
      ' ExtraProtection with a zero CoeffTratSuperficiale is an error and zeroes the price.
      ' Otherwise ExtraProtection / CoeffTratSuperficiale plus TraspVernEuroCad is added to the
      ' copper copy or to CostoVenditaEuro.
      If publicPrezzi.ExtraProtection > 0 Then
         If publicPrezzi.CoeffTratSuperficiale = 0 Then
            publicPrezzi.ExtraProtection = 0
            publicPrezzi.ErrPrezzo = "Si"
            CostoVenditaEuro = 0
            ARI.Prezzo = 0
         Else
            If ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
               Prez_EquivDpHc32 = Prez_EquivDpHc32 + publicPrezzi.ExtraProtection / publicPrezzi.CoeffTratSuperficiale + publicPrezzi.TraspVernEuroCad
            Else
               CostoVenditaEuro = CostoVenditaEuro + publicPrezzi.ExtraProtection / publicPrezzi.CoeffTratSuperficiale + publicPrezzi.TraspVernEuroCad
            End If
         End If
      End If

      ' ED and CO allow ARI.NCGas up to 2, and other functions up to 1; beyond that, price and
      ' weight are zeroed without raising ErrPrezzo. The special user name skips this check.
      If Trim(ARI.REGISTRATION.User) = "CALVATRA" Then
         'do nothing
      ElseIf Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
         If ARI.NCGas > 2 Then
            ARI.Prezzo = 0
            ARI.CoilWeight = 0
         End If
      Else
         If ARI.NCGas > 1 Then
            ARI.Prezzo = 0
            ARI.CoilWeight = 0
         End If
      End If

      ' A price zeroed by a check above stays zero; on an error the weights are zeroed as well.
      If ARI.Prezzo = 0 Then
         If publicPrezzi.ErrPrezzo = "Si" Then
            publicPrezzi.PesoEffBatt = 0
            ARI.CoilWeight = 0
         End If
         Exit Sub
      End If

      If spess_lamiera_fla = 0 Or ARI.PA < 0.1 Then
         TotalCostBat = TotalCostBat - CostoAlette
         Pval = 0
         CostoAlette = 0
      End If

      ' Int(x) + 1 moves up to the next whole unit and adds one even to whole values: 123.4 gives
      ' 124, and 123.0 also gives 124.
      If ARI.FinCod.MATER = 2 Or ARI.FinCod.MATER = 3 Then
         ARI.Prezzo = Int(Prez_EquivDpHc32) + 1
      Else
         ARI.Prezzo = Int(CostoVenditaEuro) + 1
      End If

      ' For all customers but one name, ARI.Dati.ConstrOpt1 "8" or "9" with ARI.PA above 1,
      ' ARI.FluidoInt 1, 5 or 7, fin material 1 and tube material 1 or 2 divides the price by 0.95
      ' and rounds up again. A price of 100 becomes 105.26, then 106.
      If Trim(ARI.REGISTRATION.Cliente) <> "SYTAVO" Then
         If ARI.Dati.ConstrOpt1 = "8" Or ARI.Dati.ConstrOpt1 = "9" Then
            If ARI.PA > 1 Then
               If (ARI.FluidoInt = 1 Or ARI.FluidoInt = 5 Or ARI.FluidoInt = 7) And ARI.FinCod.MATER = 1 _
                And (ARI.TubMat = 1 Or ARI.TubMat = 2) Then
                  ARI.Prezzo = ARI.Prezzo / 0.95
                  ARI.Prezzo = Int(ARI.Prezzo + 1)
               End If
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' For ED and CO, sets publicPrezzi.TEMPOPUL to 10 per tube of ARI.NR * ARI.NT plus 4 per tube
   ''' per metre of ARI.IA, over 60; other functions get 0. ARI.NR 4, ARI.NT 20 and ARI.IA 2000 give
   ''' (800 + 640) / 60 = 24. PrezzoBattCu adds it, divided by Rend4, to OREATTREZZ.
   ''' </summary>
   Public Shared Sub PuliziaTubiFreon(ByRef ARI As AriType.Aridata)
      Dim T12 As Single
      Dim T13 As Single
      If Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO" Then
         T12 = 10
         T13 = 4
         publicPrezzi.TEMPOPUL = (ARI.NR * ARI.NT * T12 + ARI.IA / 1000 * ARI.NR * ARI.NT * T13) / 60
      Else
         publicPrezzi.TEMPOPUL = 0
      End If
   End Sub

End Class
