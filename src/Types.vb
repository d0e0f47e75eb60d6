Public Module Types

    ''' <summary>
    ''' This holds only numeric members, so a copy shares nothing with the original, and
    ''' Nothing-valued strings or arrays never occur here.
    ''' </summary>
    Public Structure CoilInputData

        Public AQIn As Single      ' Coil exit air humidity ratio ( Kg/ Kg )
        Public AirDens As Single     ' inlet air density  (  kg / m3 )
        Public T1 As Single        ' inlet air temp input
        Public UR1 As Single       ' inlet air relative humidity
        Public WB1 As Single    ' Ingresso Bulbo Umido
        Public t2in As Single     ' outlet air dry bulb temperature
        Public U2In As Single   ' outlet air relative humidity UR2
        Public PotRIn As Single    ' Kcal o Btu
        ''' <summary>
        ''' This is Long, while Aridata.FluidoInt is Integer. Copying between them narrows the type.
        ''' </summary>
        Public FluidNumber As Long 'PB51  like PB52 1=Freon 2=ACQUA   3=GLYCOL
        Public FunctionType As Long      'PB46 Call type, Imp failure code for
        Public TEIn As Single                       ' inlet glycole temperature
        Public TUIn As Single      ' outlet glycol temperature
        Public GLYCOLTEMP As Single
        Public GLYCOLCONC As Single
        Public PosizVap As Integer 'uscita vapore 0 =alta, 1=bassa for destination AriMed
        Public DWIn As Single       'WDI = diametro batteria mm (= Di)
        Public NCIn As Integer
        Public WQIn As Single      ' Ingresso flusso freon
        Public FixedCoilGeom As Integer  ' PB71   PB=Config.Dat
        Public TubeMaterial As Integer
        Public TubeThick As Single
        Public FinMaterial As Integer
        Public FinThick As Single
        Public FixedFinSpacing As Single  '  COIL ELAB IN
        Public LAIn As Integer     ' flag coil with fin
        Public HBIn As Integer
        Public VAirIn As Single
        Public ConnDiam As Long        ' D5 Inlet Freon Connection Diameter
        Public NRIn As Integer      ' Number of Ranks    ( Nr )
        Public SafetyF As Single
        Public CHANGE As Single
        Public DiscountFactor As Single
        Public PriceFactorP40 As Single
        Public Overall As Long
        Public HeaderSizeIdx As Long
        Public CollMat As Long         ' 0=Cu, 1=Steel
        Public Flang As Long
        Public CFlang As Long
        Public CalcType As Long                     ' letto da input riga 140
        Public FrameMat As Long
        Public PBQuality As Long
        Public SCARTO As Single
        Public PressVapSat As Single
        Public NcGasFreon As Single    'A.K.A. SNG= SOVRAPPRESSIONE NEI GAS
        Public UpperBorder As Single
        Public LowerBorder As Single
        Public OverallMode As Integer
        Public ProtezSup As Long

    End Structure

    ''' <summary>
    ''' Strings with VBFixedString have fixed widths for FilePut, FileGet and Len. Strings without
    ''' the attribute, from InSatTempED on, have no set width.
    ''' </summary>
    Public Structure CoilOutputData

        ''' <summary>
        ''' This is four characters wide, the same as Aridata.ErCode.
        ''' </summary>
        <VBFixedString(4)> _
        Public ERCode As String   'Convertion PB04, added later X=exit prog (in Left) O=No error string
        ''' <summary>
        ''' This is 72 characters wide, 8 fewer than Aridata.ErMesg.
        ''' </summary>
        <VBFixedString(72)> _
        Public ER As String          ' Error code converted string or OK or error
        <VBFixedString(80)> _
        Public COILMODEL As String    ' PB34 .P1+RE+SE+RC+RZ Ex AR008  PB34
        Public Price As Single    ' Price from PRZ002  PBOut, PB31
        Public NRT As Single    ' NrOutput  ( Nr )
        Public NR As Long    ' Number of Rows    ( Nr )
        Public FinSpacing As Single     'FINNED PACKAGE INFO  (mm to inches)
        Public NC As Integer
        Public P As Single      ' Pressure drop on tubes
        Public T2 As Single       ' outlet air dry bulb temp
        Public U2 As Single   ' outlet air RH UR2
        Public RC As Single      ' REcirculation Rate
        '         (probably input for ARIMEDA, not O - see Lval005)
        Public IA As Long
        Public IB As Long
        Public AF As Single     ' Coil frontal area ( m2)
        Public QW As Single       ' heat exchange Kcal / hour
        Public VA As Single         ' human air flow (m3 / h)
        Public DA As Single        ' air flow (kg / h)
        Public DADryAir As Single        ' air flow (kg / h) for Dry air
        Public TE As Single      ' inlet glycol temperature
        Public TU As Single      ' outlet glyocl temperature
        Public BrinePerc As Single  ' glycol %
        ''' <summary>
        ''' These five members are Decimal, while the related inputs are Single. Assigning a NaN or
        ''' infinite Single raises OverflowException, and so does any magnitude above about 7.9E28.
        ''' </summary>
        Public GLYCOLCONC As Decimal
        Public KIn As Decimal
        Public CPIn As Decimal
        Public ViscIn As Decimal
        Public GammaIn As Decimal
        Public VW As Single     ' freon flow ( cu.in./s) BTUOUT ( 31= BTU/H/SQ FT/F)
        Public DW As Single     ' tube diamenter mm
        Public DT As Single      ' total datum z-z (D91)
        <VBFixedString(8)> _
        Public Refrig As String     ' name of gas, is of 8 chars
        <VBFixedString(4)> _
        Public PBCurrency As String       ' PB16 ' Valuta per stampa
        ''' <summary>
        ''' This is eight characters wide, so a six-character Aridata.InletConnection fits with two
        ''' to spare.
        ''' </summary>
        <VBFixedString(8)> _
        Public ConnDiam As String     ' dimensione attacchi coil
        <VBFixedString(8)> _
        Public ConnDiamOut As String
        Public FTA As Single       ' Unit Connection
        Public FTB As Single       ' Coil Weight
        Public S As Single          ' Total face
        Public PESO As Single       ' Package Weight (kg)
        Public V As Single     ' total coil volume
        Public Superf As Single      ' PB30  Total surface area  (  S )
        Public Condensato As Single    ' Heat delivered by Condensing steam (Watino Kcal/H/1000)
        Public PressVapSat As Single     ' Saturated vapour pressure (atm) (P)
        Public TempVapore As Single     ' Temperature of saturated vapour (C)
        <VBFixedString(8)> _
        Public TipoCalc As String    ' result of computation of package
        Public Scarto As Single         ' Available check of printing error
        <VBFixedString(8)> _
        Public Mattel As String    ' tipo alette
        <VBFixedString(8)> _
        Public MatCol As String  ' Collector Materials  (Cu/steel)

        Public SpessAlette As Single    ' Fin thickness
        <VBFixedString(8)> _
        Public CatPED As String   '  PED Category / vent/drain 7UE CAT PED
        Public IntX As Integer
        Public IntY As Integer
        Public Nc_Gas As Integer
        <VBFixedString(4)> _
        Public TubiSpess As String    'Tube thickness
        <VBFixedString(4)> _
        Public CoeffSic As String   '0=Non Stand 1=Stand
        'ED Heat exchanges
        Public InSatTempED As String     'inlet ED saturated temp C
        Public TempEvap As Single          'evaporation temp C
        Public TempLiqBeforeED As Single    ' Freon inlet liquid temp before expan valv
        Public TempEDinlet As Single        ' inlet ED dry air temp
        Public TempEDMean As Single          'ED mean dry air temp
        Public PressTempED As Single       '  ED freon vapor pressure kg/cm2g (G)
        Public CapilDiamOut As Single      'Capillary Out Diam
        Public DpCapillary As Single
        Public TempCond As Single         'condenser temp C
        Public TempGasSurr As Single     ' GAS (hot or wet presaturation) temp C
        'Condansor
        Public TempCOout As Single   'condensor outlet temp C
        Public TempCOMean As Single  'condenser mean temp C
        Public PressProject As String      ' added as RDLL driver replacing VPID250
        Public TempProject As String
        Public ClassFluido As String
        Public GruppoFluido As String
        Public TensFluido As String
        Public CatPedVol As String
        Public CatPedDN As String
        ''' <summary>
        ''' These are separate from the module-level CatPedV and CatPedP and are filled only by
        ''' explicit copies.
        ''' </summary>
        Public CatPedV As Integer
        Public CatPedP As Integer
        Public IntFluidName As String   ' Nome del fluido interno come nella EnvironmentF
        Public Frost_mm As Single
        Public MeanSurfTemp As Single 'D99'mean coil surface temp in F
        Public TopBorder As Single
        Public BottomBorder As Single
        Public DescProtezSup As String      'ProtectionChangeOrder
        Public NameCli As String
        Public ReDll As String

    End Structure

End Module
