' The library keeps its state in shared fields and numbered file channels, and DATIFIX reads
' wgeom.dat from the current directory: the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test harness: builds the Aridata record that TreSTc builds from a valid CoilInputData, and
''' runs the calculation stages that TreSTc runs behind the licence check.
''' </summary>
Public Module Coil

    ''' <summary>A water cooling coil of geometry 1 (P60-16), copper tubes and aluminium fins at
    ''' 2.5 mm, face 1000 x 600 mm, 4 rows: air 1.39 m3/s at 27 °C / 50 %, water 7 to 12 °C.</summary>
    Public Function WaterCooling() As Types.CoilInputData
        ' Turns a test coil description into the Aridata record that the calculation stages read,
        ' then runs those stages. Fill formats each input number as a text field in Dati and maps
        ' the material, geometry and function codes through 1-based Choose tables. It then adds
        ' fluid-specific fields for glycol, steam or refrigerant, and resets the shared
        ' publicPrezzi flags. Calculate takes the filled record by reference and runs the stages
        ' in order; each stage runs only while ErCode and ErMesg are still blank. Fill must
        ' therefore come before Calculate.
        Dim d As Types.CoilInputData
        d.FunctionType = 1 : d.T1 = 27 : d.UR1 = 50 : d.TEIn = 7 : d.TUIn = 12 : d.AQIn = 1.39
        d.FixedCoilGeom = 1 : d.TubeMaterial = 1 : d.FinMaterial = 1 : d.FixedFinSpacing = 2.5
        d.LAIn = 1000 : d.HBIn = 600 : d.NRIn = 4 : d.SafetyF = 1 : d.DWIn = 50
        Return d
    End Function

    ''' <summary>Fills an Aridata from InData the way TreSTc does for input that passes its checks.</summary>
    Public Function Fill(ByVal d As Types.CoilInputData) As AriType.Aridata
        ' Relative file names such as wgeom.dat are then found next to the test assembly.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim B As AriType.Aridata
        B.UNIT = 1 : B.SIUnits = -1 : B.ExtFrame = 0 : B.ErMesg = "" : B.ErCode = ""
        With B.Dati
            .Cliente = "" : .riferim = "" : .data1 = "" : .UNIT = "1" : .rifDisk = "" : .data2 = ""
            .m3h = Format(d.AQIn, "0.000") : .KGM3 = "" : .kgh = ""
            ' A zero inlet temperature would format as "0.000", so it is replaced and the field
            ' never reads exactly zero.
            .T1 = Format(d.T1, "0.000") : If .T1 = "0.000" Then .T1 = "0.0001"
            .UR1 = Format(d.UR1, "0.00") : .TBU1 = Format(d.WB1, "0.00")
            .J1 = "" : .T2 = Format(d.t2in, "0.00") : .UR2 = Format(d.U2In, "0.00") : .TBU2 = "" : .J2 = ""
            .KCALH = Format(d.PotRIn, "0.000")
            .TE = Format(d.TEIn, "000.00") : If .TE = "000.00" Then .TE = "0.0001"
            .TU = Format(d.TUIn, "000.00") : .litrih = Format(d.WQIn, "00.000")
            ' TU is replaced only when both TU and litrih format as zero; when a water flow is
            ' given, a zero outlet temperature stays "000.00".
            If .TU = "000.00" And .litrih = "00.000" Then .TU = "0.0001"
            .NCI = Format(d.NCIn, "0") : .DpwMax = Format(d.DWIn, "00.0") : .ProgVersion = "3"
            .PressVapore = "" : .TMED = Format(d.GLYCOLTEMP, "0.00") : .numRefrig = "" : .trtv = ""
            .PERC = Format(d.GLYCOLCONC, "0.00") : .A = Format(d.LAIn, "0") : .B = Format(d.HBIn, "0")
            .VA = Format(d.VAirIn, "0.00") : .FF = "" : .TECorSI = "" : .NCGas = ""
            .PosizVap = Format(d.PosizVap, "0") : .PRESSARIA = "" : .CROSS = "0"
            ' Choose picks the nth listed code, counting from 1, so TubeMaterial 3 gives "5". An
            ' index outside the list returns Nothing.
            .MatTubi = Choose(d.TubeMaterial, "1", "2", "5", "7", "8")
            .MatAlet = Choose(d.FinMaterial, "1", "2", "3", "4", "6", "8", "9")
            .Geometria = Choose(d.FixedCoilGeom, "1", "2", "10", "3")
            ' A zero thickness takes the default for the mapped codes: copper "1" on geometry "1"
            ' gives 0.4, written "0.40".
            .SpessTub = Format(If(d.TubeThick = 0, DefaultTubeThick(.MatTubi, .Geometria), d.TubeThick), "0.00")
            .PA = Format(d.FixedFinSpacing, "0.00")
            ' Val("2.00") is 2, so a 2 mm spacing with fin code 6 or above becomes "2.1" before
            ' the default fin thickness is chosen from it.
            If Val(.PA) = 2 And Val(.MatAlet) >= 6 Then .PA = "2.1"
            ' For WaterCooling, fin "1", geometry "1" and spacing 2.5 give 0.12, written "0.120".
            .SpessAle = Format(If(d.FinThick = 0, DefaultFinThick(.MatAlet, .Geometria, Val(.PA)), d.FinThick), "0.000")
            .FC = Format(d.SafetyF, "0.00") : .CoeffPrezzo = Format(d.DiscountFactor, "0")
            .FA = "" : .RC = "" : .Ricircolo = "" : .TliqTsurr = "" : .NR = Format(d.NRIn, "00")
            .OverallFinned = If(d.Overall = 1, "O", "F")
            .FluidoInt = Choose(d.FunctionType, "1", "5", "3", "4", "7")
            .TOLER = If(d.CalcType = 1, Format(d.SCARTO, "0"), "0")
            ' CalcType 0, 1 and 2 map to "0", "4" and "8".
            .ConstrOpt1 = Choose(d.CalcType + 1, "0", "4", "8")
        End With
        ' A zero border is stored as 40.
        B.BordoSup = If(d.UpperBorder = 0, 40, d.UpperBorder)
        B.BordoInf = If(d.LowerBorder = 0, 40, d.LowerBorder)
        B.ModoFTB = If(d.Overall = 1, d.OverallMode, 0)
        ' For function types 2 and 5, TMED is 0 when a flow is given without a glycol temperature.
        ' Otherwise it is the mean water temperature: 7 and 12 give "9.50".
        If d.FunctionType = 2 Or d.FunctionType = 5 Then
            If Val(B.Dati.litrih) > 0 And d.GLYCOLTEMP = 0 Then
                B.Dati.TMED = 0
            ElseIf d.GLYCOLTEMP = 0 Then
                B.Dati.TMED = Format((d.TEIn + d.TUIn) / 2, "0.00")
            End If
        ElseIf d.FunctionType = 3 Then
            ' Steam: saturation temperature from PressVapSat as TreSTc computes it.
            B.Dati.PressVapore = Format(d.PressVapSat, "00.00")
            ' With PressVapSat 1, p = (1/0.981 + 1)/1.033 ≈ 1.955. That selects Ss 13.2255 and RR
            ' 4937.29, so Ts = 4937.29/(13.2255 − ln 1.955) − 273 ≈ 120.25.
            Dim p As Single = (d.PressVapSat / 0.981 + 1) / 1.033
            Dim Ss As Single = 17.35, RR As Single = 6140
            ' Each later If overrides the earlier ones, so the highest threshold that p passes
            ' sets both constants.
            If p > 0.0081 Then Ss = 14.07 : RR = 5231
            If p > 0.5 Then Ss = 13.2255 : RR = 4937.29
            If p > 5 Then Ss = 12.7012 : RR = 4717.06
            Dim Ts As Single = RR / (Ss - Math.Log(p)) - 273.0
            B.Dati.trtv = Format(Ts, "0.00") : B.Dati.TliqTsurr = B.Dati.trtv
            B.Dati.NCGas = "1" : B.Dati.TE = "" : B.Dati.TU = ""
        ElseIf d.FunctionType = 4 Then
            B.Dati.trtv = Format(d.TEIn, "0.00")
            ' Air warmer than the refrigerant gives "30.00"; otherwise the field is "70.00".
            B.Dati.TliqTsurr = If(Val(B.Dati.T1) > Val(B.Dati.trtv), "30.00", "70.00")
            B.Dati.numRefrig = Choose(d.FluidNumber, "2", "4", "6", "7", "10", "14", "16", "17", "18")
            ' Any NcGasFreon other than 1 or 2 is stored as "1".
            B.Dati.NCGas = If(d.NcGasFreon = 1 Or d.NcGasFreon = 2, Format(d.NcGasFreon, "0"), "1")
            B.Dati.Ricircolo = "1"
        End If
        B.CicloSelezione = -1 : B.CicloStampa = 0
        ' CalcType 0 leaves ExecAriCalc at 0, and that is the only case in which Calculate runs
        ' DimensCalc.
        B.ExecAriCalc = If(d.CalcType = 1 Or d.CalcType = 2, -1, 0) : B.WithFactors = B.ExecAriCalc
        B.CPRZ = -1 : B.RDT = 0 : B.CommandArgs = "" : B.OrifDpkPa = 0 : B.OrifDiamMm = 0 : B.PressedKey = 0
        B.REGISTRATION.Cliente = "" : B.REGISTRATION.User = ""
        B.InDataFrameMat = d.FrameMat
        B.InDataCollMat = d.CollMat
        If Val(B.Dati.MatTubi) <= 2 And d.FunctionType = 4 Then B.InDataCollMat = 2
        ' This runs after the previous line, so tube codes 5 and above end with header material 0
        ' even for refrigerant.
        If Val(B.Dati.MatTubi) >= 5 Then B.InDataCollMat = 0
        ' Resets the shared price state so that settings made by one test do not reach the next.
        publicPrezzi.PrezziNuovi = False
        publicPrezzi.InDataProtection = 0
        Return B
    End Function

    Private Function DefaultTubeThick(mat As String, geo As String) As Single
        Select Case mat
            Case "5" : Return 1.5
            Case "7", "8" : Return 1.0
            Case Else : Return If(geo = "3", 0.35, 0.4)
        End Select
    End Function

    ''' <summary>
    ''' Fin material is checked before geometry. For example, aluminium on geometry "10" at 4.5 mm
    ''' gives 0.18.
    ''' </summary>
    Private Function DefaultFinThick(mat As String, geo As String, pa As Single) As Single
        If mat = "2" Or mat = "3" Then Return 0.1
        If mat = "6" Then Return 0.2
        If mat = "8" Or mat = "9" Then Return 0.15
        If geo = "3" Then Return If(pa <= 4, 0.115, 0.23)
        If geo = "10" Then Return If(pa <= 4, 0.12, If(pa <= 5, 0.18, 0.23))
        Return If(pa <= 4, 0.12, 0.23)
    End Function

    ''' <summary>Runs the tube-thickness check of refrigerant coils with copper tubes, PrelimDefs,
    ''' CheckDataCycle and CalcoloBatterie (and DimensCalc for CalcType 0) as TreSTc does.</summary>
    Public Sub Calculate(ByRef B As AriType.Aridata, Optional sizing As Boolean = True)
        ' The tube thickness check applies only to refrigerant with tube codes "1" or "2"; an
        ' error it sets stops every later stage.
        If B.Dati.FluidoInt = "4" And (B.Dati.MatTubi = "1" Or B.Dati.MatTubi = "2") Then MainClass3S.SubClass1.CheckSpessTubi_Freon(B)
        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then Calc2.PrelimDefs(B)
        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then AirUt3.CheckDataCycle(B)
        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
            Calc5.CalcoloBatterie(B)
            ' DimensCalc tests only ErMesg, so it runs even when CalcoloBatterie leaves just an
            ' ErCode. Passing sizing False skips it.
            If B.ErMesg.Trim = "" And sizing And B.ExecAriCalc = 0 Then Calc5.DimensCalc(B)
        End If
    End Sub
End Module
