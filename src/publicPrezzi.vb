''' <summary>
''' Loads one customer's price table into module-wide public variables, which hold pricing
''' parameters, costs and intermediate results. LetturaCod first reallocates most arrays of
''' ExtraPrz. It then opens the fixed-record table whose file name is built from VL1 and the
''' customer code, and reads records 1 to 12 in order, then record 14, one at a time into the shared
''' buffer MyRecordTab. Each record is cut into 7-character columns with Mid and parsed with Val.
''' The results go into scalar price and coefficient fields or into the 1-based arrays of ExtraPrz.
''' A few fields get floors or defaults when their column is blank, and the currency codes and
''' exchange rate are written back into the caller's Aridata.
''' </summary>
Public Module publicPrezzi


    ''' <summary>
    ''' Filled by LetturaCod, which reallocates most of its arrays and writes them from index 1
    ''' upward. Index 0, and any slot the table does not supply, reads as 0 after each call.
    ''' </summary>
    Public ExtraPrz As ExtraPrzVals
    ''' <summary>
    ''' LetturaCod sets this group from record 2, except AlettaAlMg25. Each value is one 7-character
    ''' column parsed with Val, so a blank column gives 0.
    ''' </summary>
    Public AlettaAl12 As Single
    Public AlettaAl15 As Single
    Public AlettaAl20 As Single
    Public AlettaAl25 As Single
    Public AlettaAluver15 As Single
    Public AlettaAluver25 As Single
    Public AlettaAlMg As Single
    Public AlettaAlMg25 As Single
    Public AlettaCu12 As Single
    Public AlettaCu20 As Single
    Public AlettaAl12_P3012 As Single
    Public AlettaAl23_P3012 As Single
    Public AlettaA30415 As Single
    Public AlettaA31615 As Single
    Public AlettaFe15 As Single
    ''' <summary>
    ''' Read from record 5, columns starting at 134, 141 and 148. The record order is StagnaBatt,
    ''' StagnaTubi, StagnAlette, which differs from the declaration order here.
    ''' </summary>
    Public StagnaBatt As Single
    Public StagnAlette As Single
    Public StagnaTubi As Single
    ''' <summary>
    ''' Read from record 5 at character 225, between CoeffInox (218) and CoeffCuAl (232).
    ''' </summary>
    Public MaggPrezzoMisto As Single
    Public MoltiplMaggCost As Single 'maggiorazione % per ottenere altri costi (attacchi saldPUN=0.5/,valvole e inserim 15%, trasporti ESW=30%, imballi ?
    ''' <summary>
    ''' Read from record 6 at character 204, next to MoltiplMaggCost at 211.
    ''' </summary>
    Public CostoOrario As Single
    Public CostoNiplo As Single
    ''' <summary>
    ''' The five MoltiplPass values come from five consecutive columns of record 6, starting at 169,
    ''' 176, 183, 190 and 197.
    ''' </summary>
    Public MoltiplPass16 As Single '1,2
    Public MoltiplPass20 As Single '1,3
    Public MoltiplPass25 As Single '1,3
    Public MoltiplPass30 As Single '1,4
    Public MoltiplPass40 As Single  '1,5
    ''' <summary>
    ''' Read from record 6 at character 225. The column at 218, between MoltiplMaggCost and this
    ''' one, is not read.
    ''' </summary>
    Public MoltipCliente As Single ' x clienti senza sconto
    Public PrezzoListinoVecchio As Single '... euro / m2
    ''' <summary>
    ''' DopCircFix and DopCircVar are adjacent columns of record 6, at 120 and 127.
    ''' </summary>
    Public DopCircFix As Single
    Public DopCircVar As Single
    ''' <summary>
    ''' Read from record 7. Column 1 goes to the Al weight, column 2 (start 8) to the Cu weight and
    ''' column 3 (start 15) to the Aluver weight, so the file order is not the declaration order.
    ''' </summary>
    Public PesoAlettAl015x60x30 As Single
    Public PesoAlettAluver015x60x30 As Single
    Public PesoAlettCu012x60x30 As Single
    ''' <summary>
    ''' Read from record 7 at 134, 141 and 155 respectively. The column at 148 is skipped. All three
    ''' are stored as read, not converted to multipliers.
    ''' </summary>
    Public SfridAlette As Single
    Public SfridTubiCu As Single
    Public SfridTubiFe As Single
    ''' <summary>
    ''' LetturaCod never assigns this field, so it keeps whatever value it already had.
    ''' </summary>
    Public Tubo58CuRif As Single  'riferimento x calcolo superfici frontali
    ''' <summary>
    ''' The tube prices here come from record 1. Only Tubo58CuRif is left out.
    ''' </summary>
    Public Tubo12x035Cu As Single
    Public Tubo12x050Cu As Single
    Public Tubo12x070Cu As Single
    Public Tubo58x15Fe As Single
    Public Tubo58x04Cu As Single
    Public Tubo58x05Cu As Single
    Public Tubo58x07Cu As Single
    Public Tubo58x10Cu As Single
    Public Tubo58x10A304 As Single
    Public Tubo58x06A304 As Single
    Public Tubo58x10A316 As Single
    Public Tubo58x06A316 As Single
    ''' <summary>
    ''' LetturaCod assigns none of the fields from here through PMultiplier.
    ''' </summary>
    Public Tubo58x89Titanio As Single
    Public ColleCostoTitanio As Single
    Public Tubo58x10CuNi10 As Single
    Public Tubo58x125CuNi10 As Single
    Public Tubo58x10CuNi30 As Single
    Public Tubo58x125CuNi30 As Single
    Public ColleCostoCuNi10 As Single
    Public ColleCostoCuNi30
    Public PMultiplier As Single

    ''' <summary>
    ''' One table record. VBFixedString(400) makes FileGet transfer exactly 400 characters into
    ''' astr. This matches the record length given to FileOpen, so record n begins at offset
    ''' (n-1)*400 in the file.
    ''' </summary>
    Public Structure RecordTab
        <VBFixedString(400)>
        Public astr As String
    End Structure
    ''' <summary>
    ''' Single buffer shared by every read. Each FileGet in LetturaCod overwrites it, so every
    ''' column of a record has to be parsed before the next FileGet.
    ''' </summary>
    Public MyRecordTab As RecordTab

    ''' <summary>
    ''' VBFixedArray(n) only fixes the bounds 0..n that file I/O would use for this structure. The
    ''' arrays themselves stay unallocated until ReDim, which LetturaCod does for most of them.
    ''' </summary>
    Public Structure ExtraPrzVals
        <VBFixedArray(9)>
        Public CostoLAM() As Single
        ''' <summary>
        ''' Read raw from record 7 at character 169, unlike ColleSFRIDO, which is turned into a
        ''' multiplier.
        ''' </summary>
        Public SfridTelai As Single
        <VBFixedArray(11)>
        Public ColleCOSTFE() As Single
        <VBFixedArray(11)>
        Public ColleCOSTASTM() As Single
        <VBFixedArray(10)>
        Public ColleCOSTCU() As Single
        <VBFixedArray(11)>
        Public ColleCOST304() As Single
        <VBFixedArray(11)>
        Public ColleCOST316() As Single
        <VBFixedArray(11)>
        Public FLGFePiane() As Single
        <VBFixedArray(11)>
        Public FLGFeASA() As Single
        <VBFixedArray(11)>
        Public FLGFeColl() As Single
        <VBFixedArray(11)>
        Public FLGFeFil() As Single
        <VBFixedArray(11)>
        Public FLG304Piane() As Single
        <VBFixedArray(11)>
        Public FLG304ASA() As Single
        <VBFixedArray(11)>
        Public FLG304Coll() As Single
        <VBFixedArray(11)>
        Public FLG304Fil() As Single
        <VBFixedArray(11)>
        Public FLG316Piane() As Single
        <VBFixedArray(11)>
        Public FLG316ASA() As Single
        <VBFixedArray(11)>
        Public FLG316Coll() As Single
        <VBFixedArray(11)>
        Public FLG316Fil() As Single
        <VBFixedArray(5)>
        Public PED() As Single
        <VBFixedArray(9)>
        Public CUCARTELL() As Single
        <VBFixedArray(11)>
        Public SALDFLANG() As Single
        Public COSTMI As Single
        ''' <summary>
        ''' Stored as a multiplier, not a percentage: a column value of 5 becomes 5 / 100 + 1 =
        ''' 1.05, and a blank column gives 1.
        ''' </summary>
        Public ColleSFRIDO As Single
        ''' <summary>
        ''' Filled with constants for indexes 1 to 8 in LetturaCod, not read from the table. The
        ''' matching entries of ColleSPESSCU come from the same block.
        ''' </summary>
        <VBFixedArray(11)>
        Public ColleSPESSFE() As Single
        <VBFixedArray(9)>
        Public ColleSPESSCU() As Single
        <VBFixedArray(9)>
        Public BocchelliOt() As Single
        ''' <summary>
        ''' LetturaCod neither reallocates nor fills SetBullGuar or DistribInox, so their contents
        ''' come only from outside this procedure.
        ''' </summary>
        <VBFixedArray(5)>
        Public SetBullGuar() As Single
        <VBFixedArray(19)>
        Public Distributori() As Single
        <VBFixedArray(19)>
        Public DistribInox() As Single
    End Structure


#Region "PARAMETRI  e TEMPI standard su .other"
    'vedi X305
    ' ----------------parámetros de cálculo  (X401.BS  o  X403.BS  o  X404.BS  o X408.BS) -------

    Public InDataFrameMat As Integer   ' X401
    Public InDataCollMat As Integer    '  X404
    Public InDataFlang As Integer      '  X405
    Public InDataCFlang As Integer     '    ?
    Public InDataBulDadiGuarn As Integer    ' X406
    Public InDataProtection As Integer      '   ?
    Public InDataStagnatura As Integer  '   X408

    'ARRIVA AL 10 di AriMat
    Public VL1 As String

    Public ExtraPED As Single
    Public ExtraColCu As Single
    Public ExtraFlangeTot As Single
    Public ExtraTelaioTot As Single
    Public ExtraProtection As Single
    Public CostoExtraNipli As Single
    ''' <summary>
    ''' CostoAttFe5 and CostoAttInox5 are read from record 6 at 71 and 64 respectively, so the Inox
    ''' column comes first in the file.
    ''' </summary>
    Public CostoAttFe5 As Single
    Public CostoAttInox5 As Single
    Public TEMPOPUL As Single

    Public TotPesoFlange As Single
    Public TotPesoControFlange As Single
    Public TotPesoSetBulloni As Single
    Public ExtraPesoFlange As Single

    '''''''''''''''''''''''''''''''''''''''''''''''''''''Nuova gestione listini prezzo flange
    Public CodiceListino As String 'inged. della valutaz.senza log.
    Public ExtraVictaulicTot As Single   'non utilizzata

    'gestione costo giunto victaulic x collettori
    Public ExtraPesoVictaulic As Single  'nome errato da cambiare con PesoGiunto
    Public PesoGrooved As Single
    Public PesoGiunto As Single
    Public CostoGrooved As Single
    Public CostoGiunto As Single

    'variables  from arimat
    Public PERCFORC As String
    Public MatCol As String
    Public DiamCol As Single
    Public DiamInch As String
    Public SpessCol As Single
    Public NCol As Single
    Public TipoAtt As String
    Public TipoFlange As String
    Public MatFlange As String
    Public CostoFlange As Single
    Public TotCostoFlange As Single   'spostata da AriMat funzione Flange
    Public TipoControFlange As String
    Public MatControFlange As String
    Public CostoCFlange As Single
    Public TEMPOSALDFLA As Single
    Public TotCostoControFlangeange As Single
    Public TotCostoSetBulloni As Single
    Public TipoBulDadiGuarn As String
    Public MatTelaio As String
    Public PesoEffBatt As Single

    ''' <summary>
    ''' Read from record 6 at character 8. The first column of that record is not read.
    ''' </summary>
    Public LavCadCurva As Single
    ''' <summary>
    ''' Read from record 5 at character 204, right after TempoCadCirc at 197.
    ''' </summary>
    Public CostoTranc As Single
    ''' <summary>
    ''' Only CostoLegaTubi, CostoLegaColl and the CostoLegaCuF10 to CostoLegaAg70 values are loaded,
    ''' from record 5 at 64 to 106. CostoLegaBrasTubi and CostoLegaCollettori are not assigned
    ''' there.
    ''' </summary>
    Public CostoLegaBrasTubi As Single 'tppo lega usato per brasatura tubi
    Public CostoLegaTubi As Single 'costo di conferimento
    Public CostoLegaCollettori As Single 'tppo lega usato per brasatura collettori e coll-tubi
    Public CostoLegaColl As Single 'costo di conferimento
    Public CostoLegaCuF10 As Single
    Public CostoLegaAg20 As Single
    Public CostoLegaAg40 As Single
    Public CostoLegaAg50 As Single
    Public CostoLegaAg70 As Single
    Public TempoCadCirc As Single
    ''' <summary>
    ''' Both capillary prices come from the tail of record 3, at characters 211 and 218, after the
    ''' collector price blocks.
    ''' </summary>
    Public CostoCapillCu As Single
    Public CostoCapillInox As Single
    Public CostoNC As Single
    Public ErrPrezzo As String
    Public TotPesiBattSTD As Single
    Public TotCostiBattSTD As Single
    Public CostoSTD As Single
    Public TempoLavBattSTD As Single
    Public TempoFissoBattSTD As Single
    Public TotLavBattSTD As Single
    Public TotCostiBattCalc As Single

    ''' <summary>
    ''' From record 5: CoeffFe at 211, CoeffInox at 218, CoeffCuAl at 232, CoeffCuAluver at 239,
    ''' CoeffCuCu at 246. CoeffPED and CoeffZALLANIX come from record 8. The remaining coefficients
    ''' in this list are not loaded by LetturaCod.
    ''' </summary>
    Public CoeffCuAl As Single
    Public CoeffFe As Single
    Public CoeffInox As Single
    Public CoeffTitanio As Single
    Public CoeffCuAluver As Single
    Public CoeffCuCu As Single
    Public CoeffCuAlMg25 As Single
    Public CoeffCosti As Single
    Public CoeffPED As Single
    Public CoeffZALLANIX As Single
    ''' <summary>
    ''' The three per-area prices and FISSO come from record 8. Each is raised to a fixed floor when
    ''' the column is blank or too small.
    ''' </summary>
    Public EuroM2 As Single
    Public EuroM2SFmax2 As Single
    Public EuroM2SFplus As Single
    Public FISSO As Single
    ''' <summary>
    ''' Record 8, characters 99 and 106. Each defaults to 120 or 200 only when the parsed value is
    ''' exactly 0.
    ''' </summary>
    Public TrasportoSpavi As Single
    Public TrasportoDonelli As Single
    ''' <summary>
    ''' The four coating coefficients come from record 8 at 148 to 169 and default to 0.75 only when
    ''' they parse to 0. CoeffTratSuperficiale is not loaded.
    ''' </summary>
    Public CoeffThermoguard As Single
    Public CoeffBlygoldXT As Single
    Public CoeffEnergyGuard As Single
    Public CoeffHeresite As Single
    Public CoeffTratSuperficiale As Single
    Public MaggFissaNetta As Single

    Public TraspVernEuroCad As Single
    Public kgTubi As Single
    Public kgNastro As Single
    Public kgLamiera As Single
    Public kgCollettori As Single 'passata a Public,usata in TotRicarico
    ''' <summary>
    ''' Holds the same record 7 column as ExtraPrz.ColleSFRIDO, but as the raw percentage: 5 stays 5
    ''' here, while ColleSFRIDO becomes 1.05.
    ''' </summary>
    Public SfridoColl As Single
    Public ProtezSuperficiale As Boolean
    Public NoCoeffPrezzo As Boolean

    'Flag selezione tipo calcolo batteria; ad oggi devono partire solo il 5 ed il 6
    'TipoCalcolo=0 oppure non impostato---> nessun tipo di calcolo
    'TipoCalcolo=1 ADPI-G
    'TipoCalcolo=2 ???
    'TipoCalcolo=3 ???
    'TipoCalcolo=4 ???
    'TipoCalcolo=5 2///
    'TipoCalcolo=6 3///
    Public TipoCalcolo As Integer

    'FLAG nome applicazione
    'Appunto (IMPORTANTE) cambiando nome applicazione in .other cambiare il nome
    'dell'applicazione in questa variabile
    '#####################################################################
    Public NomeApplicazione As String

    Public ErrorInput As String

    'Utilizzo lamiera nera
    Public FianchiLamieraNera As Boolean
    Public PrezziNuovi As Boolean

#End Region

    'this module reads the vars used in costi.vb

    Public NCent As Single
    Public nTubiTot As Single
    Public PesoTubi As Single
    Public CostoT As Single
    Public CostoTotTubi As Single
    Public PassoTubi As Single
    Public PassoRanghi As Single
    Public SpesAl As Single
    Public PesoNastro As Single
    Public CostoNastro As Single
    Public TotCostoAlette As Single
    Public PesoCol As Single
    Public CostoCol As Single
    Public TotCostoCol As Single
    Public TotCostoBocchelli As Single
    Public PesoColl As Single
    Public PesoCollUsc As Single
    Public LungCap As Single
    Public CostoBocchello As Single
    Public CostoDistributori As Single
    Public TotCostoDistributori As Single
    Public PesoCapill As Single
    Public TotCostoCapillari As Single
    Public SpessS As Single
    Public SpessP As Single
    Public SpessC As Single
    Public PesoTel As Single
    Public CostoLAM As Single
    Public CostoTel As Single
    Public SpesCurve As Single
    Public NCurve As Single
    Public PesoCurve As Single
    Public CostoTCurve As Single
    Public CostoCurve As Single
    Public SpesTubiInn As Single
    Public PesoTubiInn As Single
    Public CostoTInn As Single
    Public CostoTubiInn As Single
    Public NBrasT As Single
    Public PesoLegaT As Single
    Public TotCostoLegaTubi As Single
    Public NBrasC As Single
    Public PesoLegaC As Single
    Public TotCostoLegaColl As Single
    Public CostoStagnTubi As Single
    Public CostoStagnAlette As Single
    Public CostoStagnBatt As Single
    Public TotPesiBattCalc As Single
    Public TotMatBattCalc As Single
    Public TotLavBattCalc As Single
    Public TEMPOTOTLAV As Single
    Public CoeffConsuntivo As Single
    Public NCOLPI As Single
    Public TTRANC As Single
    Public EFF11 As Single
    Public totMinuti As Single
    Public TTAGLTUBI As Single
    Public EFF12 As Single
    Public TCOSTCURV As Single
    Public TEMPOLAVTEL As Single
    Public EFF21 As Single
    Public TEMPOCOLL As Single
    Public EFF31 As Single
    Public TEMPOFIL As Single
    Public TempoSaldatBoccOt As Single
    Public TEMPOSALDMANIC As Single
    Public TEMPOCHIUS As Single
    Public TEMPODISTR As Single
    Public TEMPOPETT As Single
    Public TPETT As Single
    Public EFF32 As Single
    Public TEMPOASS As Single
    Public EFF22 As Single
    Public TEMPOSALD As Single
    Public TEMPOINSCOL As Single
    Public TEMPOINSDISTR As Single
    Public TEMPOPROVA As Single
    Public EFF33 As Single
    Public TEMPOVERN As Single
    Public EFF34 As Single

    ''' <summary>
    ''' Fills the module's globals and ExtraPrz from the customer's table. Column k of a record
    ''' starts at character 1 + 7*(k-1); for example, start 64 is column 10. Val reads the leading
    ''' number with '.' as the decimal separator and returns 0 for blank or non-numeric text. ARI is
    ''' ByRef because VALUTA, VALUTA1 and Cambio are written back into the caller's data. There is
    ''' no error handling: an I/O exception propagates to the caller after the ReDim block has
    ''' already reset the arrays.
    ''' </summary>
    Sub LetturaCod(ByRef ARI As AriType.Aridata)

        'this module reads the vars used in costi.vb
        'vers. 15/11/2008       
        ReDim ExtraPrz.ColleCOSTFE(11)
        ReDim ExtraPrz.ColleCOSTCU(10)
        ReDim ExtraPrz.ColleCOSTASTM(11)
        ReDim ExtraPrz.ColleCOST304(11)
        ReDim ExtraPrz.ColleCOST316(11)
        ReDim ExtraPrz.BocchelliOt(9)
        ReDim ExtraPrz.Distributori(18)
        ReDim ExtraPrz.FLGFePiane(11)
        ReDim ExtraPrz.FLGFeASA(11)
        ReDim ExtraPrz.FLGFeColl(11)
        ReDim ExtraPrz.FLGFeFil(11)
        ReDim ExtraPrz.FLG304Piane(11)
        ReDim ExtraPrz.FLG304ASA(11)
        ReDim ExtraPrz.FLG304Coll(11)
        ReDim ExtraPrz.FLG304Fil(11)
        ReDim ExtraPrz.FLG316Piane(11)
        ReDim ExtraPrz.FLG316ASA(11)
        ReDim ExtraPrz.FLG316Coll(11)
        ReDim ExtraPrz.FLG316Fil(11)
        ReDim ExtraPrz.CostoLAM(9)
        ReDim ExtraPrz.SALDFLANG(11)
        ReDim ExtraPrz.ColleSPESSFE(11)
        ReDim ExtraPrz.ColleSPESSCU(9)
        ReDim ExtraPrz.CUCARTELL(9)
        ReDim ExtraPrz.PED(5)

        ' Releases file number 2 in case an earlier call ended with an exception while the table
        ' was open. This lets the FileOpen below reuse the number.
        FileClose(2)
        ' The table is opened in random access, read-only and shared mode, with record length 400
        ' to match RecordTab. RTrim strips only trailing padding from the customer code. For
        ' example, a code of 'C01' followed by spaces gives VL1 & 'C01.TAB'.
        FileOpen(2, VL1 & RTrim(ARI.REGISTRATION.Cliente) & ".TAB", OpenMode.Random, OpenAccess.Read, OpenShare.Shared, 400)
        ' Record 1 holds tube prices. The code uses columns 2 to 4 (starts 8, 15, 22), 7 to 10 (43
        ' to 64), 20 (134), 28 and 29 (190, 197), and 33 and 34 (225, 232). The other columns are
        ' ignored.
        FileGet(2, MyRecordTab, 1)

        '--------------------------------------------------------------Tubi
        Tubo12x035Cu = Val(Mid(MyRecordTab.astr, 8, 7))
        Tubo12x050Cu = Val(Mid(MyRecordTab.astr, 15, 7))
        Tubo12x070Cu = Val(Mid(MyRecordTab.astr, 22, 7))
        Tubo58x04Cu = Val(Mid(MyRecordTab.astr, 43, 7))
        Tubo58x05Cu = Val(Mid(MyRecordTab.astr, 50, 7))
        Tubo58x07Cu = Val(Mid(MyRecordTab.astr, 57, 7))
        Tubo58x10Cu = Val(Mid(MyRecordTab.astr, 64, 7))
        Tubo58x15Fe = Val(Mid(MyRecordTab.astr, 134, 7))
        Tubo58x10A304 = Val(Mid(MyRecordTab.astr, 190, 7))
        Tubo58x06A304 = Val(Mid(MyRecordTab.astr, 197, 7))
        Tubo58x10A316 = Val(Mid(MyRecordTab.astr, 225, 7))
        Tubo58x06A316 = Val(Mid(MyRecordTab.astr, 232, 7))

        '--------------------------------------------------------------Alette
        FileGet(2, MyRecordTab, 2)
        AlettaAl12 = Val(Mid(MyRecordTab.astr, 1, 7))
        AlettaAl15 = Val(Mid(MyRecordTab.astr, 8, 7))
        AlettaAl20 = Val(Mid(MyRecordTab.astr, 15, 7))
        AlettaAl25 = Val(Mid(MyRecordTab.astr, 22, 7))
        AlettaAlMg = Val(Mid(MyRecordTab.astr, 43, 7))
        AlettaAluver15 = Val(Mid(MyRecordTab.astr, 50, 7))
        AlettaAluver25 = Val(Mid(MyRecordTab.astr, 57, 7))
        AlettaCu12 = Val(Mid(MyRecordTab.astr, 64, 7))
        AlettaCu20 = Val(Mid(MyRecordTab.astr, 64, 7))
        AlettaA30415 = Val(Mid(MyRecordTab.astr, 106, 7))        '30415 come aletta
        AlettaA31615 = Val(Mid(MyRecordTab.astr, 113, 7))        '31615 come aletta
        AlettaFe15 = Val(Mid(MyRecordTab.astr, 120, 7))

        AlettaAl12_P3012 = Val(Mid(MyRecordTab.astr, 183, 7))
        AlettaAl23_P3012 = Val(Mid(MyRecordTab.astr, 190, 7))

        '------------------------------------------------- costi coll terminali
        FileGet(2, MyRecordTab, 3)
        ExtraPrz.ColleCOSTFE(1) = Val(Mid(MyRecordTab.astr, 1, 7))
        ExtraPrz.ColleCOSTFE(2) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.ColleCOSTFE(3) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.ColleCOSTFE(4) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.ColleCOSTFE(5) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.ColleCOSTFE(6) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.ColleCOSTFE(7) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.ColleCOSTFE(8) = Val(Mid(MyRecordTab.astr, 15, 7))
        ExtraPrz.ColleCOSTFE(9) = Val(Mid(MyRecordTab.astr, 15, 7))
        ExtraPrz.ColleCOSTFE(10) = Val(Mid(MyRecordTab.astr, 22, 7))

        ExtraPrz.ColleCOSTASTM(1) = Val(Mid(MyRecordTab.astr, 57, 7))
        ExtraPrz.ColleCOSTASTM(2) = Val(Mid(MyRecordTab.astr, 64, 7))
        ExtraPrz.ColleCOSTASTM(3) = Val(Mid(MyRecordTab.astr, 64, 7))
        ExtraPrz.ColleCOSTASTM(4) = Val(Mid(MyRecordTab.astr, 64, 7))
        ExtraPrz.ColleCOSTASTM(5) = Val(Mid(MyRecordTab.astr, 64, 7))
        ExtraPrz.ColleCOSTASTM(6) = Val(Mid(MyRecordTab.astr, 64, 7))
        ExtraPrz.ColleCOSTASTM(7) = Val(Mid(MyRecordTab.astr, 64, 7))
        ExtraPrz.ColleCOSTASTM(8) = Val(Mid(MyRecordTab.astr, 71, 7))
        ExtraPrz.ColleCOSTASTM(9) = Val(Mid(MyRecordTab.astr, 71, 7))
        ExtraPrz.ColleCOSTASTM(10) = Val(Mid(MyRecordTab.astr, 78, 7))

        ' CU uses its own grouping: indexes 1-2 share 141, 3-5 share 148, 6-7 share 155 and 8 uses
        ' 162. Index 9 is set to 0 explicitly, and index 10 keeps the 0 from the ReDim.
        ExtraPrz.ColleCOSTCU(1) = Val(Mid(MyRecordTab.astr, 141, 7))
        ExtraPrz.ColleCOSTCU(2) = Val(Mid(MyRecordTab.astr, 141, 7))
        ExtraPrz.ColleCOSTCU(3) = Val(Mid(MyRecordTab.astr, 148, 7))
        ExtraPrz.ColleCOSTCU(4) = Val(Mid(MyRecordTab.astr, 148, 7))
        ExtraPrz.ColleCOSTCU(5) = Val(Mid(MyRecordTab.astr, 148, 7))
        ExtraPrz.ColleCOSTCU(6) = Val(Mid(MyRecordTab.astr, 155, 7))
        ExtraPrz.ColleCOSTCU(7) = Val(Mid(MyRecordTab.astr, 155, 7))
        ExtraPrz.ColleCOSTCU(8) = Val(Mid(MyRecordTab.astr, 162, 7))
        ExtraPrz.ColleCOSTCU(9) = 0 'x IMPORT AUTOMATICO IN PREV. non usata

        ExtraPrz.ColleCOST304(1) = Val(Mid(MyRecordTab.astr, 85, 7))
        ExtraPrz.ColleCOST304(2) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.ColleCOST304(3) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.ColleCOST304(4) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.ColleCOST304(5) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.ColleCOST304(6) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.ColleCOST304(7) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.ColleCOST304(8) = Val(Mid(MyRecordTab.astr, 99, 7))
        ExtraPrz.ColleCOST304(9) = Val(Mid(MyRecordTab.astr, 99, 7))
        ExtraPrz.ColleCOST304(10) = Val(Mid(MyRecordTab.astr, 106, 7))

        ExtraPrz.ColleCOST316(1) = Val(Mid(MyRecordTab.astr, 113, 7))
        ExtraPrz.ColleCOST316(2) = Val(Mid(MyRecordTab.astr, 120, 7))
        ExtraPrz.ColleCOST316(3) = Val(Mid(MyRecordTab.astr, 120, 7))
        ExtraPrz.ColleCOST316(4) = Val(Mid(MyRecordTab.astr, 120, 7))
        ExtraPrz.ColleCOST316(5) = Val(Mid(MyRecordTab.astr, 120, 7))
        ExtraPrz.ColleCOST316(6) = Val(Mid(MyRecordTab.astr, 120, 7))
        ExtraPrz.ColleCOST316(7) = Val(Mid(MyRecordTab.astr, 120, 7))
        ExtraPrz.ColleCOST316(8) = Val(Mid(MyRecordTab.astr, 127, 7))
        ExtraPrz.ColleCOST316(9) = Val(Mid(MyRecordTab.astr, 127, 7))
        ExtraPrz.ColleCOST316(10) = Val(Mid(MyRecordTab.astr, 134, 7))
        'invertiti temporaneamente  26 05 04 e ripristinati: 14_06_04
        CostoCapillCu = Val(Mid(MyRecordTab.astr, 211, 7))
        CostoCapillInox = Val(Mid(MyRecordTab.astr, 218, 7))
        '-----------------------------------------------flange piane cu 64 pag 2
        FileGet(2, MyRecordTab, 4)
        ExtraPrz.FLGFePiane(1) = Val(Mid(MyRecordTab.astr, 1, 7))
        ExtraPrz.FLGFePiane(2) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.FLGFePiane(3) = Val(Mid(MyRecordTab.astr, 15, 7))
        ExtraPrz.FLGFePiane(4) = Val(Mid(MyRecordTab.astr, 22, 7))
        ExtraPrz.FLGFePiane(5) = Val(Mid(MyRecordTab.astr, 29, 7))
        ExtraPrz.FLGFePiane(6) = Val(Mid(MyRecordTab.astr, 36, 7))
        ExtraPrz.FLGFePiane(7) = Val(Mid(MyRecordTab.astr, 43, 7))
        ExtraPrz.FLGFePiane(8) = Val(Mid(MyRecordTab.astr, 50, 7))
        ExtraPrz.FLGFePiane(9) = Val(Mid(MyRecordTab.astr, 57, 7))
        ExtraPrz.FLGFePiane(10) = Val(Mid(MyRecordTab.astr, 64, 7))

        ExtraPrz.FLGFeASA(1) = Val(Mid(MyRecordTab.astr, 71, 7))
        ExtraPrz.FLGFeASA(2) = Val(Mid(MyRecordTab.astr, 78, 7))
        ExtraPrz.FLGFeASA(3) = Val(Mid(MyRecordTab.astr, 85, 7))
        ExtraPrz.FLGFeASA(4) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.FLGFeASA(5) = Val(Mid(MyRecordTab.astr, 99, 7))
        ExtraPrz.FLGFeASA(6) = Val(Mid(MyRecordTab.astr, 106, 7))
        ExtraPrz.FLGFeASA(7) = Val(Mid(MyRecordTab.astr, 113, 7))
        ExtraPrz.FLGFeASA(8) = Val(Mid(MyRecordTab.astr, 120, 7))
        ExtraPrz.FLGFeASA(9) = Val(Mid(MyRecordTab.astr, 127, 7))
        ExtraPrz.FLGFeASA(10) = Val(Mid(MyRecordTab.astr, 134, 7))

        ExtraPrz.FLGFeColl(1) = Val(Mid(MyRecordTab.astr, 141, 7))
        ExtraPrz.FLGFeColl(2) = Val(Mid(MyRecordTab.astr, 148, 7))
        ExtraPrz.FLGFeColl(3) = Val(Mid(MyRecordTab.astr, 155, 7))
        ExtraPrz.FLGFeColl(4) = Val(Mid(MyRecordTab.astr, 162, 7))
        ExtraPrz.FLGFeColl(5) = Val(Mid(MyRecordTab.astr, 169, 7))
        ExtraPrz.FLGFeColl(6) = Val(Mid(MyRecordTab.astr, 176, 7))
        ExtraPrz.FLGFeColl(7) = Val(Mid(MyRecordTab.astr, 183, 7))
        ExtraPrz.FLGFeColl(8) = Val(Mid(MyRecordTab.astr, 190, 7))
        ExtraPrz.FLGFeColl(9) = Val(Mid(MyRecordTab.astr, 197, 7))
        ExtraPrz.FLGFeColl(10) = Val(Mid(MyRecordTab.astr, 204, 7))

        ExtraPrz.FLGFeFil(1) = Val(Mid(MyRecordTab.astr, 211, 7))
        ExtraPrz.FLGFeFil(2) = Val(Mid(MyRecordTab.astr, 218, 7))
        ExtraPrz.FLGFeFil(3) = Val(Mid(MyRecordTab.astr, 225, 7))
        ExtraPrz.FLGFeFil(4) = Val(Mid(MyRecordTab.astr, 232, 7))
        ExtraPrz.FLGFeFil(5) = Val(Mid(MyRecordTab.astr, 239, 7))
        ExtraPrz.FLGFeFil(6) = Val(Mid(MyRecordTab.astr, 246, 7))
        ExtraPrz.FLGFeFil(7) = Val(Mid(MyRecordTab.astr, 253, 7))
        ExtraPrz.FLGFeFil(8) = Val(Mid(MyRecordTab.astr, 260, 7))
        ExtraPrz.FLGFeFil(9) = Val(Mid(MyRecordTab.astr, 267, 7))
        ExtraPrz.FLGFeFil(10) = Val(Mid(MyRecordTab.astr, 274, 7))

        ' Record 5 mixes several groups. CostoLAM indexes 1 to 6 come from columns 1 to 6, so
        ' indexes 7 to 9 stay 0. Alloy prices come from columns 10 to 16, tinning costs from 20 to
        ' 22, TempoCadCirc and CostoTranc from 29 and 30, and the material coefficients from 31 to
        ' 36.
        FileGet(2, MyRecordTab, 5)
        ExtraPrz.CostoLAM(1) = Val(Mid(MyRecordTab.astr, 1, 7))
        ExtraPrz.CostoLAM(2) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.CostoLAM(3) = Val(Mid(MyRecordTab.astr, 15, 7))
        ExtraPrz.CostoLAM(4) = Val(Mid(MyRecordTab.astr, 22, 7))
        ExtraPrz.CostoLAM(5) = Val(Mid(MyRecordTab.astr, 29, 7))
        ExtraPrz.CostoLAM(6) = Val(Mid(MyRecordTab.astr, 36, 7))

        CostoLegaTubi = Val(Mid(MyRecordTab.astr, 64, 7))
        CostoLegaCuF10 = Val(Mid(MyRecordTab.astr, 71, 7))
        CostoLegaColl = Val(Mid(MyRecordTab.astr, 78, 7))
        CostoLegaAg20 = Val(Mid(MyRecordTab.astr, 85, 7))
        CostoLegaAg40 = Val(Mid(MyRecordTab.astr, 92, 7))
        CostoLegaAg50 = Val(Mid(MyRecordTab.astr, 99, 7))
        CostoLegaAg70 = Val(Mid(MyRecordTab.astr, 106, 7))

        StagnaBatt = Val(Mid(MyRecordTab.astr, 134, 7))
        StagnaTubi = Val(Mid(MyRecordTab.astr, 141, 7))
        StagnAlette = Val(Mid(MyRecordTab.astr, 148, 7))

        TempoCadCirc = Val(Mid(MyRecordTab.astr, 197, 7))
        CostoTranc = Val(Mid(MyRecordTab.astr, 204, 7))

        CoeffFe = Val(Mid(MyRecordTab.astr, 211, 7))
        CoeffInox = Val(Mid(MyRecordTab.astr, 218, 7))
        MaggPrezzoMisto = Val(Mid(MyRecordTab.astr, 225, 7))
        CoeffCuAl = Val(Mid(MyRecordTab.astr, 232, 7))
        CoeffCuAluver = Val(Mid(MyRecordTab.astr, 239, 7))
        CoeffCuCu = Val(Mid(MyRecordTab.astr, 246, 7))

        ' Record 6 holds labour and fitting costs, flange welding times, pass multipliers, the
        ' hourly cost and the currency data.
        FileGet(2, MyRecordTab, 6)
        LavCadCurva = Val(Mid(MyRecordTab.astr, 8, 7))
        CostoAttInox5 = Val(Mid(MyRecordTab.astr, 64, 7))
        CostoAttFe5 = Val(Mid(MyRecordTab.astr, 71, 7))
        CostoNiplo = Val(Mid(MyRecordTab.astr, 78, 7))

        DopCircFix = Val(Mid(MyRecordTab.astr, 120, 7))
        DopCircVar = Val(Mid(MyRecordTab.astr, 127, 7))

        ' SALDFLANG indexes 1 to 5 come from columns 20 to 24 (134 to 162). Indexes 6 to 11 stay 0
        ' from the ReDim.
        ExtraPrz.SALDFLANG(1) = Val(Mid(MyRecordTab.astr, 134, 7))
        ExtraPrz.SALDFLANG(2) = Val(Mid(MyRecordTab.astr, 141, 7))
        ExtraPrz.SALDFLANG(3) = Val(Mid(MyRecordTab.astr, 148, 7))
        ExtraPrz.SALDFLANG(4) = Val(Mid(MyRecordTab.astr, 155, 7))
        ExtraPrz.SALDFLANG(5) = Val(Mid(MyRecordTab.astr, 162, 7))
        MoltiplPass16 = Val(Mid(MyRecordTab.astr, 169, 7))
        MoltiplPass20 = Val(Mid(MyRecordTab.astr, 176, 7))
        MoltiplPass25 = Val(Mid(MyRecordTab.astr, 183, 7))
        MoltiplPass30 = Val(Mid(MyRecordTab.astr, 190, 7))
        MoltiplPass40 = Val(Mid(MyRecordTab.astr, 197, 7))

        CostoOrario = Val(Mid(MyRecordTab.astr, 204, 7))
        MoltiplMaggCost = Val(Mid(MyRecordTab.astr, 211, 7))
        MoltipCliente = Val(Mid(MyRecordTab.astr, 225, 7))
        ' The currency codes are kept as text, not parsed. Only the first 4 of the 7 characters of
        ' each column are taken: VALUTA from column 35 (239) and VALUTA1 from column 34 (232).
        ' Cambio, the value in column 36, goes through Val, so a blank column gives 0.
        ARI.VALUTA = Mid(MyRecordTab.astr, 239, 4)
        ARI.VALUTA1 = Mid(MyRecordTab.astr, 232, 4)
        ARI.Cambio = Val(Mid(MyRecordTab.astr, 246, 7))


        ' Record 7 holds fin weights, scrap percentages and the frame scrap value.
        FileGet(2, MyRecordTab, 7)

        ' The collector scrap percentage is turned into a multiplier. For example, 8 in the column
        ' gives 8 / 100 + 1 = 1.08, and a blank column gives 1.
        ExtraPrz.ColleSFRIDO = Val(Mid(MyRecordTab.astr, 162, 7)) / 100 + 1

        ' The collector thicknesses are constants in code, not table data. Indexes 1 to 8 are set,
        ' while FE indexes 9 to 11 and CU index 9 keep the 0 from the ReDim.
        ExtraPrz.ColleSPESSFE(1) = 2.35
        ExtraPrz.ColleSPESSCU(1) = 1.0
        ExtraPrz.ColleSPESSFE(2) = 2.9
        ExtraPrz.ColleSPESSCU(2) = 1.0
        ExtraPrz.ColleSPESSFE(3) = 2.9
        ExtraPrz.ColleSPESSCU(3) = 1.5
        ExtraPrz.ColleSPESSFE(4) = 2.9
        ExtraPrz.ColleSPESSCU(4) = 1.5
        ExtraPrz.ColleSPESSFE(5) = 3.25
        ExtraPrz.ColleSPESSCU(5) = 2.0
        ExtraPrz.ColleSPESSFE(6) = 3.25
        ExtraPrz.ColleSPESSCU(6) = 2.0
        ExtraPrz.ColleSPESSFE(7) = 3.65
        ExtraPrz.ColleSPESSCU(7) = 2.0
        ExtraPrz.ColleSPESSFE(8) = 4.5
        ExtraPrz.ColleSPESSCU(8) = 2.5

        ' The three weights come from columns 1, 2 and 3 of record 7. The Cu weight reads column 2
        ' and the Aluver weight reads column 3.
        PesoAlettAl015x60x30 = Val(Mid(MyRecordTab.astr, 1, 7))
        PesoAlettCu012x60x30 = Val(Mid(MyRecordTab.astr, 8, 7))
        PesoAlettAluver015x60x30 = Val(Mid(MyRecordTab.astr, 15, 7))

        ' Scrap values are taken from columns 20, 21 and 23 (134, 141, 155). Column 22 is skipped.
        SfridAlette = Val(Mid(MyRecordTab.astr, 134, 7))

        SfridTubiCu = Val(Mid(MyRecordTab.astr, 141, 7))
        SfridTubiFe = Val(Mid(MyRecordTab.astr, 155, 7))
        ' Keeps the raw percentage. The line below reads the same column again and stores it as 1
        ' + percent/100.
        SfridoColl = Val(Mid(MyRecordTab.astr, 162, 7))

        ExtraPrz.ColleSFRIDO = Val(Mid(MyRecordTab.astr, 162, 7)) / 100 + 1
        ExtraPrz.SfridTelai = Val(Mid(MyRecordTab.astr, 169, 7))


        '------------------------ PED e DOCUMENTI  
        FileGet(2, MyRecordTab, 8)

        ' PED indexes 1 to 4 come from columns 1 to 4. PED(5) stays 0, and column 5 (29) is not
        ' read.
        ExtraPrz.PED(1) = Val(Mid(MyRecordTab.astr, 1, 7))
        ExtraPrz.PED(2) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.PED(3) = Val(Mid(MyRecordTab.astr, 15, 7))
        ExtraPrz.PED(4) = Val(Mid(MyRecordTab.astr, 22, 7))

        CoeffZALLANIX = Val(Mid(MyRecordTab.astr, 36, 7))
        CoeffPED = Val(Mid(MyRecordTab.astr, 43, 7))


        EuroM2 = Val(Mid(MyRecordTab.astr, 71, 7))
        ' Any value below 0.9, including 0 from a blank column and any negative value, is raised
        ' to 0.9. For example, 0.5 becomes 0.9 and 1.2 is kept.
        If EuroM2 = 0 Or EuroM2 < 0.9 Then EuroM2 = 0.9             '.other Val 7: prezzo per superficie netta (50%CV)
        EuroM2SFmax2 = Val(Mid(MyRecordTab.astr, 78, 7))
        ' The floors are 37 for EuroM2SFmax2 and 59 for EuroM2SFplus. A read value of 40 is kept
        ' for the first but becomes 59 for the second.
        If EuroM2SFmax2 = 0 Or EuroM2SFmax2 < 37 Then EuroM2SFmax2 = 37        '.other Val 8: prezzo per superficie frontale fino a 2 ranghi (100%CV)
        EuroM2SFplus = Val(Mid(MyRecordTab.astr, 85, 7)) '.other Val 9: prezzo per superficie frontale da 3 ranghi (10%CV)
        If EuroM2SFplus = 0 Or EuroM2SFplus < 59 Then EuroM2SFplus = 59
        FISSO = Val(Mid(MyRecordTab.astr, 92, 7))
        ' Uses <= rather than <. FISSO is never below 50 afterwards: 30 becomes 50, exactly 50
        ' stays 50, and 80 is kept.
        If FISSO = 0 Or FISSO <= 50 Then FISSO = 50

        ' Unlike the floors above, the default replaces only an exact 0 (a blank or non-numeric
        ' column). A negative value is kept as read.
        TrasportoSpavi = Val(Mid(MyRecordTab.astr, 99, 7))
        If TrasportoSpavi = 0 Then TrasportoSpavi = 120
        TrasportoDonelli = Val(Mid(MyRecordTab.astr, 106, 7))
        If TrasportoDonelli = 0 Then TrasportoDonelli = 200


        CoeffThermoguard = Val(Mid(MyRecordTab.astr, 148, 7))               '.other Val 7 riga 6: coefficiente thermoguard
        ' Only an exact 0 is replaced here. Any other value, including a negative one, is kept as
        ' read, just like the transport defaults.
        If CoeffThermoguard = 0 Then CoeffThermoguard = 0.75
        CoeffBlygoldXT = Val(Mid(MyRecordTab.astr, 155, 7))                 '.other Val 8 riga 6: coefficiente blygold
        If CoeffBlygoldXT = 0 Then CoeffBlygoldXT = 0.75
        CoeffEnergyGuard = Val(Mid(MyRecordTab.astr, 162, 7))               '.other Val 9 riga 6: coefficiente energy guard
        If CoeffEnergyGuard = 0 Then CoeffEnergyGuard = 0.75
        CoeffHeresite = Val(Mid(MyRecordTab.astr, 169, 7))                  '.other Val 10 riga 6: coefficiente realitè heresite
        If CoeffHeresite = 0 Then CoeffHeresite = 0.75


        ' Record 9. BocchelliOt index i comes from column i+1 (starts 8 to 57), so column 1 is not
        ' read. CUCARTELL indexes 1 to 8 come from columns 11 to 18 (71 to 120), with column 10
        ' skipped. Index 9 of both arrays stays 0.
        FileGet(2, MyRecordTab, 9)


        ExtraPrz.BocchelliOt(1) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.BocchelliOt(2) = Val(Mid(MyRecordTab.astr, 15, 7))
        ExtraPrz.BocchelliOt(3) = Val(Mid(MyRecordTab.astr, 22, 7))
        ExtraPrz.BocchelliOt(4) = Val(Mid(MyRecordTab.astr, 29, 7))
        ExtraPrz.BocchelliOt(5) = Val(Mid(MyRecordTab.astr, 36, 7))
        ExtraPrz.BocchelliOt(6) = Val(Mid(MyRecordTab.astr, 43, 7))
        ExtraPrz.BocchelliOt(7) = Val(Mid(MyRecordTab.astr, 50, 7))
        ExtraPrz.BocchelliOt(8) = Val(Mid(MyRecordTab.astr, 57, 7))

        ExtraPrz.CUCARTELL(1) = Val(Mid(MyRecordTab.astr, 71, 7))
        ExtraPrz.CUCARTELL(2) = Val(Mid(MyRecordTab.astr, 78, 7))
        ExtraPrz.CUCARTELL(3) = Val(Mid(MyRecordTab.astr, 85, 7))
        ExtraPrz.CUCARTELL(4) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.CUCARTELL(5) = Val(Mid(MyRecordTab.astr, 99, 7))
        ExtraPrz.CUCARTELL(6) = Val(Mid(MyRecordTab.astr, 106, 7))
        ExtraPrz.CUCARTELL(7) = Val(Mid(MyRecordTab.astr, 113, 7))
        ExtraPrz.CUCARTELL(8) = Val(Mid(MyRecordTab.astr, 120, 7))

        ' Record 10 has the same four-block layout as record 4 and fills the 304 flange arrays.
        FileGet(2, MyRecordTab, 10)
        ExtraPrz.FLG304Piane(1) = Val(Mid(MyRecordTab.astr, 1, 7))
        ExtraPrz.FLG304Piane(2) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.FLG304Piane(3) = Val(Mid(MyRecordTab.astr, 15, 7))
        ExtraPrz.FLG304Piane(4) = Val(Mid(MyRecordTab.astr, 22, 7))
        ExtraPrz.FLG304Piane(5) = Val(Mid(MyRecordTab.astr, 29, 7))
        ExtraPrz.FLG304Piane(6) = Val(Mid(MyRecordTab.astr, 36, 7))
        ExtraPrz.FLG304Piane(7) = Val(Mid(MyRecordTab.astr, 43, 7))
        ExtraPrz.FLG304Piane(8) = Val(Mid(MyRecordTab.astr, 50, 7))
        ExtraPrz.FLG304Piane(9) = Val(Mid(MyRecordTab.astr, 57, 7))
        ExtraPrz.FLG304Piane(10) = Val(Mid(MyRecordTab.astr, 64, 7))

        ExtraPrz.FLG304ASA(1) = Val(Mid(MyRecordTab.astr, 71, 7))
        ExtraPrz.FLG304ASA(2) = Val(Mid(MyRecordTab.astr, 78, 7))
        ExtraPrz.FLG304ASA(3) = Val(Mid(MyRecordTab.astr, 85, 7))
        ExtraPrz.FLG304ASA(4) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.FLG304ASA(5) = Val(Mid(MyRecordTab.astr, 99, 7))
        ExtraPrz.FLG304ASA(6) = Val(Mid(MyRecordTab.astr, 106, 7))
        ExtraPrz.FLG304ASA(7) = Val(Mid(MyRecordTab.astr, 113, 7))
        ExtraPrz.FLG304ASA(8) = Val(Mid(MyRecordTab.astr, 120, 7))
        ExtraPrz.FLG304ASA(9) = Val(Mid(MyRecordTab.astr, 127, 7))
        ExtraPrz.FLG304ASA(10) = Val(Mid(MyRecordTab.astr, 134, 7))

        ExtraPrz.FLG304Coll(1) = Val(Mid(MyRecordTab.astr, 141, 7))
        ExtraPrz.FLG304Coll(2) = Val(Mid(MyRecordTab.astr, 148, 7))
        ExtraPrz.FLG304Coll(3) = Val(Mid(MyRecordTab.astr, 155, 7))
        ExtraPrz.FLG304Coll(4) = Val(Mid(MyRecordTab.astr, 162, 7))
        ExtraPrz.FLG304Coll(5) = Val(Mid(MyRecordTab.astr, 169, 7))
        ExtraPrz.FLG304Coll(6) = Val(Mid(MyRecordTab.astr, 176, 7))
        ExtraPrz.FLG304Coll(7) = Val(Mid(MyRecordTab.astr, 183, 7))
        ExtraPrz.FLG304Coll(8) = Val(Mid(MyRecordTab.astr, 190, 7))
        ExtraPrz.FLG304Coll(9) = Val(Mid(MyRecordTab.astr, 197, 7))
        ExtraPrz.FLG304Coll(10) = Val(Mid(MyRecordTab.astr, 204, 7))

        ExtraPrz.FLG304Fil(1) = Val(Mid(MyRecordTab.astr, 211, 7))
        ExtraPrz.FLG304Fil(2) = Val(Mid(MyRecordTab.astr, 218, 7))
        ExtraPrz.FLG304Fil(3) = Val(Mid(MyRecordTab.astr, 225, 7))
        ExtraPrz.FLG304Fil(4) = Val(Mid(MyRecordTab.astr, 232, 7))
        ExtraPrz.FLG304Fil(5) = Val(Mid(MyRecordTab.astr, 239, 7))
        ExtraPrz.FLG304Fil(6) = Val(Mid(MyRecordTab.astr, 246, 7))
        ExtraPrz.FLG304Fil(7) = Val(Mid(MyRecordTab.astr, 253, 7))
        ExtraPrz.FLG304Fil(8) = Val(Mid(MyRecordTab.astr, 260, 7))
        ExtraPrz.FLG304Fil(9) = Val(Mid(MyRecordTab.astr, 267, 7))
        ExtraPrz.FLG304Fil(10) = Val(Mid(MyRecordTab.astr, 274, 7))

        ' Record 11 has the same layout again and fills the 316 flange arrays.
        FileGet(2, MyRecordTab, 11)
        ExtraPrz.FLG316Piane(1) = Val(Mid(MyRecordTab.astr, 1, 7))
        ExtraPrz.FLG316Piane(2) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.FLG316Piane(3) = Val(Mid(MyRecordTab.astr, 15, 7))
        ExtraPrz.FLG316Piane(4) = Val(Mid(MyRecordTab.astr, 22, 7))
        ExtraPrz.FLG316Piane(5) = Val(Mid(MyRecordTab.astr, 29, 7))
        ExtraPrz.FLG316Piane(6) = Val(Mid(MyRecordTab.astr, 36, 7))
        ExtraPrz.FLG316Piane(7) = Val(Mid(MyRecordTab.astr, 43, 7))
        ExtraPrz.FLG316Piane(8) = Val(Mid(MyRecordTab.astr, 50, 7))
        ExtraPrz.FLG316Piane(9) = Val(Mid(MyRecordTab.astr, 57, 7))
        ExtraPrz.FLG316Piane(10) = Val(Mid(MyRecordTab.astr, 64, 7))

        ExtraPrz.FLG316ASA(1) = Val(Mid(MyRecordTab.astr, 71, 7))
        ExtraPrz.FLG316ASA(2) = Val(Mid(MyRecordTab.astr, 78, 7))
        ExtraPrz.FLG316ASA(3) = Val(Mid(MyRecordTab.astr, 85, 7))
        ExtraPrz.FLG316ASA(4) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.FLG316ASA(5) = Val(Mid(MyRecordTab.astr, 99, 7))
        ExtraPrz.FLG316ASA(6) = Val(Mid(MyRecordTab.astr, 106, 7))
        ExtraPrz.FLG316ASA(7) = Val(Mid(MyRecordTab.astr, 113, 7))
        ExtraPrz.FLG316ASA(8) = Val(Mid(MyRecordTab.astr, 120, 7))
        ExtraPrz.FLG316ASA(9) = Val(Mid(MyRecordTab.astr, 127, 7))
        ExtraPrz.FLG316ASA(10) = Val(Mid(MyRecordTab.astr, 134, 7))

        ExtraPrz.FLG316Coll(1) = Val(Mid(MyRecordTab.astr, 141, 7))
        ExtraPrz.FLG316Coll(2) = Val(Mid(MyRecordTab.astr, 148, 7))
        ExtraPrz.FLG316Coll(3) = Val(Mid(MyRecordTab.astr, 155, 7))
        ExtraPrz.FLG316Coll(4) = Val(Mid(MyRecordTab.astr, 162, 7))
        ExtraPrz.FLG316Coll(5) = Val(Mid(MyRecordTab.astr, 169, 7))
        ExtraPrz.FLG316Coll(6) = Val(Mid(MyRecordTab.astr, 176, 7))
        ExtraPrz.FLG316Coll(7) = Val(Mid(MyRecordTab.astr, 183, 7))
        ExtraPrz.FLG316Coll(8) = Val(Mid(MyRecordTab.astr, 190, 7))
        ExtraPrz.FLG316Coll(9) = Val(Mid(MyRecordTab.astr, 197, 7))
        ExtraPrz.FLG316Coll(10) = Val(Mid(MyRecordTab.astr, 204, 7))

        ExtraPrz.FLG316Fil(1) = Val(Mid(MyRecordTab.astr, 211, 7))
        ExtraPrz.FLG316Fil(2) = Val(Mid(MyRecordTab.astr, 218, 7))
        ExtraPrz.FLG316Fil(3) = Val(Mid(MyRecordTab.astr, 225, 7))
        ExtraPrz.FLG316Fil(4) = Val(Mid(MyRecordTab.astr, 232, 7))
        ExtraPrz.FLG316Fil(5) = Val(Mid(MyRecordTab.astr, 239, 7))
        ExtraPrz.FLG316Fil(6) = Val(Mid(MyRecordTab.astr, 246, 7))
        ExtraPrz.FLG316Fil(7) = Val(Mid(MyRecordTab.astr, 253, 7))
        ExtraPrz.FLG316Fil(8) = Val(Mid(MyRecordTab.astr, 260, 7))
        ExtraPrz.FLG316Fil(9) = Val(Mid(MyRecordTab.astr, 267, 7))
        ExtraPrz.FLG316Fil(10) = Val(Mid(MyRecordTab.astr, 274, 7))

        ' Record 12 holds 18 distributor prices, index i taken from column i (starts 1 to 120).
        ' Index 0 stays 0. Record 13 is not read anywhere in this procedure.
        FileGet(2, MyRecordTab, 12)
        ExtraPrz.Distributori(1) = Val(Mid(MyRecordTab.astr, 1, 7))
        ExtraPrz.Distributori(2) = Val(Mid(MyRecordTab.astr, 8, 7))
        ExtraPrz.Distributori(3) = Val(Mid(MyRecordTab.astr, 15, 7))
        ExtraPrz.Distributori(4) = Val(Mid(MyRecordTab.astr, 22, 7))
        ExtraPrz.Distributori(5) = Val(Mid(MyRecordTab.astr, 29, 7))
        ExtraPrz.Distributori(6) = Val(Mid(MyRecordTab.astr, 36, 7))
        ExtraPrz.Distributori(7) = Val(Mid(MyRecordTab.astr, 43, 7))
        ExtraPrz.Distributori(8) = Val(Mid(MyRecordTab.astr, 50, 7))
        ExtraPrz.Distributori(9) = Val(Mid(MyRecordTab.astr, 57, 7))
        ExtraPrz.Distributori(10) = Val(Mid(MyRecordTab.astr, 64, 7))
        ExtraPrz.Distributori(11) = Val(Mid(MyRecordTab.astr, 71, 7))
        ExtraPrz.Distributori(12) = Val(Mid(MyRecordTab.astr, 78, 7))
        ExtraPrz.Distributori(13) = Val(Mid(MyRecordTab.astr, 85, 7))
        ExtraPrz.Distributori(14) = Val(Mid(MyRecordTab.astr, 92, 7))
        ExtraPrz.Distributori(15) = Val(Mid(MyRecordTab.astr, 99, 7))
        ExtraPrz.Distributori(16) = Val(Mid(MyRecordTab.astr, 106, 7))
        ExtraPrz.Distributori(17) = Val(Mid(MyRecordTab.astr, 113, 7))
        ExtraPrz.Distributori(18) = Val(Mid(MyRecordTab.astr, 120, 7))


        ' After this read, MyRecordTab holds record 14 rather than record 12, so any later use of
        ' the buffer sees that record.
        FileGet(2, MyRecordTab, 14)   'riservato a utilizzo futuro
        ' Closes file number 2 on the normal path. If an exception occurs earlier, the file stays
        ' open until the FileClose(2) at the start of the next call.
        FileClose(2)
    End Sub
End Module
