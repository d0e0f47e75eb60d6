Option Strict Off
Imports System.Math

''' <summary>
''' A Module's fields have one process-wide copy, so every routine that reads ARI, fl or the flags
''' below sees whatever the last caller wrote. Nothing here resets them between calculations.
''' </summary>
Public Module AriType

    Public AllowedARIGeom As Short
    Public GlyERCode As String
    ''' <summary>
    ''' Aridata is a Structure, so assigning ARI to another variable copies its numbers and strings.
    ''' Its arrays (Solution, FinSpcs.Vals, AvailFin and AvailTub tables, FinCod.ConducFin,
    ''' TubCod.ConducTub) stay shared between both copies.
    ''' </summary>
    Public ARI As Aridata
    ''' <summary>
    ''' One FluidRecord is 58 characters of fixed-width text. A width change moves every later field
    ''' in data already stored in that layout.
    ''' </summary>
    Public fl As FluidRecord
    Public Astr As String
    Public FattConv As Single
    Public FactorTyp As Integer
    Public FluidStart As Integer
    Public NumOfFluids As Integer
    Public IsOpen As Integer
    Public CodErr As String
    Public MinFrameDepth As Single
    ''' <summary>
    ''' This is storage apart from ARI.PressFreon and ARI.PressFreonAbs; writing one never updates
    ''' the other.
    ''' </summary>
    Public PressFreon As Single
    Public Z As Single
    Public Z7 As Single
    Public Z8 As Single
    Public Z9 As Single
    Public J As Single
    Public RR As Single
    ''' <summary>
    ''' idx is a Single. Used as an array index under Option Strict Off it is rounded to even, so
    ''' 2.5 selects element 2 and 3.5 selects element 4.
    ''' </summary>
    Public idx As Single
    Public PressFreonAbs As Single
    ''' <summary>
    ''' The Single here is separate from the five-character text field ARI.TempMax.
    ''' </summary>
    Public TempMax As Single
    Public PsPrj As Single
    Public TsPrj As Single
    ''' <summary>
    ''' These are distinct from CoilOutputData.CatPedP and CatPedV; copying between them is
    ''' explicit.
    ''' </summary>
    Public CatPedP As Integer
    Public CatPedV As Integer
    Public Classificazione As Integer
    Public Gruppo As Integer
    Public Tensione As Single
    ''' <summary>
    ''' This is separate from CoilOutputData.ReDll of the same name.
    ''' </summary>
    Public ReDll As String
    ''' <summary>
    ''' These are separate from ARI.DPariaSecca, which holds its own value.
    ''' </summary>
    Public DPariaSecca As Single
    Public DPariacalc As Single

    ''' <summary>
    ''' This holds one candidate result; ARI.Solution holds the list. Members declared with Dim
    ''' inside a Structure are Public.
    ''' </summary>
    Public Structure Solutions
        Dim CapilDiamOut As Single
        Dim CoilFTA As Single
        Dim CoilFTB As Single
        Dim CoilWeight As Single
        Dim DeltaTDrop As Single
        Dim DPAmmH2O As Single
        Dim DPWmH2O As Single
        Dim FrameDepth As Single
        ''' <summary>
        ''' HalfRow is Single here but Integer in Aridata. Copying it back under Option Strict Off
        ''' rounds to even, so 2.5 becomes 2.
        ''' </summary>
        Dim HalfRow As Single
        Dim IA As Single    'Coil Length (n. tubes)
        Dim NC As Single
        Dim NR As Single
        Dim NrReq As Single
        Dim PA As Single
        Dim Prezzo As Single
        Dim QuotB As Single
        Dim QW As Single
        Dim RC As Single
        Dim RealTotNT As Single
        Dim ReqrdT2 As Single
        Dim TS2 As Single
        Dim TU As Single
        Dim UR2R As Single
        Dim VW As Single
        ''' <summary>
        ''' This is six characters wide, like Aridata.InletConnection, while CoilOutputData.ConnDiam
        ''' is eight. Values move outward without loss of width, but not the reverse.
        ''' </summary>
        <VBFixedString(6)> _
        Public InletConnection As String
        <VBFixedString(6)> _
        Public OutConnection As String
        Dim ReqPowerKcalh As Single
    End Structure

    ''' <summary>
    ''' NumOf is a count kept apart from the lengths of Thickn and CollarType. Both arrays are
    ''' Nothing until ReDim, so loops must respect their actual upper bounds as well as NumOf.
    ''' </summary>
    Public Structure AvailFinCodes
        Dim NumOf As Integer                     ' Number of available thickness for this tube material
        Dim Thickn() As Single                  ' Thickness table
        Dim CollarType() As Integer
    End Structure

    ''' <summary>
    ''' As in AvailFinCodes, NumOf is not tied to Thickn's length, and Thickn is Nothing until
    ''' ReDim.
    ''' </summary>
    Public Structure AvailTubCodes
        Dim NumOf As Integer                     ' Number of available thickness for this tube material
        Dim Thickn() As Single                  ' Thickness table
    End Structure

    ''' <summary>
    ''' These are twelve one-character flags, twelve characters in all. Each member holds a single
    ''' letter or digit, and a longer value does not fit the declared width.
    ''' </summary>
    Public Structure ConstrOpt
        <VBFixedString(1)> _
        Public CollSizeByVel As String    ' Config.Sys. setting: N=Pkg/C.flange H=1.4 m/s L=0.6 m/s
        <VBFixedString(1)> _
        Public CollMatCu As String       ' Config.Sys. setting: N=steel S=Cu
        <VBFixedString(1)> _
        Public WithFlanges As String     ' Config.Sys. setting: N=without F=with Flanges
        <VBFixedString(1)> _
        Public WithCFlanges As String    ' Config.Sys. setting: N=without F=Cplates S=Cflanges
        <VBFixedString(1)> _
        Public Frame304 As String        ' Config.Sys. setting: T=Yes N=No
        <VBFixedString(1)> _
        Public Frame316 As String        ' Config.Sys. setting: T=Yes N=No
        <VBFixedString(1)> _
        Public FrameAlu As String        ' Config.Sys. setting: T=Yes N=No
        <VBFixedString(1)> _
        Public FrameCopper As String     ' Config.Sys. setting: T=Yes N=No
        <VBFixedString(1)> _
        Public QualityStep1 As String    ' Config.Sys. setting: N=Standard, S=C.F.L or Aisi304, 3=Aisi316, T=Aluminium
        <VBFixedString(1)> _
        Public QualityStep2 As String
        <VBFixedString(1)> _
        Public ARIWithFactors As String   ' N=no Factors
        <VBFixedString(1)> _
        Public ARIWithoutFactors As String   ' T=Factors
    End Structure

    ''' <summary>
    ''' Vals is Nothing until ReDim. IDX1 and IDX2 are plain integers that nothing in this type
    ''' checks against the bounds of Vals.
    ''' </summary>
    Public Structure FinSpaces
        Public Vals() As Single
        Public IDX1 As Integer
        Public IDX2 As Integer
    End Structure

    Public Structure FinCodes
        Dim alumin As Integer
        Dim Cu As Integer
        Dim CuSn As Integer
        Dim Aluver As Integer
        Dim AlMg As Integer
        Dim Fe As Integer
        Dim FeZn As Integer
        Dim Aisi304 As Integer
        Dim Aisi316 As Integer
        Dim Pitch As Single             ' Tipo di pitch corrente
        Dim MaxPitchSTD As Single        ' Valore pitch corrente max std
        Dim MaxPitchALT As Single        ' Valore pitch corrente max std
        Dim MaxPitchROW1 As Single       ' Valore pitch corrente max std
        Dim Thickn As Double            ' Spessore standard corrente
        Dim StdThickn As Single         ' Thickness suggerito dal programma
        Dim CollarType As Integer
        Dim MATER As Integer          ' "1=AlMg3 8=Alu-Ver Alluminio inizia 10 filo
        ''' <summary>
        ''' This is an array reference. A copy of FinCodes, including ARI.FinCod, points at the same
        ''' table.
        ''' </summary>
        Public ConducFin() As Single  ' Termal fin conductivity
    End Structure

    Public Structure TubeCodes
        Dim Cu As Integer
        Dim CuSn As Integer
        Dim CuNi10 As Integer
        Dim CuNi30 As Integer
        Dim Fe As Integer
        Dim FeZn As Integer
        Dim Aisi304 As Integer
        Dim Aisi316 As Integer
        Dim alum As Integer
        ''' <summary>
        ''' This is an array reference shared by every copy of TubeCodes.
        ''' </summary>
        Public ConducTub() As Single  ' Thermal tube conductivity table
    End Structure

    ''' <summary>
    ''' Aridata carries two of these, TubeSide and AirSide. Each is a separate value, so filling one
    ''' leaves the other unchanged.
    ''' </summary>
    Public Structure GlycolData
        Dim FluidoInt As Integer
        Dim TMED As Single             ' Poi viene trasferita ad Arimed
        Dim PERC As Single             ' Percentuale di glicole ricevuta in input dal driver
        Dim TE As Single               ' Glycol inlet temperature
        Dim TU As Single               ' Glycol outlet temperature
        ''' <summary>
        ''' This is fixed at 32 characters for file I/O, matching Aridata.glycEr.
        ''' </summary>
        <VBFixedString(32)> Public ErMesg As String
        ' Proprieta` fluido primario  alla tempetatura media fluido di tubo
        ' Calcolate solo quando si chiama la rou. GlycolOutput
        Dim VIS As Single         ' Viscoissita` del glicolo
        Dim PesoSpecif As Single
        Dim LiqConductiv As Single
        Dim CalSpecif As Single
        <VBFixedString(24)> Public FluidNam As String
        Dim TABLETYPE As Integer  ' 0=plain 1=smaller range
    End Structure

    ''' <summary>
    ''' One CoilRec is 255 characters of fixed-width text; Aridata.CoilRecFiller adds 1 to make 256.
    ''' FilePut, FileGet and Len use the declared widths. In memory each member is an ordinary
    ''' String that is Nothing until assigned and is not cut to the width.
    ''' </summary>
    Public Structure CoilRec
        <VBFixedString(18)> _
        Public Cliente As String       ' Cliente customer
        <VBFixedString(15)> _
        Public riferim As String      ' Riferimento commessa
        <VBFixedString(1)> _
        Public UNIT As String     ' Unita` di misura  0=Metrico'  1=Imperiale
        <VBFixedString(1)> _
        Public ConstrOpt As String       ' Opzione costruttiva blanks/T/N/A
        <VBFixedString(1)> _
        Public ConstrOpt1 As String       ' Opzione costruttiva blanks/T/N/A
        <VBFixedString(3)> _
        Public data1 As String        ' Data stringa corrente "GGM"
        <VBFixedString(4)> _
        Public rifDisk As String              ' Nome file (non da input o database)
        <VBFixedString(6)> _
        Public data2 As String     ' Data file corrente "DD/MM/AA"
        <VBFixedString(6)> _
        Public m3h As String    ' Portata aria m3/h
        <VBFixedString(5)> _
        Public KGM3 As String    ' Densita'  aria kg/m3
        <VBFixedString(6)> _
        Public kgh As String    ' Portata in massa aria  kg/h
        <VBFixedString(6)> _
        Public T1 As String    ' ingresso bulbo secco aria
        <VBFixedString(3)> _
        Public UR1 As String    ' ingresso  aria umidita` relativa %
        <VBFixedString(6)> _
        Public TBU1 As String    ' Ingresso Temp Bulbo Umido Aria
        <VBFixedString(6)> _
        Public J1 As String    ' ingresso entapia aria kcal/kg
        <VBFixedString(6)> _
        Public T2 As String    ' uscita  bulbo secco aria
        <VBFixedString(3)> _
        Public UR2 As String    ' uscita  aria umidita` relativa %
        <VBFixedString(6)> _
        Public TBU2 As String    ' Uscita Temp Bulbo Umido Aria
        <VBFixedString(6)> _
        Public J2 As String    ' uscita entapia aria kcal/kg
        <VBFixedString(7)> _
        Public KCALH As String      ' Kcal/h di scambio
        <VBFixedString(6)> _
        Public TE As String      ' Temp. ingresso fluido
        <VBFixedString(6)> _
        Public TU As String      ' Temp. uscita fluido
        <VBFixedString(3)> _
        Public NCI As String      ' Numero circuiti equitermici
        <VBFixedString(6)> _
        Public litrih As String      ' portata liq. litri/ora acqua
        <VBFixedString(3)> _
        Public DpwMax As String      ' Massima perdita di carico
        <VBFixedString(1)> _
        Public ProgVersion As String     ' Versione programma
        <VBFixedString(5)> _
        Public PesoSpec As String      ' Peso specifico liquidi
        <VBFixedString(5)> _
        Public calSpec As String      ' Calore specifico  liquidi
        <VBFixedString(5)> _
        Public conducib As String      ' Conducibilita termica  liquidi
        <VBFixedString(5)> _
        Public viscos As String      ' viscosita' liquidi
        <VBFixedString(4)> _
        Public PressVapore As String    ' Pressione di vapore del refrigerante
        <VBFixedString(5)> _
        Public TMED As String      ' Temperatura media fluido
        <VBFixedString(3)> _
        Public numRefrig As String      ' Numero del refrigerante
        <VBFixedString(6)> _
        Public trtv As String      ' Temperatura riferimento coil
        <VBFixedString(6)> _
        Public PERC As String      ' Percentuale di glicole
        <VBFixedString(4)> _
        Public A As String      ' Coeff. A vapore
        <VBFixedString(4)> _
        Public B As String      ' Coeff. B vapore
        <VBFixedString(4)> _
        Public VA As String      ' Volume aspecifico vapore
        <VBFixedString(7)> _
        Public FF As String      ' Portata di vapore
        <VBFixedString(3)> _
        Public TECorSI As String     ' Fattore di conversione
        <VBFixedString(1)> _
        Public FluidoInt As String      ' Fluido interno 1=vap. 2=liq. 3=glic.
        <VBFixedString(1)> _
        Public NCGas As String      ' Numero di circuiti gas caldi
        <VBFixedString(1)> _
        Public PosizVap As String      ' Uscita vapore 1=bassa 0=alto
        <VBFixedString(5)> _
        Public PRESSARIA As String      ' Pressione  aria
        <VBFixedString(1)> _
        Public CROSS As String      ' Fattore di conversione
        <VBFixedString(4)> _
        Public SpessTub As String      ' Spessore del tubo
        <VBFixedString(1)> _
        Public MatTubi As String      ' Materiale dei tubi
        <VBFixedString(1)> _
        Public MatAlet As String      ' Materiale delle alette
        <VBFixedString(1)> _
        Public Geometria As String      ' Geometria scambio
        <VBFixedString(3)> _
        Public SpessAle As String     ' Spessore delle alette
        <VBFixedString(4)> _
        Public PA As String   ' passo tra le alette
        <VBFixedString(4)> _
        Public FC As String          ' Fattore di correzione per i tubi
        <VBFixedString(3)> _
        Public CoeffPrezzo As String      ' Coeff. moltiplicativo per il prezzo
        <VBFixedString(4)> _
        Public FA As String       ' Fattore splitt
        <VBFixedString(3)> _
        Public RC As String       ' rapporto ricircolo
        <VBFixedString(3)> _
        Public Ricircolo As String        ' Fattore di ricircolo
        <VBFixedString(4)> _
        Public TliqTsurr As String          ' Fattore di correzione per il refrigerante liquido
        <VBFixedString(2)> _
        Public NR As String       ' N. di ranghi
        <VBFixedString(1)> _
        Public OverallFinned As String
        <VBFixedString(2)> _
        Public TOLER As String
    End Structure

    ''' <summary>
    ''' GEO is Integer here but Long in Aridata. Copying ARI.GEO into BTUB.GEO narrows the type.
    ''' </summary>
    Public Structure BareTubeData
        Dim GEO As Integer
        Dim ranghi As Integer
        Dim TubeSpac As Single
        Dim RowSpac As Single
        Dim DI As Single
        Dim DiamE As Single
        Dim GAM As Single
        Dim CP As Single
        Dim conducib As Single
        Dim MU As Single
        Dim AirVel As Single
        Dim RaD As Single
        Dim RaW As Single
        Dim DPaNr As Single
        Dim dPsWNr As Single
    End Structure

    ''' <summary>
    ''' Leng is Integer while the other members are Single. A fractional length assigned under
    ''' Option Strict Off is rounded to even, so 1250.5 becomes 1250.
    ''' </summary>
    Public Structure CapilData
        Dim DiamOut As Single       ' Diametro di uscita Cap 
        Dim DiamIn As Single        ' Diametro di Ingresso Cap
        Dim Leng As Integer       ' Lunghezza Cap.
        Dim DW As Single            ' Diametro in mm usato da DL080
        Dim VW As Single            ' Densita' del liquido 
        Dim VM As Single
        Dim VT As Single            ' Residuo da Eliminare 
        Dim VX As Single
        Dim RM As Single
        Dim RX As Single
        Dim F1 As Single
        Dim F2 As Single
        Dim PL As Single
        Dim P8 As Single
        Dim PT As Single
        Dim P9 As Single
        Dim DQ As Single            ' Residuo di derivazione 
        Dim DG As Single
        Dim XM As Single
        Dim YM As Single
    End Structure

    ''' <summary>
    ''' Widths add up to 58 characters: 56 of data plus the two-character crlf field. The
    ''' one-character F fields alternate with the seven-character V fields.
    ''' </summary>
    Public Structure FluidRecord
        <VBFixedString(1)> _
        Public F1 As String
        <VBFixedString(3)> _
        Public C1 As String
        <VBFixedString(1)> _
        Public F2 As String
        <VBFixedString(2)> _
        Public C2 As String
        <VBFixedString(1)> _
        Public f3 As String      ' 3 Fluido x 1 tensione x 1 frequenza x 1 classe x 1 potbase
        '       = 3 opzioni
        '1=gas naturale 2=freon 3=inline
        <VBFixedString(7)> _
        Public V1 As String
        <VBFixedString(1)> _
        Public F4 As String
        <VBFixedString(7)> _
        Public V2 As String
        <VBFixedString(1)> _
        Public F5 As String
        <VBFixedString(7)> _
        Public V3 As String
        <VBFixedString(1)> _
        Public F6 As String
        <VBFixedString(7)> _
        Public V4 As String
        <VBFixedString(1)> _
        Public F7 As String
        <VBFixedString(7)> _
        Public V5 As String
        <VBFixedString(1)> _
        Public F8 As String
        <VBFixedString(7)> _
        Public V6 As String
        <VBFixedString(1)> _
        Public f9 As String
        ''' <summary>
        ''' This field keeps each record at 58 characters even when its content is not used.
        ''' </summary>
        <VBFixedString(2)> _
        Public crlf As String
    End Structure

    ''' <summary>
    ''' The record is 87 characters wide. Most flags have documented values of one digit but a width
    ''' of two, so comparisons must allow for the second character.
    ''' </summary>
    Public Structure PermitRecord
        <VBFixedString(2)> _
        Public CalcoloCoils As String       ' Calcolo I Bobine / Coils. Permit for Operator 0=No    1=Yes
        <VBFixedString(2)> _
        Public RDT As String       ' Valuta Elementi Sussidiari  / Rating Sheet for Operator.  Permit for Operator 0=No   1=Yes
        <VBFixedString(2)> _
        Public CostiSpir As String       ' Costruzione Spiralti/ Spirals Fab. Cost Permit for Operator 0=No  1=Yes
        <VBFixedString(2)> _
        Public Orders As String       ' Gestione Ordini / Orders Management. Permit for Operator 0=No  1=Yes
        <VBFixedString(2)> _
        Public ARI410 As String       ' Calcolo aria  702 / Air Calc 702
        <VBFixedString(2)> _
        Public CodChang As String       ' Messa a Punto.   Modify/Update Permit for Operator 0=No  1=Modif
        <VBFixedString(2)> _
        Public Rtc As String       ' Cost. Ren.to termico / Thermal efficiency Permit for Operator 0=No  1=Yes
        <VBFixedString(2)> _
        Public MCOIL As String       ' I-Coil Software Management Permit for Operator 0=No  1=Yes
        <VBFixedString(2)> _
        Public Costi6016 As String       ' Costi standard 60,16% / Std Prod.Costs 60.16% Permit for Operator 0=No  1=Yes
        <VBFixedString(2)> _
        Public CostiSpec As String       ' Costi Prod.se dal Grup.Sconti / Price Multperm for Operator 0=No  1=Yes
        <VBFixedString(5)> _
        Public Release As String       ' Release (99.01)
        <VBFixedString(3)> _
        Public FLDS As String       '  Enabled Fluids (''/E3S/R22/GS/')
        <VBFixedString(2)> _
        Public GEOMS As String       ' Grups (''/CT/Y/HC/ALL/B/D/RT/RD/')
        <VBFixedString(2)> _
        Public FINS As String     ' Fin materials availability  0/1,Cu,CuSn,Aisi304,Aisi316 1/2=Aluminium Al,AlVer,AlMg,Fe,FeZn
        <VBFixedString(2)> _
        Public TUBS As String       ' Tube Materials Availability (0) Cu (1) CuSn (2) CuNi10 (3) CuNi30 (4) Fe (5) FeZn
        <VBFixedString(3)> _
        Public FREOS As String       ' Allowed Freon Groups 0.0
        <VBFixedString(2)> _
        Public Coeff As String       ' Refrigerant secondary correction factors  0.0
        <VBFixedString(2)> _
        Public RcLine As String       ' Recirculation Rate Line 1.0  0=No 1=Yes
        <VBFixedString(2)> _
        Public SpessAlePermit As String       ' Fin thickness variable input: ( 0= fixed , 1= Variable )
        <VBFixedString(2)> _
        Public FreonTempPermit As String       ' Refrigerants Temperature Correction
        <VBFixedString(2)> _
        Public PrimFluidInt As String       ' ( 0= not allowed , 1= allowed )
        <VBFixedString(2)> _
        Public PrimGeom As String       ' ( 0= standard tot 1=not std. + std, 1= allowed )
        <VBFixedString(3)> _
        Public PercSupRisc As String     ' Coef. Aumentativo Sup. Scambio Risc. /  Mult. coeff. heat. Surface
        <VBFixedString(3)> _
        Public PercSupRaff As String       ' Coef. Aumentativo Sup. Scambio Raff.  /  Mult. coeff. heat. Surface
        <VBFixedString(2)> _
        Public SenzaPrezzi As String       ' Elenco senza prezzi  /  No prices on spec. print  0=No    1=Yes
        <VBFixedString(2)> _
        Public OpzioniStampa As String     ' Coefficiente distanza batterie  / Coil dist. coeff
        ''' <summary>
        ''' Cliente is 9 characters here but 18 in CoilRec, so a full CoilRec name does not fit this
        ''' field's width.
        ''' </summary>
        <VBFixedString(9)> _
        Public Cliente As String       ' Customer Name
        <VBFixedString(8)> _
        Public User As String       ' User Name
        <VBFixedString(1)> _
        Public filler1 As String       ' FILLER C 1 @ 304
        <VBFixedString(4)> _
        Public DiscountMult As String      ' Discount factor
        <VBFixedString(6)> _
        Public AgentPriceMult As String     ' Agent factor
    End Structure

    ''' <summary>
    ''' This is the working state of one calculation, grouped by the routines that use its members.
    ''' Members declared with Dim are Public. Fixed strings follow the same width rules as CoilRec.
    ''' Arrays nested in it, at any depth, are Nothing until ReDim and are shared by every copy.
    ''' </summary>
    Public Structure Aridata
        Dim KCAL As Single       ' entered Total Heat Requirement  kcal/h
        Dim Hinternal As Single        ' heat transfer coefficient kcal/h * m2 * °C
        Dim TempCondOut As Single
        Dim TempEvapoInlet As Single
        Dim EnthJ As Single      ' coil outlet air enthalpy ( kcal / kg )
        Dim F4 As Single    ' = 1st convert fluid code on first blank
        Dim FA As Single
        Dim GAMMASEC As Single        ' Specific Weight of dry air
        Dim GAMMAU As Single     ' Specific Weight of moist air
        Dim J1 As Single       ' entered coil inlet entapy   kcal / kg
        Dim J2 As Single       ' entered coil outlet entalpy  kcal / kg
        Dim KGARIAS As Single     ' weight flow of hdry air ( kg / h )
        Dim KGARIAU As Single    ' weight flow of hmoist air ( kg / h )
        Dim NPR As Integer
        Dim OutImperial As Integer
        Dim Pbatter As Single     ' coil barometric pressure ( mm Hg )
        Dim SENS As Integer      ' air flow direction 1 horizzonthal 2 vertical cross
        Dim SEZFRONT As Single       'ingresso aria m2
        Dim SPIR As Integer
        Dim SUP1 As Single     ' inlet air humidity ratio ( Kg/ Kg )
        Dim TBU As Single         ' inlet air wet bulb Temperature ( °C )
        Dim GycolPerc As Single
        Dim CpGlycol As Single
        Dim DensGlycol As Single
        Dim kGlycol As Single
        Dim VisGlycol As Single
        Dim GlycolMassVel As Single
        Dim Reynolds As Single
        Dim Prandtl As Single
        Dim Colburn As Single
        Dim TubeWallVisc As Single
        Dim ViscRatio As Single
        Dim MeanAirEnth As Single
        Dim AirTempAtTgm As Single    ' Air Temperature at Average Glycol Temperature
        Dim TubeWallTemp As Single    ' Tubes Temp
        Dim SurfTempAtTgm As Single
        Dim AirEnthAtTgm As Single
        Dim GlycolFricFac As Single
        Dim SpecGasCP As Single
        Dim SpecGasGam As Single
        Dim SpecGasESF As Single
        Dim IsSpecialGas As Integer
        Dim IsSpecialCp As Integer
        Dim IsSteamCoil As Integer
        Dim AC As Single
        Dim ACD As Single
        Dim ACW As Single   'Controllo adiacenza alette
        Dim AF As Single        ' (Af)
        Dim AI As Single     ' surface area  (Ao)= Area coil (Aox) x NT(input da utente) 
        Dim AIX As Single     ' SURFACE AREA 
        Dim B As Single     ' 0.00003 /PA
        Dim C As Single
        Dim CAppr As Single
        Dim CATALOGO As Integer
        Dim CC As Single
        Dim CP As Single
        Dim CPG As Single
        Dim DF As Single       ' factor used in pressure drop autocalc routine   ( C )
        Dim DHM As Single    'DHM = Mean (overall coil)
        Dim DI As Single          'inner tube diameter
        Dim DiamE As Single    ' external tube diameter
        Dim DN As Single    ' fin collar diameter (mm)
        Dim DP60 As Single
        Dim DPAJ As Single    ' air side pressure drop J
        Dim DPH As Single      ' corrected  DHM  for ice formation calc
        Dim DPSW As Single
        Dim DPT As Single     ' total pr.loss requested
        Dim DPW As Single
        Dim DTM As Single      ' DTM
        Dim EC As Single
        Dim EFF As Single      ' no img
        Dim EFFN As Single
        Dim EQC As Single
        Dim ETA As Single       ' angle of superficial velocity between the crosstubes  (grade)
        Dim FattDpw As Single
        Dim FattSicu As Single
        Dim FAW As Single
        Dim FF As Single
        Dim FH As Single     ' no img
        Dim FT As Single    ' Fin 0-5-0-0-*     *=Thickness
        Dim FW As Single     ' factor in pressure drop autocalc routine (no img)
        ''' <summary>
        ''' This is Long here but Integer in BareTubeData.GEO, so copies into BTUB narrow the type.
        ''' </summary>
        Dim GEO As Long
        Dim H As Single         ' = convertion Input code
        Dim H1 As Single     ' not used (no img)
        Dim H2 As Single     ' not used (no img)
        Dim H21 As Single     ' not used (no img))
        Dim HB As Single    ' Low Border
        Dim HB1 As Single      ' not used (no img)
        Dim HES As Single
        Dim HiInput As Single
        Dim HM As Single    ' Average enthalpie req difference beetwen entring t
        Dim HS1 As Single
        Dim HS2 As Single
        Dim KB As Single           ' Border Factor 
        Dim KF As Single           ' Rate Velocity Value
        Dim KT As Single            ' Rate of Air Temperature
        Dim L As Single
        Dim LC As Single      'Approach
        Dim LD As Single    'Tubes number per Row
        Dim LE As Single    'Entry Area
        Dim LF As Single      '   Area (coil exchange surface) sq ft
        Dim LS As Single    'Total Row Area
        Dim LT As Single
        Dim M2CP As Single
        Dim NC As Single     ' number of circuits
        Dim NF As Single       ' NUMBER OF FIN
        Dim NH As Single
        Dim NR As Single       ' Number of Row
        Dim NrReq As Single
        Dim TotNT As Single        ' Input Total Ranghi
        Dim PERC As Single      ' glycol percentage
        Dim PI As Single
        Dim PS As Single
        Dim QA As Single
        Dim QADRY As Single
        Dim QT As Single    ' QTW + QTD  Kcal/h
        Dim QS As Single    ' Sensible Heat
        Dim QTD As Single     ' heat transf. by the steam (kcal/h)
        Dim QTW As Single    'heat exchange Kcal / hour  condensato a acqua
        Dim QUEF As Single
        Dim RaD As Single
        Dim RaW As Single
        Dim RCONT As Single   ' Recirculation rate
        Dim RF As Single      'Code of Frost 0=no frost 1=frost
        Dim RMD As Single   ' water density at temperature T1
        Dim RMW As Single    ' air density at temperature T1
        Dim RT As Single
        Dim RW As Single
        Dim T1wb As Single      ' Input temp. bulbo umido ingresso aria (°C)
        Dim T2wb As Single    ' Input temp. bulbo umido uscita aria (°C)
        Dim T1 As Single      ' Input Ingresso aria al bulbo Secco (°C)
        Dim T2 As Single
        Dim T21 As Single
        Dim TB As Single     ' delta t max tw-t1
        Dim TES As Single
        Dim TS1 As Single    ' air surface exchange temp (<t1 and<t2)
        Dim TS2 As Single
        Dim TSM As Single    ' media tra Ts1 e Ts2
        Dim TubThick As Single   ' tube thickness mm
        Dim TW1 As Single       ' Input Temp Fluido
        Dim TW2 As Single
        Dim TWB As Single     'BT Acqua - serve per altro
        Dim TWB1 As Single       'BU acqua in uscita (Tw - 3,16°C)
        Dim TWM As Single    ' Total Mean temp glycol
        Dim TWMforFW As Single    ' Twm BEFORE freez corretc.
        Dim GlycolTwmInp As Single       ' Tfm before Ice assign
        Dim VA As Single
        Dim VW As Single    ' freon flow (cu.mt./h)
        Dim WA As Single      'Flow Rate Portata aria minima (kg/h) 
        Dim WA60 As Single
        Dim WW As Single      ' Glycol Flow Rate
        Dim WWI As Single
        Dim X1 As Single
        Dim X2 As Single
        Dim XB As Single
        Dim XE As Single
        Dim Y As Single     ' Tube External Diameter
        Dim YE As Single
        Dim YF As Single
        Dim YN As Single
        Dim YR As Single
        Dim TS As Single      ' Temp. Aria all'interno allo scambio della batter
        Dim UDB As Single    ' Overall Heat Transfert Coefficent 
        Dim ULT As Long
        Dim UR As Single    ' Rate of Humidity Value
        Dim UR1 As Single       ' RH aria in entrata 
        Dim UR1I As Single
        Dim UR2 As Single     ' RH in uscita
        Dim URH As Single
        ''' <summary>
        ''' In the formula in that comment, 0.0174533 equals π/180 and turns ETA from degrees into
        ''' radians for SIN. For ETA = 30, SIN gives 0.5 and X = 101.6·J(6).
        ''' </summary>
        Dim X As Single      'X=50.8*J(6)/SIN(ETA*0.0174533)'
        '----------------------
        ' Used only by  VPID250(AllParams]
        Dim TS11 As Single
        Dim HS11 As Single
        Dim VELACQUA As Single  ' Liquid velocity
        Dim POTACQUA As Single  ' Liquid pressure drop
        Dim LITRIACQ As Single
        Dim f3 As Single
        Dim SCARTO As Single
        Dim VELARIA As Single    ' air velocity 
        Dim DPbatter As Single
        Dim POTARIA As Single   ' Pressure Drop Value
        '------------------------
        ' Used only by ARIMEDA
        Dim TE As Single   ' Fluid inlet temperature
        Dim SENSIB As Single
        Dim C0 As Single
        Dim E As Single
        Dim DTA As Single     'DTA Mean temperature interval
        Dim DPST As Single
        Dim RatioM As Single      'M Ratio between liquid side area and air side area
        Dim DTW As Single   'O - difference between the inlet and outlet fluid temperature
        Dim WhatCp As Long     ' 0 = PB96, 1 = Gas,: 2 = Yara
        Dim CpARI As Single     ' Specific heat = AriCp)
        '-----------------------
        ' Used only by ARISS2
        Dim TubeSpac As Single    'interrank distance 
        Dim FinSpac As Single    ' value of fins spacing in mm
        Dim RealSampleFinSp As Single    ' Real Sample Fin Spacing
        Dim NtPerRow As Integer
        Dim StandardCalc As Integer
        Dim STDSTDcalc As Integer     '  STDSTD calculation code0 STd/Std 1 Non Std/Non Std 2 Non Std/Std 3 Sta/Non Std
        Dim TubMat As Integer
        Dim FinMat As Integer      ' 1=AlMg3 8=Alu-Ver Alluminio inizia 10 filo
        Dim NNorm As Integer
        Dim LastCalc As Integer
        Dim RowSpac As Single          ' Distance btw the tubes row
        Dim DPAJinput As Single
        Dim DPWinput As Single
        Dim Geometria As Integer
        Dim FluidoInt As Integer      ' Fluid inside tubes (1=gas, 2=freon, 3=glycol)
        Dim Fconv As Single
        Dim F As Single
        Dim Laser As Integer
        Dim PressedKey As Integer
        Dim jDiam As Integer

        '----------------
        ' Used by LACO2
        ' Working variables
        Dim IsSprayCoil As Integer
        Dim T As Single
        Dim pvs As Single

        '----------------
        ' Used by FOULIN
        Dim TOLER As Single
        ' Used in routine TT03
        Dim CROSS As Integer
        Dim W As Single        ' Tubes number per Circuit  (W=Np)

        '-----------------
        ' Used by  LVALD5.bas
        Dim RR As Single         ' number of circuit
        ' of ARIC005 Coil calculation
        Dim AP As Single   'area of inlet air
        Dim ASUP As Single       ' air velocity  ( m / s )
        Dim AB As Single    'area of outlet air
        Dim AO As Single   ' total extern surface area
        '       (transmission surface of the grading tube)
        Dim PARALLEL As Integer
        ' Used by ARIC005
        Dim SurfFactVal As Single
        Dim RC As Single                    ' 09/06/2006
        Dim PowerTolerPerc As Single
        Dim glycTE As Single
        Dim glycTU As Single
        Dim glycPERC As Single
        Dim glycPS As Single
        ' Used by ARIC005, but NOT set yet
        Dim glycCS As Single
        Dim glycCON As Single
        Dim glycVIS As Single
        Dim I As Long
        Dim IsRF As Integer
        ' Used by LVALD5,ARIC005, DL093
        Dim InletSaturTemp As Single
        Dim DeltaTDrop As Single
        Dim EnvelopDrop As Single
        Dim IsTurboFin As Long
        Dim CalSpecif As Single
        Dim LiqConductiv As Single
        Dim PA As Single
        ' Liquid Specific Weight 
        Dim PesoSpecif As Single
        Dim VIS As Single
        ' Used by  LVALD5.bas  DL076.bas
        Dim QuotB As Single ' approach ( C )
        Dim ReqPowerKcalh As Single
        Dim T2Reqrd As Single
        Dim CoilTubeDiamIn As Single

        ''' <summary>
        ''' This is 80 characters wide, while CoilOutputData.ER is 72. A message that uses the last
        ''' 8 characters does not fit ER's fixed width.
        ''' </summary>
        <VBFixedString(80)> Dim ErMesg As String ' ALT 06 STOP POSSIB CORR

        ''' <summary>
        ''' This is four characters wide, the same as CoilOutputData.ERCode, so codes copy across at
        ''' full width.
        ''' </summary>
        <VBFixedString(4)> Dim ErCode As String

        <VBFixedString(80)> Public CommandArgs As String

        '-----------------------------
        ' Glycol Valutation Data Structure
        <VBFixedString(32)> Public glycEr As String

        <VBFixedString(8)> Public RefrigNam As String
        <VBFixedString(7)> Public TubeMatNam As String
        <VBFixedString(7)> Public FinMatNam As String
        <VBFixedString(3)> Public BAGN As String ' "BAG o "BAN"
        <VBFixedString(5)> Public Program As String
        ''' <summary>
        ''' These are nested value types. Copying ARI copies both, including their fixed-width
        ''' strings.
        ''' </summary>
        Public TubeSide As GlycolData
        Public AirSide As GlycolData       'ARI system only
        ''' <summary>
        ''' Dati occupies 255 characters, and the one-character filler after it brings the pair to
        ''' 256.
        ''' </summary>
        Public Dati As CoilRec
        <VBFixedString(1)> Public CoilRecFiller As String
        Public BTUB As BareTubeData       ' ARISS1 ARISS2
        Public NCGas As Integer ' Numero della carica di freon
        Public PosizVap As Integer ' Posizione dell'entrata vapore 1=Bassa 0=Alta
        Public Prezzo As Single ' Valore del prezzo della batteria  
        Public Capil As CapilData ' Dati per il calcolo dei capillari
        Public FrameDepth As Single       '170617
        Public DiamAttac As Single        '270617
        Public DiamAttacUsc As Single        '270617
        Public CoilFTA As Single          'Unit Connection
        Public CoilFTB As Single          'Coil Weight    '011017
        ''' <summary>
        ''' This is a nested structure whose ConducFin array stays shared between copies of ARI.
        ''' </summary>
        Public FinCod As FinCodes     ' Values of machine code
        Public TubCod As TubeCodes      'NuoveBatt ctbcod riammessa
        Public FreoNum As Integer         ' Current freon number
        Public CoilFeedCode As Integer    ' Coil inlet feedback code
        Public CoilTubeOutDiam As Single  ' Convert Code for Tube Diam Out
        Public AltezzaPacco As Single 'altezzapacco
        Public AltTelaioInf As Single ' Altezza Telaio inferiore (rispetto asse tubi)
        Public AltTelaioSup As Single ' Altezza Telaio superiore
        Public EffectiveFaceHi As Single  ' coilheigth
        Public ExtFrame As Integer
        Public Overall As Integer
        Public OverallB As Integer
        Public QuotaCurve As Single       ' Quota dal bordo inferiore svolgimento curve
        Public QuotaD As Single           ' Quota dall'asse batteria bordo sinistro lamiera
        Public QuotaE As Single           ' Quota dall'asse batteria bordo inferiore lamiera
        Public QuotaF As Single           ' Quota dall'asse batteria bordo destro lamiera
        Public QuotaG As Single           ' Quota dall'asse batteria bordo superiore lamiera
        Public QuotaH As Single           ' Quota dal bordo inferiore svolgimento curve
        Public Volint As Single
        Public Superf As Single
        Public LungAttacchi As Integer
        Public HeatOrCool As Integer
        Public IA As Single
        Public AltTelaioLat As Single ' Altezza telaio lato Attacchi
        Public CoilWeight As Single
        <VBFixedString(6)> _
        Public InletConnection As String 'Diametro attacchi input
        <VBFixedString(6)> _
        Public OutConnection As String 'Diametro attacchi output
        Public NT As Single               ' N. Tubes  Nt
        Public IsGlycol As Integer
        Public QW As Single

        <VBFixedString(2)> _
        Public FunctionString As String   ' Identifies the caller routine
        <VBFixedString(2)> _
        Public Patch As String        ' 0 = use old Dp curves,  1=use Max Dp for Pmost 1=use Max Dp for Pmost forced 1
        '
        '    freon properties routine working variables
        ' Freon selezionato  
        Public AvailFin As AvailFinCodes ' finned pack code for current tube & materials
        Public AvailTub As AvailTubCodes
        '----------------------------------------------------------------------
        ' All the follow comes from   INP4
        <VBFixedString(8)> _
        Public PASSO As String     ' passo tra le alette
        ' Permit record for Nt/ASL coil opzion autodimension
        ' 1=Pacco Zigrinato        1=Builtin Radiators
        ' 2=Pacco non alettato     2=Pacco Liscio
        ' 3=Costi Prod da 6016      3=Spiralati da 6016
        ' 4=Modify Nt/ASL coil opz  4=Modify Nt/ASL coil opz
        '   and freon code
        ' 5=freon Entering Temp    5=freon Entering Temp
        ' 6=setta option rifer aria   7=Inp Air Press
        ' from disk
        ' 7=Click Riferim Commessa
        ' 8=Click Variabile
        ' 9=Variabile                9=Variabile
        '10=Tipo Aria                10=Tipo Aria
        ' from disk
        '11=Sovrapp tubi            11=Sovrapp tubi
        Public PERM As PermitRecord
        <VBFixedString(1)> _
        Public Patch1 As String         ' FILLER C 1 @ 860
        <VBFixedString(4)> _
        Public VALUTA As String        ' Valuta
        <VBFixedString(4)> _
        Public VALUTA1 As String    ' Valuta per le stampe
        Public Cambio As Single    ' Cambio
        ''' <summary>
        ''' This is Integer, while Solutions.HalfRow is Single. See the rounding rule there.
        ''' </summary>
        Public HalfRow As Integer       ' Half rows number
        Public RealTotNT As Single     ' Real Total Nt  (Nt* numberOfbatteries)
        Public MaxDPW As Single  ' dpw max calculable - USED ONLY IN ARIC005
        Public IsQwFromInput As Integer    ' fluid flow is in input (1), not computed
        Public SIUnits As Integer ' UserSIUnits
        Public PRESS As Single  ' Insert Pressure Input Code
        Public SpessAleStd As Single    'Spacing std che sarebbe il corrispettivo
        Public ExtSurfFact As Single
        Public NrInput As Integer
        Public ResaMax As Integer
        Public IsRefrSpec As Integer  ' Is Not A Normal Refrigerant (from REF050)
        Public KGM3 As Single               ' inlet air density  (  kg / m3 )
        Public DryKGH As Single             ' Recirculation rate
        Public ActualAirMCH As Single     ' air avarage density
        Public StdMCH As Single
        Public AirEntalpy1 As Single        ' MOllier Code Air Entalpy
        Public AirG As Single    ' aria usc freon *.001 (metri cubi)
        Public AirG0 As Single    ' volume in uscita (m3/h)x0.001            'AG0 = alette AF0=noalette
        Public AirGC As Single    ' aria ing freon  *.001 (metri cubi)
        Public AirPressDrop As Single  ' air side pressure drop (not using FW) 4 DL091
        Public AirT2 As Single     ' T2A
        Public BendEquLen As Single
        Public CalcPower As Single
        Public CircNotPossib As Integer
        Public CircEDOk As Integer          '  Circuito con DT fluido  < del 20% del DT teorico DTF
        Public CondAcqua As Single  ' calore asportato dal condensato dell'acqua *.000
        Public CircValLoop As Integer
        Public ColleEquLen As Single
        Public CondP01 As Single      ' Cp Aria Umida (Kcal/ Kg °C)
        Public CpAriaUmid As Single   ' Cp of human aria  Add Dev Aug 26 09
        Public CpRefGas As Single
        Public CPRZ As Integer
        Public DeltaTEnt As Single   ' DeltaTener
        Public FreonDJ As Single
        Public DpaBaseCost As Single    ' some smal # = =LOG(D8/1000) A.K.A B20
        Public DpaMinRc As Single   ' minimum ricircolo
        Public DPAmmH2O As Single     ' Pressure drop (mm H2O) = 9.81E-04 *DpaPaEff = DPaMmH2o
        Public DPariaSecca As Single
        Public DpaNrExpo As Single     ' it is called A.K.A. A59
        Public DpaVelExpo As Single   ' it is called A.K.A. A58
        Public DpParmP7 As Single      '  P7 function paramenter e.g.= 0.0044489    C 52   6
        Public DpParmP8 As Single      '  P8 function paramenter e.g.= 13.4      C 236      6
        Public DpParmP9 As Single      '  (typic = 9.23 or 10.28 or 11.23 )
        Public DPW0 As Single      ' Glycol pressure drop mm of H2O
        Public DPWmH2O As Single    ' pressure drop in mmH2O (DPTT)
        Public DtPrec As Single      ' Tm - Twm
        Public DU As Single
        Public EvapoDeltEnt As Single
        Public evapoXK As Single
        Public FaceM2 As Single    ' Ingresso Aria m2
        Public FoulingFac As Single
        ''' <summary>
        ''' This is an index into FinSpcs.Vals and is not checked against its bounds by this type.
        ''' </summary>
        Public FinSpacIDX As Integer      ' index into FinSpaces (from Cond001)
        Public FreonDPW As Single     ' temperature drop
        Public GasDensity As Single
        Public GasInFract As Single
        Public GasOutFract As Single
        Public GasVelocity As Single
        Public GlobalU As Single
        Public HfExternal As Single  ' a.k.a    H1 when ouput Scambio  
        Public HFA As Single        ' fattore correzione h secondo area
        Public HFB As Single       ' fattore aumento quota slm
        Public HRExternal As Single
        ' Tub = Tubes Note using a foot of ft   1in=0.305 so tube Pos = TubePos*0.025
        Public TubePitch As Single
        Public IsFixedFinSpac As Integer          ' Spacing fisso 
        Public IsWithAirOffTemp As Integer   ' corr for air off temperature
        Public IsWithRcFix As Integer       '  with rc
        Public J1AirIn As Single
        Public J2AirIn As Single
        Public LiqConduct As Single ' calore asportato o fornito  kcal /h
        Public LiqDensity As Single
        Public LiqHeatCapac As Single
        Public MaxPossibPower As Single     ' USED IN Lval005 Conv Driver
        Public MeanGasFract As Single
        Public MeanGasRey As Single
        Public MeanLiqFract As Single
        Public MeanLiqRey As Single
        Public MinCircNum As Single    ' tube in parall minimum number
        Public PrecCircNum As Integer       ' valorre Prec di Numero Circuiti
        Public NominalDiamIn As Single     ' ie 1/2 =13 e 3/4 =19  cu.in
        Public BestCircuit As Integer 'migliore numero di circuito calcolcat in NrCircProb
        Public NR1 As Single             ' group of rough indicator of current circuit check
        Public NR2 As Single
        Public NussParm As Single       ' The real value is what used to be called B4(no img)
        Public MaxTubInSer As Integer
        Public OverallA As Integer   ' requires numeric value   altezza esterna  H1
        Public PrecPower As Single
        Public PrefixedCirc As Single
        Public FreonPX As Single    ' Sarebbe il parametro PX che potrebbe essere P8
        Public RDT As Integer  '  = RDT  PB56 Rating Code   (1=Pkg 2=Scomp 3=PELTELOR)
        Public NumOfRey As Single     ' numero di Reynold x 10
        Public ResaMaxIP As Integer 'Usato in ARIC005
        Public ResaMaxIQ As Integer 'Usato in ARIC005 che va poi ad Arimeda
        Public ExecAriCalc As Integer       ' ExecAriCalc= 0,1,2 Diaframma ,3 Portata) Initi
        Public mH2oPerGrado As Single   ' Ice 'A.K.A = H4
        Public SupIntern As Single            ' Internal coil area
        Public SteamHighVel As Integer
        Public SurfOfOneTube As Single
        Public EnteringWB As Single
        Public LeavingWB As Single
        Public TempDiffer As Single
        Public TempMed As Single
        Public TotEquivLen As Single
        Public FluidSaturTemp As Single
        Public TubParmF1 As Single 'tubes parameters
        Public TubParmF2 As Single
        Public TubParmP1 As Single
        Public TubParmP2 As Single
        Public TubParmPL As Single
        Public TubParmPT As Single
        Public TubeSection As Single
        Public AriCycles As Integer  ' 0 = Air calculation not yet done, 1 = satururation de
        '                           2 = room design,3 = ENV test
        '                           5=ScientTemp
        Public HeaderSizeIdx As Integer   ' additional string at end part number index collettor 2
        Public OrifDpkPa As Single     ' from the Orifice Diameter calculation
        Public OrifDiamMm As Single   ' from the Orifice Flow calculation  as
        Public FrazTrattata As Single
        Public UNIT As Integer          ' current unit system 0 = metric, 1= imperial
        Public UmidRel1 As Single
        Public UmidRel2 As Single
        Public UR2R As Single
        Public TU As Single
        Public FinSpcs As FinSpaces     ' possble standard space
        Public VaStd As Single 'standard veoli
        Public VaEffect As Single
        Public ViscoPoise As Single
        Public GasViscoPoise As Single
        ' Results of U/r or Ps solution
        Public Solution() As Solutions
        Public WaterHighVel As Integer
        ' Gestione VelAcqua alta
        Public WaterDpCosCooling As Single
        Public WaterDpCosHeating As Single
        Public HalfTubeHeight As Single
        Public X1gg As Single
        Public X2gg As Single
        '----------------------------------------
        '  USED BY GVZAHT
        Public REGISTRATION As ProType.Record
        Public CicloSelezione As Integer
        Public CicloStampaMultipla As Integer
        Public revisinput As Integer
        Public revisione As Integer
        Public CicloStampa As Integer
        <VBFixedString(4)> Public SpessTubStd As String
        Public StandardMatTub As Integer
        Public COpt As ConstrOpt ' Option della calc ottimale dei materiali
        Public PesoPacco As Single
        Public WithFactors As Integer
        Public ExtraPED As Single
        ''' <summary>
        ''' This is ten characters wide, while CoilOutputData.CatPED is eight, so the last two
        ''' characters do not fit there.
        ''' </summary>
        <VBFixedString(10)> Public CatPed As String
        <VBFixedString(5)> Public PreMax As String
        ''' <summary>
        ''' This text field is separate from the module-level Single TempMax.
        ''' </summary>
        <VBFixedString(5)> Public TempMax As String

        ' Material
        Public InDataFrameMat As Integer
        <VBFixedString(8)> Public MatFrame As String
        Public InDataCollMat As Integer
        <VBFixedString(8)> Public MatColl As String
        ' fine Material

        Public IntX As Integer

        Public IntY As Integer

        Public Psup As Integer

        Public Pinf As Integer
        Public PressFreon As Single
        Public PressFreonAbs As Single
        Public BordoSup As Single
        Public BordoInf As Single
        Public ModoFTB As Single '0=Scambio 1=(1/A+1/B) 2=1-e^mX   

    End Structure

End Module
