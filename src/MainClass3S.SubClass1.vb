' Converts a late-bound coil request into the text fields of an AriType.Aridata record, checks
' tube, fin, geometry, frame and fluid choices against fixed tables, then runs the calculation and
' pricing stages and copies the results into OutData. Each failed check writes an error code and
' message and calls AzzeraOutput, which zeroes the result fields. Most later checks fire only
' while both code and message are still empty, so the first of those errors is kept.
' CheckSpessTubi_Freon adds a minimum tube thickness test for refrigerant coils. The routines also
' read and write shared values: AriType.ReDll, ProType, PressFreon, PrezziNuovi and
' InDataProtection.
Imports TelleRix.Types

Partial Public Class MainClass3S
    Public Class SubClass1
        ''' <summary>
        ''' Both parameters are late-bound ByRef objects whose fields are resolved by name at run
        ''' time. TreSTc writes back into InData (TEIn, TUIn, GLYCOLTEMP, TubeThick, TubeMaterial,
        ''' CollMat, CalcType), so the caller sees adjusted inputs after the call. On the early
        ''' return after a CalcoloBatterie error, only ER and ERCode are set, and every other
        ''' OutData field keeps what the caller passed in.
        ''' </summary>
        Public Shared Sub TreSTc(ByRef InData, ByRef OutData)


            ' These three InData fields are set before anything else touches the record, and
            ' nothing later in this method reads them back.
            InData.HeaderSizeIdx = 1
            InData.Flang = 0
            InData.CFlang = 0
            ' B is used without New, so Aridata is a value type. It carries every input and result
            ' for the run, and the helpers AzzeraOutput and CheckSpessTubi_Freon take it ByRef so
            ' that their changes land in this local copy.
            Dim B As AriType.Aridata
            B.UNIT = 1
            ' SIUnits is set to -1, the integer value of True. This means the steam branch always
            ' applies its 0.981 division to the saturation pressure.
            B.SIUnits = -1
            B.ExtFrame = 0
            B.ErMesg = ""
            B.ErCode = ""
            ' AriType.ReDll is shared, keeps the last value assigned here, and is echoed to
            ' OutData.redll at the end of the method.
            AriType.ReDll = "30b"
            AriType.ReDll = "30t"
            AriType.ReDll = "30u"

            B.Dati.Cliente = ""
            B.Dati.riferim = ""
            B.Dati.data1 = ""
            B.Dati.UNIT = "1"
            B.Dati.rifDisk = ""
            B.Dati.data2 = ""
            ' Numeric inputs become fixed-decimal text through Format and then AirUt2.VirgP. The
            ' checks below read them back with Val, which takes only a period as the decimal point
            ' and stops at the first other character. The fractional part is therefore seen only
            ' when the stored text uses a period.
            B.Dati.m3h = AirUt2.VirgP(Format(InData.AQIn, "0.000"))
            B.Dati.KGM3 = AirUt2.VirgP(Format(InData.AirDens, "0.000"))
            ' A density that reads as zero is sent as an empty string instead of 0.000, so a
            ' missing density stays blank rather than becoming a numeric zero.
            If Val(B.Dati.KGM3) = 0 Or B.Dati.KGM3 = "0.000" Then B.Dati.KGM3 = ""
            B.Dati.kgh = ""
            B.Dati.T1 = AirUt2.VirgP(Format(InData.T1, "0.000"))
            ' An inlet air temperature that formats as exactly 0.000 is replaced by 0.0001. Val
            ' reads that as a small positive number, so zero never reaches the calculation as text
            ' zero.
            If Trim(B.Dati.T1) = "0.000" Then B.Dati.T1 = "0.0001"
            B.Dati.UR1 = AirUt2.VirgP(Format(InData.UR1, "0.00"))
            B.Dati.TBU1 = AirUt2.VirgP(Format(InData.WB1, "0.00"))
            B.Dati.J1 = ""
            B.Dati.T2 = AirUt2.VirgP(Format(InData.t2in, "0.00"))
            B.Dati.UR2 = AirUt2.VirgP(Format(InData.U2In, "0.00"))
            B.Dati.TBU2 = ""
            B.Dati.J2 = ""
            B.Dati.KCALH = AirUt2.VirgP(Format(InData.PotRIn, "0.000"))
            ' The pattern 000.00 pads to three integer digits; for example, TEIn 7.5 gives 007.50.
            ' The zero test therefore compares against 000.00, and a zero inlet fluid temperature
            ' becomes 0.0001.
            B.Dati.TE = AirUt2.VirgP(Format(InData.TEIn, "000.00"))
            If B.Dati.TE = "000.00" Then B.Dati.TE = "0.0001"
            B.Dati.TU = AirUt2.VirgP(Format(InData.TUIn, "000.00"))
            B.Dati.litrih = AirUt2.VirgP(Format(InData.WQIn, "00.000"))
            ' The outlet temperature is bumped to 0.0001 only when the fluid flow text is zero as
            ' well. With TUIn 0 and WQIn 2.5, the text stays 000.00, so a given flow with no
            ' outlet temperature is passed as zero.
            If B.Dati.TU = "000.00" And B.Dati.litrih = "00.000" Then B.Dati.TU = "0.0001"
            ' Count-type fields (NCI, A, B, CoeffPrezzo) are formatted with no decimals, so
            ' fractional inputs are rounded; for example, 3.6 gives 4.
            B.Dati.NCI = Format(InData.NCIn, "0")
            B.Dati.DpwMax = AirUt2.VirgP(Format(InData.DWIn, "00.0"))
            B.Dati.ProgVersion = "3"
            B.Dati.PressVapore = ""
            B.Dati.TMED = AirUt2.VirgP(Format(InData.GLYCOLTEMP, "0.00"))
            ' CROSS is fixed at 0, and several Dati fields start empty. The fluid branches further
            ' down fill trtv, TliqTsurr, NCGas, numRefrig, Ricircolo and PressVapore only where
            ' their function type needs them.
            B.Dati.numRefrig = ""
            B.Dati.trtv = ""
            B.Dati.PERC = AirUt2.VirgP(Format(InData.GLYCOLCONC, "0.00"))
            B.Dati.A = Format(InData.LAIn, "0")
            B.Dati.B = Format(InData.HBIn, "0")
            B.Dati.VA = AirUt2.VirgP(Format(InData.VAirIn, "0.00"))
            B.Dati.FF = ""
            B.Dati.TECorSI = ""
            B.Dati.FluidoInt = ""
            B.Dati.NCGas = ""
            B.Dati.PosizVap = Format(InData.PosizVap, "0")
            B.Dati.PRESSARIA = ""
            B.Dati.CROSS = "0"
            ' Input tube codes 1 to 5 map onto the calculation's own codes 1, 2, 5, 7 and 8; for
            ' example, TubeMaterial 3 becomes MatTubi 5. Every later tube check works on the
            ' mapped code. The error texts further down tie 1 to copper, 2 to tinned copper, 5 to
            ' steel, and 7 and 8 to the two stainless grades.
            If InData.TubeMaterial = 1 Then
                B.Dati.MatTubi = "1"
            ElseIf InData.TubeMaterial = 2 Then
                B.Dati.MatTubi = "2"
            ElseIf InData.TubeMaterial = 3 Then
                B.Dati.MatTubi = "5"
            ElseIf InData.TubeMaterial = 4 Then
                B.Dati.MatTubi = "7"
            ElseIf InData.TubeMaterial = 5 Then
                B.Dati.MatTubi = "8"
            Else
                ' This failure sets code and message without testing whether they are empty, as do
                ' the fin, geometry, border, fluid-type and spacing failures that follow. A later
                ' one of these therefore replaces an earlier one.
                B.ErMesg = "ATTENTION : Tube material not possible - PLEASE CHECK INPUT DATA"
                B.ErCode = "073"
                AzzeraOutput(B)
            End If
            ' A zero thickness is kept as 0.00 here. The per-material blocks further down treat
            ' Val 0 as "not given" and fill in a default.
            B.Dati.SpessTub = AirUt2.VirgP(Format(InData.TubeThick, "0.00"))
            ' Function types 1, 2 and 5 take either a fluid flow or an outlet temperature, not
            ' both. Giving both sets 086 without zeroing the outputs. Because the code is then no
            ' longer empty, every guarded check and every calculation stage is skipped.
            If (InData.FunctionType = 1 Or InData.FunctionType = 2 Or InData.FunctionType = 5) Then
                If InData.WQIn > 0 And InData.TUIn > 0 Then
                    B.ErMesg = "ATTENTION : Please specify fluid flow or fluid outlet temperature (not both)"
                    B.ErCode = "086"
                End If
            End If
            ' Input fin codes 1 to 7 map to 1, 2, 3, 4, 6, 8 and 9; for example, FinMaterial 5
            ' becomes MatAlet 6. The thickness messages further down tie 2 and 3 to copper and
            ' tinned copper, 6 to carbon steel, and 8 and 9 to stainless steel.
            If InData.FinMaterial = 1 Then
                B.Dati.MatAlet = "1"
            ElseIf InData.FinMaterial = 2 Then
                B.Dati.MatAlet = "2"
            ElseIf InData.FinMaterial = 3 Then
                B.Dati.MatAlet = "3"
            ElseIf InData.FinMaterial = 4 Then
                B.Dati.MatAlet = "4"
            ElseIf InData.FinMaterial = 5 Then
                B.Dati.MatAlet = "6"
            ElseIf InData.FinMaterial = 6 Then
                B.Dati.MatAlet = "8"
            ElseIf InData.FinMaterial = 7 Then
                B.Dati.MatAlet = "9"
            Else
                B.ErCode = "011"
                B.ErMesg = "ATTENTION : Fins material not standard - PLEASE CHECK INPUT DATA "
                AzzeraOutput(B)
            End If
            ' Input geometries 3 and 4 swap order: 3 becomes code 10 and 4 becomes code 3. Every
            ' later test of Geometria 3 therefore concerns input geometry 4, and every test of 10
            ' concerns input 3.
            If InData.FixedCoilGeom = 1 Then
                B.Dati.Geometria = "1"
            ElseIf InData.FixedCoilGeom = 2 Then
                B.Dati.Geometria = "2"
            ElseIf InData.FixedCoilGeom = 3 Then
                B.Dati.Geometria = "10"
            ElseIf InData.FixedCoilGeom = 4 Then
                B.Dati.Geometria = "3"
            Else
                B.ErMesg = "ATTENTION : Coil Geometry - PLEASE CHECK INPUT DATA"
                B.ErCode = "070"
                AzzeraOutput(B)
            End If
            ' A zero fin thickness is stored as 0.00, so the geometry blocks further down can
            ' recognise it and fill in a standard thickness that depends on spacing.
            If InData.FinThick = 0 Then B.Dati.SpessAle = "0.00" Else B.Dati.SpessAle = AirUt2.VirgP(Format(InData.FinThick, "0.00"))
            ' Spacing and safety factor keep two decimals. This spacing text is what the
            ' standard-spacing test and the per-geometry limits read, unless the spacing test
            ' rewrites it to 2.1.
            B.Dati.PA = AirUt2.VirgP(Format(InData.FixedFinSpacing, "0.00"))
            B.Dati.FC = AirUt2.VirgP(Format(InData.SafetyF, "0.00"))
            B.Dati.CoeffPrezzo = Format(InData.DiscountFactor, "0")
            B.Dati.FA = ""
            B.Dati.RC = ""
            B.Dati.Ricircolo = ""
            B.Dati.TliqTsurr = ""
            ' NR is padded to two digits, so 4 rows become 04.
            B.Dati.NR = Format(InData.NRIn, "00")
            ' Overall 1 marks the coil O and passes OverallMode through; any other value marks it
            ' F and forces ModoFTB to 0. In both branches a border of 0 defaults to 40 mm.
            If InData.Overall = 1 Then
                B.Dati.OverallFinned = "O"
                B.BordoSup = InData.UpperBorder
                B.BordoInf = InData.LowerBorder
                B.ModoFTB = InData.OverallMode
                If B.BordoSup = 0 Then B.BordoSup = 40
                If B.BordoInf = 0 Then B.BordoInf = 40
            Else
                B.Dati.OverallFinned = "F"
                B.BordoSup = InData.UpperBorder
                B.BordoInf = InData.LowerBorder
                B.ModoFTB = "0"
                If B.BordoSup = 0 Then B.BordoSup = 40
                If B.BordoInf = 0 Then B.BordoInf = 40
            End If
            ' Each border must be exactly 2 or at least 12. So 2 passes, a 0 has already become
            ' 40, and 10 raises 082. Neither border test checks for an earlier error before
            ' overwriting it.
            If B.BordoSup <> 2 Then
                If B.BordoSup < 12 Then
                    B.ErMesg = "Frame border 12 mm minimum"
                    B.ErCode = "082"
                    AzzeraOutput(B)
                End If
            End If
            If B.BordoInf <> 2 Then
                If B.BordoInf < 12 Then
                    B.ErMesg = "Frame border 12 mm minimum"
                    B.ErCode = "082"
                    AzzeraOutput(B)
                End If
            End If
            ' Each function type sets its fluid code and its own fields: type 1 gives code 1, 2
            ' gives 5, 3 gives 3, 4 gives 4 and 5 gives 7. Any other type, including 6, raises 066
            ' without the empty-error guard.
            If InData.FunctionType = 1 Then
                B.Dati.FluidoInt = "1"
            ElseIf InData.FunctionType = 2 Then
                B.Dati.FluidoInt = "5"
                ' With a fluid flow given and no mean glycol temperature, TMED is reset to zero.
                ' With neither, the mean of inlet and outlet is written back into InData and sent;
                ' for example, TEIn 7 and TUIn 12 give 9.50. A nonzero GLYCOLTEMP keeps the text
                ' formatted at the start.
                If Val(B.Dati.litrih) > 0 And InData.GLYCOLTEMP = 0 Then
                    B.Dati.TMED = 0
                ElseIf InData.GLYCOLTEMP = 0 Then
                    InData.GLYCOLTEMP = ((InData.TEIn + InData.TUIn) / 2)
                    B.Dati.TMED = AirUt2.VirgP(Format(InData.GLYCOLTEMP, "0.00"))
                End If
            ElseIf InData.FunctionType = 3 Then
                B.Dati.FluidoInt = "3"
                ' Steam coils accept only PosizVap 1, 3 or 6. Any other value, including an unset
                ' 0, raises 081 and overwrites any earlier error.
                If Val(B.Dati.PosizVap) <> 6 And Val(B.Dati.PosizVap) <> 1 And Val(B.Dati.PosizVap) <> 3 Then
                    B.ErMesg = "Steam coil, only PosizVap =6 (bend esecution) or  PosizVap = 1 or PosizVap = 3 (vertical tube)  "
                    B.ErCode = "081"
                    AzzeraOutput(B)
                End If
                ' The pressure is read back from its two-decimal text, so it is rounded before
                ' use; for example, 1.004 becomes 1.00. A zero or negative PressVapSat skips the
                ' conversion and keeps the given TEIn.
                B.Dati.PressVapore = AirUt2.VirgP(Format(InData.PressVapSat, "00.00"))
                Dim ValPsat As Single = Val(B.Dati.PressVapore)
                If InData.PressVapSat > 0 Then
                    ' Worked trace for PressVapSat 1.00: 1.00/0.981 = 1.019, then (1.019 +
                    ' 1)/1.033 = 1.955. That is above 0.5 but not above 5, so iSAT becomes 90 and
                    ' the third coefficient pair applies.
                    If B.SIUnits <> 0 Then ValPsat = ValPsat / 0.981
                    ValPsat = (ValPsat + 1) / 1.033
                    '  One Atm.
                    Dim iSAT As Single = 0
                    ' iSAT only selects the coefficient band. The thresholds yield 0, 5, 90 or
                    ' 160, and each of these falls into exactly one of the four branches below
                    ' (under 4, under 80, under 150, otherwise).
                    If ValPsat > 0.0081 Then iSAT = 5
                    If ValPsat > 0.5 Then iSAT = 90
                    If ValPsat > 5 Then iSAT = 160
                    Dim Ss As Single
                    Dim RR As Single
                    If iSAT < 4 Then
                        Ss = 17.35
                        RR = 6140
                    ElseIf iSAT < 80 Then
                        Ss = 14.07
                        RR = 5231
                    ElseIf iSAT < 150 Then
                        Ss = 13.2255
                        RR = 4937.29
                    Else
                        Ss = 12.7012
                        RR = 4717.06
                    End If
                    ' The temperature is RR/(Ss - ln P) - 273. Continuing the 1.00 example: ln
                    ' 1.955 = 0.670, and 4937.29/(13.2255 - 0.670) = 393.2, giving about 120.2.
                    ' That value replaces both TEIn and TUIn in the caller's record.
                    Dim Rank As Single = RR / (Ss - Math.Log(ValPsat)) - 273.0
                    InData.TEIn = Rank
                    InData.TUIn = Rank
                End If
                ' trtv and TliqTsurr both carry the steam temperature, whether computed or given.
                ' TE and TU are sent blank, so the temperature reaches the calculation only
                ' through these two fields.
                B.Dati.trtv = AirUt2.VirgP(Format(InData.TEIn, "0.00"))
                B.Dati.TliqTsurr = AirUt2.VirgP(Format(InData.TEIn, "0.00"))
                B.Dati.NCGas = "1"
                B.Dati.TE = ""
                B.Dati.TU = ""
            ElseIf InData.FunctionType = 4 Then
                B.Dati.FluidoInt = "4"
                ' For refrigerant, trtv holds TEIn, and TUIn is overwritten in the caller's
                ' record: 30 when inlet air is warmer than trtv, 70 otherwise. With T1 27 and TEIn
                ' 5, TUIn becomes 30 and TliqTsurr 30.00.
                B.Dati.trtv = AirUt2.VirgP(Format(InData.TEIn, "0.00"))
                If Val(B.Dati.T1) > Val(B.Dati.trtv) Then
                    InData.TUIn = 30
                Else
                    InData.TUIn = 70
                End If
                B.Dati.TliqTsurr = AirUt2.VirgP(Format(InData.TUIn, "0.00"))
                ' Freon input numbers 1 to 9 map to refrigerant codes 2, 4, 6, 7, 10, 14, 16, 17
                ' and 18. CheckSpessTubi_Freon uses these codes to pick its thickness table.
                ' Anything else raises 025 without the empty-error guard.
                If InData.FluidNumber = 1 Then
                    B.Dati.numRefrig = "2"
                ElseIf InData.FluidNumber = 2 Then
                    B.Dati.numRefrig = "4"
                ElseIf InData.FluidNumber = 3 Then
                    B.Dati.numRefrig = "6"
                ElseIf InData.FluidNumber = 4 Then
                    B.Dati.numRefrig = "7"
                ElseIf InData.FluidNumber = 5 Then
                    B.Dati.numRefrig = "10"
                ElseIf InData.FluidNumber = 6 Then
                    B.Dati.numRefrig = "14"
                ElseIf InData.FluidNumber = 7 Then
                    B.Dati.numRefrig = "16"
                ElseIf InData.FluidNumber = 8 Then
                    B.Dati.numRefrig = "17"
                ElseIf InData.FluidNumber = 9 Then
                    B.Dati.numRefrig = "18"
                Else
                    B.ErMesg = "ATTENTION : Freon type not possible - PLEASE CHECK INPUT DATA"
                    B.ErCode = "025"
                    AzzeraOutput(B)
                End If

                ' NcGasFreon 1 or 2 is passed through, while 0 and anything above 2 fall back to
                ' 1. A negative value matches neither test and is formatted as it is.
                If InData.NcGasFreon > 2 Or InData.NcGasFreon = 0 Then
                    B.Dati.NCGas = "1"
                Else
                    B.Dati.NCGas = Format(InData.NcGasFreon, "0")
                End If
                B.Dati.Ricircolo = "1"
            ElseIf InData.FunctionType = 5 Then
                B.Dati.FluidoInt = "7"
                If Val(B.Dati.litrih) > 0 And InData.GLYCOLTEMP = 0 Then
                    B.Dati.TMED = 0
                ElseIf InData.GLYCOLTEMP = 0 Then
                    InData.GLYCOLTEMP = ((InData.TEIn + InData.TUIn) / 2)
                    B.Dati.TMED = AirUt2.VirgP(Format(InData.GLYCOLTEMP, "0.00"))
                End If
            Else
                B.ErMesg = "ATTENTION : internal fluid - PLEASE CHECK INPUT DATA"
                B.ErCode = "066"
                AzzeraOutput(B)
            End If
            ' Spacing is checked in tenths of a millimetre. Val gives a Double, and assigning it
            ' to the Integer rounds it, so 2.04 mm becomes 20 and is accepted. Allowed values are
            ' 16, 20, 25, 30, 40, 50, 60 and 70, plus 21 and 46 for fin codes 6, 8 and 9. A 2.0
            ' spacing with those fins is rewritten to 2.1 before any later check, while 3.5 raises
            ' 001 unguarded.
            Dim i As Integer = Val(B.Dati.PA) * 10
            If i = 20 And (B.Dati.MatAlet = "6" Or B.Dati.MatAlet = "8" Or B.Dati.MatAlet = "9") Then
                B.Dati.PA = "2.1"
            ElseIf Not (i = 16 Or i = 20 Or i = 25 Or i = 30 Or i = 40 Or (i = 46 And (B.Dati.MatAlet = "6" Or B.Dati.MatAlet = "8" Or B.Dati.MatAlet = "9")) Or (i = 21 And (B.Dati.MatAlet = "6" Or B.Dati.MatAlet = "8" Or B.Dati.MatAlet = "9")) Or i = 50 Or i = 60 Or i = 70) Then
                B.ErMesg = "ATTENTION : Fins spacing not standard PLEASE CHECK INPUT DATA"
                B.ErCode = "001"
                AzzeraOutput(B)
            End If
            ' Code 5 tubes are rejected when inlet air is warmer than TEIn. From here on, each
            ' check first tests that both code and message are empty, so only the first of these
            ' guarded errors is kept.
            If Val(B.Dati.T1) > InData.TEIn And Val(B.Dati.MatTubi) = 5 Then
                If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                    B.ErCode = "002"
                    B.ErMesg = "ATTENTION : Cooling Coils, Tubes material non avalable - PLEASE CHECK INPUT DATA"
                    AzzeraOutput(B)
                End If
            End If

            ' Steel and stainless tube codes get a default thickness when none was given: 1.5 for
            ' code 5, and 1.0 for codes 7 and 8. Otherwise the thickness must be 1.5 for code 5,
            ' or 1.0 or 0.6 for codes 7 and 8. The default is written back into InData.TubeThick
            ' as well as into the text.
            If Val(B.Dati.MatTubi) = 5 Then
                If Val(B.Dati.SpessTub) = 0 Then
                    InData.TubeThick = 1.5
                    B.Dati.SpessTub = AirUt2.VirgP(Format(InData.TubeThick, "0.00"))
                Else
                    If Val(B.Dati.SpessTub) <> 1.5 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "003"
                            B.ErMesg = "ATTENTION : Thickness steel tube not standard (1.5 mm) - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                End If
            ElseIf Val(B.Dati.MatTubi) = 7 Then
                If Val(B.Dati.SpessTub) = 0 Then
                    InData.TubeThick = 1.0
                    B.Dati.SpessTub = AirUt2.VirgP(Format(InData.TubeThick, "0.00"))
                Else
                    If Val(B.Dati.SpessTub) <> 1 And Val(B.Dati.SpessTub) <> 0.6 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "004"
                            B.ErMesg = "ATTENTION : Thickness stainless steel 304 tube not standard (1.0 mm or 0.6 mm) - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                End If
            ElseIf Val(B.Dati.MatTubi) = 8 Then
                If Val(B.Dati.SpessTub) = 0 Then
                    InData.TubeThick = 1.0
                    B.Dati.SpessTub = AirUt2.VirgP(Format(InData.TubeThick, "0.00"))
                Else
                    If Val(B.Dati.SpessTub) <> 1 And Val(B.Dati.SpessTub) <> 0.6 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "005"
                            B.ErMesg = "ATTENTION : Thickness stainless steel 316 tube not standard (1.0 mm) - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                End If
            End If
            ' Tinned copper tubes (code 2) accept a single thickness that depends on geometry:
            ' 0.35 with geometry code 3, and 0.40 with any other. A zero is filled with that
            ' value. The test compares Val times 100 with a whole number, so 0.35 passes and 0.36
            ' raises 006.
            If Val(B.Dati.MatTubi) = 2 Then
                If Val(B.Dati.Geometria) = 3 Then
                    If Val(B.Dati.SpessTub) = 0 Then
                        InData.TubeThick = 0.35
                        B.Dati.SpessTub = AirUt2.VirgP(Format(InData.TubeThick, "0.00"))
                    End If
                    If Val(B.Dati.SpessTub) * 100 <> 35 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "006"
                            B.ErMesg = "ATTENTION : Thickness copper tinned tube not standard with Geometry P30-12 (0.35 mm) - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                Else
                    If Val(B.Dati.SpessTub) = 0 Then
                        InData.TubeThick = 0.4
                        B.Dati.SpessTub = AirUt2.VirgP(Format(InData.TubeThick, "0.00"))
                    End If
                    If Val(B.Dati.SpessTub) * 100 <> 40 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "007"
                            B.ErMesg = "ATTENTION : Thickness copper tinned tube diam. 5/8 not standard (0.40 mm) - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                End If
            End If
            ' Plain copper (code 1) allows 0.35, 0.50 or 0.70 with geometry code 3, and 0.4, 0.5,
            ' 0.7 or 1.0 otherwise. A zero is replaced by the first value of the matching list,
            ' written directly as text, for example 0.40.
            If Val(B.Dati.MatTubi) = 1 Then
                If Val(B.Dati.Geometria) = 3 Then
                    If Val(B.Dati.SpessTub) = 0 Then
                        InData.TubeThick = 0.35
                        B.Dati.SpessTub = "0.35"
                    End If
                    i = Val(B.Dati.SpessTub) * 100
                    If Not (i = 35 Or i = 50 Or i = 70) Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "008"
                            B.ErMesg = "ATTENTION : Thickness copper tube not standard with Geometry P30-12 (0.35 or 0.50 mm) - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                Else
                    If Val(B.Dati.SpessTub) = 0 Then
                        InData.TubeThick = 0.4D
                        B.Dati.SpessTub = "0.40"
                    End If
                    i = Val(B.Dati.SpessTub) * 100
                    If Not (Val(B.Dati.SpessTub) = 0.4 Or Val(B.Dati.SpessTub) = 0.5 Or Val(B.Dati.SpessTub) = 0.7 Or Val(B.Dati.SpessTub) = 1) Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "009"
                            B.ErMesg = "ATTENTION : Thickness copper tube diam. 5/8 not standard (0.4, 0.5, 0.7 or 1.0 mm) - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                End If
            End If
            Dim NoErr As Boolean
            ' Water above 120 with either copper code raises 010. Every copper thickness accepted
            ' above is under 7, so in practice the temperature alone decides. TE still holds the
            ' padded text, for example 125.00.
            If InData.FunctionType = 1 And (Val(B.Dati.MatTubi) = 1 Or Val(B.Dati.MatTubi) = 2) Then
                If Val(B.Dati.TE) > 120 And Val(B.Dati.SpessTub) < 7 Then
                    If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                        B.ErCode = "010"
                        B.ErMesg = "ATTENTION : Water temperature > 120°C with copper tube. Please considering exchange tubes with hight thick."
                        AzzeraOutput(B)
                    End If
                End If
            End If

            ' Geometry code 1 with fin codes 1 or 4 allows spacing up to 6 mm (error 017b). A
            ' given thickness must be 0.12, 0.18 or 0.23 at 4 mm or less, and at least 0.23 above
            ' 4 mm; for example, 3.0 mm with 0.15 raises 017.
            If Val(B.Dati.Geometria) = 1 Then
                If Val(B.Dati.MatAlet) = 1 Or Val(B.Dati.MatAlet) = 4 Then
                    If Val(B.Dati.PA) > 6 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "017b"
                            B.ErMesg = "ATTENTION : maximum possible fins spacing 6.0 mm - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                    ' Zero thickness defaults depend on spacing: 0.12 up to 4 mm, and 0.23 above 4
                    ' up to 6 mm. Above 6 mm no default is written, but 017b has already set an
                    ' error in that case.
                    If Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) <= 4 Then
                        B.Dati.SpessAle = ".12"
                    ElseIf Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) > 4 And Val(B.Dati.PA) <= 6 Then
                        B.Dati.SpessAle = ".23"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i = 12 Or i = 18 Or i = 23 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "017"
                                B.ErMesg = "ATTENTION : Fins thickness not standard (0.12, 0.18 or 0.23 mm) - PLEASE CHECK INPUT DATA "
                                AzzeraOutput(B)
                            End If
                        End If
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) > 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i < 23 Then
                            NoErr = B.ErCode.Trim = "" And B.ErMesg.Trim = ""
                            If NoErr Then
                                B.ErCode = "017a"
                                B.ErMesg = "ATTENTION : minimum thickness of the fins 0.23 mm  - PLEASE CHECK INPUT DATA "
                                AzzeraOutput(B)
                            End If
                        End If
                    End If
                ElseIf Val(B.Dati.MatAlet) = 2 Or Val(B.Dati.MatAlet) = 3 Then
                    If Val(B.Dati.PA) > 4 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "014"
                            B.ErMesg = "ATTENTION : Copper fins with spacing not possible (<= 4.0 mm) - PLEASE CHECK INPUT DATA "
                            AzzeraOutput(B)
                        End If
                    End If
                    If Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) <= 4 Then
                        B.Dati.SpessAle = ".10"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i = 10 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "012"
                                B.ErMesg = "ATTENTION : Copper Fins thickness not standard (0.10 mm)  - PLEASE CHECK INPUT DATA"
                                AzzeraOutput(B)
                            End If
                        End If
                    End If
                Else
                    If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                        B.ErCode = "011"
                        B.ErMesg = "ATTENTION : Fins material not standard - PLEASE CHECK INPUT DATA "
                        AzzeraOutput(B)
                    End If
                End If
            ElseIf Val(B.Dati.Geometria) = 2 Then
                If Val(B.Dati.MatAlet) = 1 Or Val(B.Dati.MatAlet) = 4 Then
                    If Val(B.Dati.PA) > 4 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "019"
                            B.ErMesg = "ATTENTION : P30-16 geometry maximum possible fins spacing 4.0 mm - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                    If Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) <= 4 Then
                        B.Dati.SpessAle = ".12"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i = 12 Or i = 18 Or i = 23 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "017"
                                B.ErMesg = "ATTENTION : Fins thickness not standard (0.12, 0.18 or 0.23 mm) - PLEASE CHECK INPUT DATA "
                                AzzeraOutput(B)
                            End If
                        End If
                    End If
                ElseIf Val(B.Dati.MatAlet) = 2 Or Val(B.Dati.MatAlet) = 3 Then
                    If Val(B.Dati.PA) > 4 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "014"
                            B.ErMesg = "ATTENTION : Copper fins with spacing not possible (<= 4.0 mm) - PLEASE CHECK INPUT DATA "
                            AzzeraOutput(B)
                        End If
                    End If
                    If Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) <= 4 Then
                        B.Dati.SpessAle = ".10"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i = 10 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "012"
                                B.ErMesg = "ATTENTION : Copper Fins thickness not standard (0.10 mm)  - PLEASE CHECK INPUT DATA"
                                AzzeraOutput(B)
                            End If
                        End If
                    End If
                Else
                    If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                        B.ErCode = "011"
                        B.ErMesg = "ATTENTION : Fins material not standard - PLEASE CHECK INPUT DATA "
                        AzzeraOutput(B)
                    End If
                End If
            ElseIf Val(B.Dati.Geometria) = 3 Then
                If Val(B.Dati.MatAlet) = 1 Or Val(B.Dati.MatAlet) = 4 Then
                    If Val(B.Dati.PA) > 5 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "020"
                            B.ErMesg = "ATTENTION : P30-12 geometry with fins spacing > 5.0 - PLEASE CHECK INPUT DATA "
                            AzzeraOutput(B)
                        End If
                    End If

                    If Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) <= 4 Then
                        B.Dati.SpessAle = ".115"
                    ElseIf Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) > 4 And Val(B.Dati.PA) <= 5 Then
                        B.Dati.SpessAle = ".23"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        ' A given 0.12 at 4 mm or less is sent as 0.115. The standard-value test
                        ' on the next line still uses i from the original text, so 0.12 passes
                        ' even though the sent value has changed.
                        If i = 12 Then B.Dati.SpessAle = ".115"
                        If i = 12 Or i = 18 Or i = 23 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "017"
                                B.ErMesg = "ATTENTION : Fins thickness not standard tubes (0.12, 0.18 or 0.23 mm) - PLEASE CHECK INPUT DATA "
                                AzzeraOutput(B)
                            End If
                        End If
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) > 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If Val(B.Dati.SpessAle) < 0.23 Then
                            NoErr = B.ErCode.Trim = "" And B.ErMesg.Trim = ""
                            If NoErr Then
                                B.ErCode = "017a"
                                B.ErMesg = "ATTENTION : minimum thickness of the fins 0.23 mm  - PLEASE CHECK INPUT DATA "
                                AzzeraOutput(B)
                            End If
                        End If
                    End If

                ElseIf Val(B.Dati.MatAlet) = 2 Or Val(B.Dati.MatAlet) = 3 Then
                    If Val(B.Dati.PA) > 4 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "014"
                            B.ErMesg = "ATTENTION : Copper fins with spacing not possible (<= 4.0 mm) - PLEASE CHECK INPUT DATA "
                            AzzeraOutput(B)
                        End If
                    End If
                    If Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) <= 4 Then
                        B.Dati.SpessAle = ".10"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i = 10 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "012"
                                B.ErMesg = "ATTENTION : Copper Fins thickness not standard (0.10 mm)  - PLEASE CHECK INPUT DATA"
                                AzzeraOutput(B)
                            End If
                        End If
                    End If
                Else
                    If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                        B.ErCode = "011"
                        B.ErMesg = "ATTENTION : Fins material not standard - PLEASE CHECK INPUT DATA "
                        AzzeraOutput(B)
                    End If
                End If
            ElseIf Val(B.Dati.Geometria) = 10 Then

                If Val(B.Dati.MatAlet) = 1 Or Val(B.Dati.MatAlet) = 4 Then
                    If Val(B.Dati.PA) > 7 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "017c"
                            B.ErMesg = "ATTENTION : maximum possible fins spacing 7.0 mm - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                    If Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) <= 4 Then
                        B.Dati.SpessAle = ".12"
                    ElseIf Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) > 4 And Val(B.Dati.PA) <= 5 Then
                        B.Dati.SpessAle = ".18"
                    ElseIf Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) > 5 And Val(B.Dati.PA) <= 7 Then
                        B.Dati.SpessAle = ".23"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i = 12 Or i = 18 Or i = 23 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "017"
                                B.ErMesg = "ATTENTION : Fins thickness not standard (0.12, 0.18 or 0.23 mm) - PLEASE CHECK INPUT DATA "
                                AzzeraOutput(B)
                            End If
                        End If
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) > 4 And Val(B.Dati.PA) <= 5 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i < 18 Then
                            NoErr = B.ErCode.Trim = "" And B.ErMesg.Trim = ""
                            If NoErr Then
                                B.ErCode = "017d"
                                B.ErMesg = "ATTENTION : minimum thickness of the fins 0.18 mm  - PLEASE CHECK INPUT DATA "
                                AzzeraOutput(B)
                            End If
                        End If
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) > 5 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If Val(B.Dati.SpessAle) < 0.23 Then
                            NoErr = B.ErCode.Trim = "" And B.ErMesg.Trim = ""
                            If NoErr Then
                                B.ErCode = "017a"
                                B.ErMesg = "ATTENTION : minimum thickness of the fins 0.23 mm  - PLEASE CHECK INPUT DATA "
                                AzzeraOutput(B)
                            End If
                        End If
                    End If
                ElseIf Val(B.Dati.MatAlet) = 2 Or Val(B.Dati.MatAlet) = 3 Then
                    If Val(B.Dati.PA) > 4 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "014"
                            B.ErMesg = "ATTENTION : Copper fins with spacing not possible (<= 4.0 mm) - PLEASE CHECK INPUT DATA "
                            AzzeraOutput(B)
                        End If
                    End If
                    If Val(B.Dati.SpessAle) = 0 And Val(B.Dati.PA) <= 4 Then
                        B.Dati.SpessAle = ".10"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i = 10 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "012"
                                B.ErMesg = "ATTENTION : Copper Fins thickness not standard (0.10 mm)  - PLEASE CHECK INPUT DATA"
                                AzzeraOutput(B)
                            End If
                        End If
                    End If
                ElseIf Val(B.Dati.MatAlet) = 6 Then
                    If Val(B.Dati.PA) > 4.6 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "017e"
                            B.ErMesg = "ATTENTION : maximum possible fins spacing 4.2 mm - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                    If Val(B.Dati.SpessAle) = 0 Then
                        B.Dati.SpessAle = ".20"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i = 20 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "017f"
                                B.ErMesg = "ATTENTION : Carbon steel fins only thickness of the fins 0.20 mm  - PLEASE CHECK INPUT DATA"
                                AzzeraOutput(B)
                            End If
                        End If
                    End If
                ElseIf Val(B.Dati.MatAlet) = 8 Or Val(B.Dati.MatAlet) = 9 Then
                    If Val(B.Dati.PA) > 4.6 Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "017e"
                            B.ErMesg = "ATTENTION : maximum possible fins spacing 4.2 mm - PLEASE CHECK INPUT DATA"
                            AzzeraOutput(B)
                        End If
                    End If
                    If Val(B.Dati.SpessAle) = 0 Then
                        B.Dati.SpessAle = ".15"
                    ElseIf Val(B.Dati.SpessAle) > 0 And Val(B.Dati.PA) <= 4 Then
                        i = Val(B.Dati.SpessAle) * 100
                        If i = 15 Then
                        Else
                            If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                                B.ErCode = "015"
                                B.ErMesg = "ATTENTION : Stainless steel fins only thickness of the fins 0.15 mm  - PLEASE CHECK INPUT DATA"
                                AzzeraOutput(B)
                            End If
                        End If
                    End If
                End If
            End If

            ' Tinned copper fins (code 3) need at least 2.5 mm spacing. Together with the 4 mm
            ' copper limit and the standard list, only 2.5, 3.0 and 4.0 mm remain.
            If Val(B.Dati.MatAlet) = 2 Or Val(B.Dati.MatAlet) = 3 Then
                If Val(B.Dati.MatAlet) = 3 And Val(B.Dati.PA) < 2.5 Then
                    If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                        B.ErCode = "013"
                        B.ErMesg = "ATTENTION : Copper tinned fins with spacing not possible (=> 2.5 mm) - PLEASE CHECK INPUT DATA "
                        AzzeraOutput(B)
                    End If
                End If
            End If

            ' Geometry codes 2 and 3 are limited to the two copper tube codes. Codes 5, 7 and 8
            ' are all above 2 and raise 018.
            If (Val(B.Dati.Geometria) = 2 Or Val(B.Dati.Geometria) = 3) And Val(B.Dati.MatTubi) > 2 Then
                If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                    B.ErCode = "018"
                    B.ErMesg = "ATTENTION : P30-16 or P30-12 geometry with tubes material not Cu or CuSn - PLEASE CHECK INPUT DATA "
                    AzzeraOutput(B)
                End If
            End If

            If Val(B.Dati.Geometria) = 2 And Val(B.Dati.PA) > 4 Then
                If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                    B.ErCode = "019"
                    B.ErMesg = "ATTENTION : P30-16 geometry with fins spacing > 4.0 - PLEASE CHECK INPUT DATA "
                    AzzeraOutput(B)
                End If
            End If

            ' Frame material 0 to 3 and header material 0 to 2 are accepted. The frame value is
            ' copied into B whether or not its range test passed.
            If InData.FrameMat < 0 Or InData.FrameMat > 3 Then
                If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                    B.ErCode = "022"
                    B.ErMesg = "ATTENTION : Frame material not possible (FeZn, A304 or A316)  - PLEASE CHECK INPUT DATA "
                    AzzeraOutput(B)
                End If
            End If

            B.InDataFrameMat = InData.FrameMat

            If InData.CollMat < 0 Or InData.CollMat > 2 Then
                If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                    B.ErCode = "023"
                    B.ErMesg = "ATTENTION : Headers material not possible (Steel or Copper)  - PLEASE CHECK INPUT DATA "
                    AzzeraOutput(B)
                End If
            End If

            ' Fin code 4 comes from input FinMaterial 4 and is refused for steam.
            If InData.FunctionType = 3 And Val(B.Dati.MatAlet) = 4 Then
                If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                    B.ErCode = "024"
                    B.ErMesg = "ATTENTION : Steam coils with Aluver fins  -  Fins material not suitable  -  PLEASE CHECK INPUT DATA "
                    AzzeraOutput(B)
                End If
            End If
            B.CicloSelezione = -1
            B.CicloStampa = 0
            ' CalcType picks the run mode. A value of 0, or any unknown value, means no extended
            ' calculation and zero tolerance. A value of 1 enables it, with tolerance from SCARTO
            ' and option 4. A value of 2 enables it with zero tolerance and option 8. ExecAriCalc
            ' and WithFactors use -1, so later tests such as Not B.ExecAriCalc = 0 read them as
            ' set.
            If InData.CalcType = 0 Then
                B.ExecAriCalc = 0
                B.Dati.TOLER = "0"
                B.WithFactors = 0
                B.Dati.ConstrOpt1 = "0"
            ElseIf InData.CalcType = 1 Then
                B.ExecAriCalc = -1
                B.WithFactors = -1
                B.Dati.TOLER = Format(InData.SCARTO, "0")
                B.Dati.ConstrOpt1 = "4"
            ElseIf InData.CalcType = 2 Then
                B.ExecAriCalc = -1
                B.WithFactors = -1
                B.Dati.TOLER = "0"
                B.Dati.ConstrOpt1 = "8"
            Else
                B.ExecAriCalc = 0
                B.Dati.TOLER = "0"
                B.WithFactors = 0
                B.Dati.ConstrOpt1 = "0"
            End If
            B.CPRZ = -1
            B.RDT = 0
            B.CommandArgs = ""
            B.Dati.ProgVersion = "3"
            B.OrifDpkPa = 0
            B.OrifDiamMm = 0
            B.PressedKey = 0
            ' The registration names are read from ProType right after Protezione.Protection runs.
            ' ProType.ErrProt is read near the end and, when set, replaces every other result.
            Protezione.Protection()  'WithOut timer
            B.REGISTRATION.Cliente = ProType.Cliente
            B.REGISTRATION.User = ProType.User
            ' PrezziNuovi is shared state. It is reset to False on every call, set to True for six
            ' registered names, and later chooses between the two copper pricing routines.
            PrezziNuovi = False
            If Trim(B.REGISTRATION.Cliente) = "FENDEMEX" Or Trim(B.REGISTRATION.Cliente) = "FENVIBEX" Or Trim(B.REGISTRATION.Cliente) = "TORNENOR" Or Trim(B.REGISTRATION.Cliente) = "QUARANIA" Or Trim(B.REGISTRATION.Cliente) = "DORRITOR" Or Trim(B.REGISTRATION.Cliente) = "GALRABEX" Then
                PrezziNuovi = True
            End If

            ' For steam, one registered name also accepts plain copper tubes (code 1). It forces
            ' them to 1.0 mm and header material 1, after the thickness checks above have already
            ' run. Every other name accepts only tube codes 5, 7 and 8 for steam.
            If InData.FunctionType = 3 Then
                If Trim(B.REGISTRATION.Cliente) = "STA" Then
                    If Not (Val(B.Dati.MatTubi) = 1 Or Val(B.Dati.MatTubi) = 5 Or Val(B.Dati.MatTubi) = 7 Or Val(B.Dati.MatTubi) = 8) Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "027"
                            B.ErMesg = "ATTENTION : STEAM FLUID -  copper tubes material not suitable -  PLEASE CHECK INPUT DATA "
                            AzzeraOutput(B)
                        End If
                    End If
                    If Val(B.Dati.MatTubi) = 1 Then
                        InData.TubeThick = 1.0
                        B.Dati.SpessTub = "1.0"
                        InData.CollMat = 1
                        B.InDataCollMat = InData.CollMat
                    End If
                Else
                    If Not (Val(B.Dati.MatTubi) = 5 Or Val(B.Dati.MatTubi) = 7 Or Val(B.Dati.MatTubi) = 8) Then
                        If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                            B.ErCode = "027"
                            B.ErMesg = "ATTENTION : STEAM FLUID -  Copper tubes material not suitable -  PLEASE CHECK INPUT DATA "
                            AzzeraOutput(B)
                        End If
                    End If
                End If
            End If
            ' Function type 6 with that same name swaps any tube code below 5 for code 5 at 1.5
            ' mm, updating both InData and the text. Type 6 has no fluid branch above, so it has
            ' already raised 066.
            If InData.FunctionType = 6 And Trim(B.REGISTRATION.Cliente) = "STA" Then
                If Val(B.Dati.MatTubi) < 5 Then
                    InData.TubeMaterial = 5
                    InData.TubeThick = 1.5
                    B.Dati.SpessTub = Format(InData.TubeThick, "0.00")
                    B.Dati.MatTubi = Format(InData.TubeMaterial, "0")
                End If
            End If
            ' Sets the header material sent to the calculation. Copper tubes keep the input value,
            ' except for refrigerant, which forces 2. Steel and stainless tube codes force 0.
            B.InDataCollMat = InData.CollMat
            If Val(B.Dati.MatTubi) = 1 Or Val(B.Dati.MatTubi) = 2 Then
                If InData.FunctionType = 4 Then
                    B.InDataCollMat = 2
                End If
            ElseIf Val(B.Dati.MatTubi) = 5 Or Val(B.Dati.MatTubi) = 7 Or Val(B.Dati.MatTubi) = 8 Then
                B.InDataCollMat = 0
            End If
            ' Protection for specific customer

            If Trim(B.REGISTRATION.Cliente) = "VELLETO" Or Trim(B.REGISTRATION.Cliente) = "RENNEDEX" Then
                ' For these two names, the requested treatment is kept in the shared
                ' InDataProtection. Its values 1 to 4 select one of four descriptions at the end
                ' of the method.
                InDataProtection = InData.ProtezSup
            Else
                ' For any other name, a nonzero request sets 092 without the empty-error guard,
                ' replacing any earlier message, and the stored treatment is cleared.
                If InData.ProtezSup > 0 Then
                    B.ErCode = "092"
                    B.ErMesg = "Protective surface treatment not included - Please contact the technical department to calculate price"
                End If
                InDataProtection = 0
            End If
            ' One registered name always runs with CalcType 1 settings, overriding both the switch
            ' above and the caller's InData.CalcType. ConstrOpt1 keeps the value chosen earlier,
            ' DimensCalc is skipped because CalcType is now 1, and this name later bypasses the
            ' zero-price check.
            If Trim(B.REGISTRATION.Cliente) = "BRIRORIO" Then
                InData.CalcType = 1
                B.ExecAriCalc = -1
                B.WithFactors = -1
                B.Dati.TOLER = Format(InData.SCARTO, "0")
            End If
            ' Refrigerant coils with either copper tube code get the pressure-based minimum
            ' thickness test; steel and stainless tubes skip it.
            If B.Dati.FluidoInt = "4" Then
                If B.Dati.MatTubi = "1" Or B.Dati.MatTubi = "2" Then

                    CheckSpessTubi_Freon(B)
                End If
            End If

            ' The calculation stages run in order, each only while no error is recorded. A stage
            ' that leaves a message behind has the outputs zeroed, and that message then blocks
            ' every later stage.
            If B.ErCode.Trim() = "" And B.ErMesg.Trim = "" Then
                PrelimDefs(B)
                If Not B.ErMesg.Trim() = "" Then AzzeraOutput(B)
            End If

            ' CheckDataCycle follows the same pattern. Unlike CalcoloBatterie, its failure does
            ' not return early, so the full output mapping still runs with zeroed values.
            If B.ErCode.Trim() = "" And B.ErMesg.Trim = "" Then
                CheckDataCycle(B)
                If Not B.ErMesg.Trim() = "" Then AzzeraOutput(B)
            End If
            If B.ErCode.Trim() = "" And B.ErMesg.Trim = "" Then
                CalcoloBatterie(B)
                ' A calculation failure returns at once with only the message and code on OutData.
                ' Pricing, the model string and all other output fields are skipped.
                If Not B.ErMesg.Trim() = "" Then
                    AzzeraOutput(B)
                    OutData.ER = B.ErMesg
                    OutData.ERCode = B.ErCode
                    Return
                End If
                ' DimensCalc runs only for CalcType 0, read from InData after the override above.
                ' CheckPED runs whenever this block is reached.
                If InData.CalcType = 0 Then DimensCalc(B)
                CheckPED(B)

                ' Tube codes below 3 (copper codes 1 and 2) use a copper pricing routine chosen by
                ' PrezziNuovi. Codes 5, 7 and 8 use PrezzoBattInoxFe.
                If Val(B.Dati.MatTubi) < 3 Then
                    If PrezziNuovi = True Then
                        PrezzoBattCuNew(B)
                    Else
                        PrezzoBattCu(B)
                    End If
                Else
                    PrezzoBattInoxFe(B)
                End If
            End If


            ' The demo registration raises the price by ten percent before the zero-price test;
            ' for example, 1000 becomes 1100. A positive demo price then gets notice 085 when no
            ' other message is set.
            If Trim(B.REGISTRATION.Cliente) = "DLL_DEMO" Then
                B.Prezzo = B.Prezzo * 1.1
            End If
            ' A zero price after all stages becomes error 028 unless something else was already
            ' reported. The price-suppressing registration is exempt. When an earlier error zeroed
            ' the outputs, Prezzo is zero but the existing message stays.
            If Trim(B.REGISTRATION.Cliente) = "BRIRORIO" Then
                '    do not send prices
            ElseIf B.Prezzo = 0 Then
                If B.ErCode.Trim() = "" And B.ErMesg.Trim = "" Then
                    B.ErCode = "028"
                    B.ErMesg = "ATTENTION : COIL PRICE = ZERO    PLEASE CHECK INPUT DATA"
                    AzzeraOutput(B)
                End If
            End If
            If Trim(B.REGISTRATION.Cliente) = "DLL_DEMO" And B.Prezzo > 0 Then
                If B.ErCode.Trim() = "" And B.ErMesg.Trim = "" Then
                    B.ErCode = "085"
                    B.ErMesg = "Indicative price, you must request the Company PELTELOR srl price list updated"
                End If
            End If

            ' Any PED category other than Art. 4.3 yields notice 029. The outputs are not zeroed,
            ' but the price is cleared just before it is copied out. After an earlier error
            ' AzzeraOutput has blanked CatPed, yet the guard keeps the first message.
            If Not B.CatPed = "Art. 4.3" Then
                If B.ErCode.Trim() = "" And B.ErMesg.Trim = "" Then
                    B.ErCode = "029"
                    B.ErMesg = "Heat exchanger subject to PED testing, in conformity to PED 97/23/CE directive - Please contact the technical department to check the category and calculate price"
                End If
            End If

            ' A protection error takes precedence: the outputs are zeroed, and its own code and
            ' message replace whatever the checks recorded, including when the stages were
            ' skipped.
            If ProType.ErrProt Then
                AzzeraOutput(B)
                B.ErCode = ProType.ErrProtCode
                B.ErMesg = ProType.ErrProtDesc
            End If
            ' Results are copied from B whether or not an error was recorded. After a rejection,
            ' most of them are the zeros that AzzeraOutput left.
            OutData.IB = B.EffectiveFaceHi
            OutData.IA = B.IA
            OutData.AF = B.FaceM2
            OutData.T2 = B.T2Reqrd
            OutData.TE = B.TE
            OutData.TU = B.TU
            ' QW is divided by 3600 on the way out, turning an hourly flow into a per-second
            ' value.
            OutData.QW = B.QW / 3600
            OutData.VA = B.VaEffect
            OutData.VW = B.VW
            ' Both pressure drops are scaled by 9.81, so 2.0 becomes 19.62.
            OutData.DW = B.DPWmH2O * 9.81
            OutData.DA = B.DPAmmH2O * 9.81
            ' With RC above 0.99, the dry-air drop repeats the scaled air drop. Otherwise
            ' DPariaSecca is copied without scaling.
            If B.RC > 0.99 Then
                OutData.DADryAir = B.DPAmmH2O * 9.81
            Else
                OutData.DADryAir = B.DPariaSecca
            End If
            OutData.NRT = B.NrReq
            OutData.NR = B.NR
            OutData.NC = B.NC
            OutData.Condensato = B.CondAcqua
            ' Dividing by 860 turns kcal/h into kW, so 43000 gives 50.
            OutData.P = B.ReqPowerKcalh / 860
            OutData.FTA = B.CoilFTA
            OutData.FTB = B.CoilFTB
            OutData.S = B.FrameDepth
            OutData.TopBorder = B.AltTelaioSup
            OutData.BottomBorder = B.AltTelaioInf
            OutData.PESO = B.CoilWeight
            OutData.V = B.Volint
            OutData.U2 = B.UR2R
            OutData.RC = B.RC
            ' DT takes TU for types 1 and 2, but the type 1 block further down resets it to 0, so
            ' only glycol type 2 keeps it.
            If InData.FunctionType <= 2 Then
                OutData.DT = B.TU
            End If
            OutData.ConnDiam = B.InletConnection
            OutData.ConnDiamOut = B.OutConnection
            OutData.Superf = B.Superf
            Dim CoilModel As String
            ' The model string is built when there is no error, only notice 029, 083 or 085, or a
            ' protection error after the stages set the tube code (a rejected input leaves TubMat
            ' 0, which AirUt3.TubMat cannot name). Its layout is "<PASSO> <FunctionString>
            ' <rows>R-<NT>T-<IA>A-<PA>Pa <tube>/<fin>". For example, 4 rows, 20 tubes, IA 1000 and
            ' 2.5 mm give "4R-20T-1000A-2.5Pa", and a half row prints "1/2" instead of the row count.
            If (B.ErCode.Trim() = "" And B.ErMesg.Trim = "") Or B.ErCode = "029" Or B.ErCode = "083" Or B.ErCode = "085" Or (ProType.ErrProt And B.TubMat > 0) Then
                CoilModel = Trim(B.PASSO) & " "
                CoilModel = CoilModel & Trim(B.FunctionString) & " "
                If B.HalfRow Then
                    CoilModel &= "1/2"
                Else
                    CoilModel &= Format(B.NR, "0")
                End If
                CoilModel &= "R-"
                CoilModel = CoilModel & Format(B.NT, "0") & "T-"
                CoilModel = CoilModel & Format(B.IA, "0") & "A-"
                CoilModel = CoilModel & Format(B.PA, "0.0") & "Pa "
                CoilModel = CoilModel & Trim(AirUt3.TubMat(B.TubMat)) & "/" & Trim(B.FinMatNam)
                OutData.COILMODEL = CoilModel
            Else
                OutData.COILMODEL = ""
            End If

            ' A PED notice keeps its model string but sends a zero price.
            If B.ErCode = "029" Then B.Prezzo = 0
            OutData.Price = B.Prezzo
            OutData.FinSpacing = B.PA
            OutData.IB = B.EffectiveFaceHi

            ' Each function type clears the fields that belong to other fluids and fills its own.
            ' Fields the branch does not touch keep whatever OutData already held. The shared
            ' PressFreon is reset here for every non-refrigerant type.
            If InData.FunctionType = 1 Then
                OutData.DT = 0
                OutData.Refrig = ""
                B.Capil.DiamOut = 0
                B.Dati.TliqTsurr = ""
                B.InletSaturTemp = 0
                B.DeltaTDrop = 0
                PressFreon = 0
                B.Capil.DW = 0
                OutData.GLYCOLCONC = 0
                OutData.GammaIn = 0
                OutData.CPIn = 0
                OutData.KIn = 0
                OutData.ViscIn = 0
                OutData.IntFluidName = "Water"
            ElseIf InData.FunctionType = 2 Then
                OutData.TempCond = 0
                OutData.TempGasSurr = 0
                OutData.TempCOout = 0
                OutData.TempCOMean = 0
                OutData.TempEvap = 0
                OutData.TempLiqBeforeED = 0
                OutData.InSatTempED = 0
                OutData.TempEDinlet = 0
                OutData.TempEDMean = 0
                OutData.PressTempED = 0
                OutData.CapilDiamOut = 0
                OutData.DpCapillary = 0
                OutData.Refrig = ""
                B.Capil.DiamOut = 0
                B.Dati.TliqTsurr = ""
                B.InletSaturTemp = 0
                B.DeltaTDrop = 0
                PressFreon = 0
                B.Capil.DW = 0
                OutData.IntFluidName = "Ethylene Glycol"
                OutData.GLYCOLCONC = B.PERC
                OutData.GammaIn = B.PesoSpecif
                ' Specific heat is multiplied by 3600/860, so 1.0 gives 4.186. Conductivity is
                ' divided by 0.86.
                OutData.CPIn = B.CalSpecif * 3600 / 860
                OutData.KIn = B.LiqConductiv / 0.86
                OutData.ViscIn = B.VIS
            ElseIf InData.FunctionType = 3 Then
                ' For steam, the per-second QW is multiplied by LiqDensity. Pressure and
                ' temperature come back from the text fields set before the calculation.
                OutData.QW = B.QW / 3600 * B.LiqDensity
                OutData.PressVapSat = Val(B.Dati.PressVapore)
                OutData.TempVapore = Val(B.Dati.trtv)
                OutData.DT = 0
                OutData.Refrig = B.RefrigNam
                B.Capil.DiamOut = 0
                B.Dati.TliqTsurr = ""
                B.InletSaturTemp = 0
                B.DeltaTDrop = 0
                PressFreon = 0
                B.Capil.DW = 0
                OutData.GLYCOLCONC = 0
                OutData.GammaIn = 0
                OutData.CPIn = 0
                OutData.KIn = 0
                OutData.ViscIn = 0
                OutData.IntFluidName = "Steam"
            ElseIf InData.FunctionType = 4 Then
                OutData.GLYCOLCONC = 0
                OutData.GammaIn = 0
                OutData.CPIn = 0
                OutData.KIn = 0
                OutData.ViscIn = 0
                OutData.Refrig = B.RefrigNam
                ' For refrigerant, TE above inlet air fills the condensing fields (TempCond,
                ' TempGasSurr, TempCOout, TempCOMean); otherwise the evaporating fields are
                ' filled. The set not chosen is not written.
                OutData.DT = B.DeltaTDrop       ' Delta T    Bordo freon (Refrext_ONLY)
                If B.TE > B.T1 Then
                    OutData.TempCond = B.TE
                    OutData.TempGasSurr = B.TU  '  Temp surriscaldamento gas tubi
                    ' Outlet and mean values are filled only when EnvelopDrop is nonzero. With TE
                    ' 45, EnvelopDrop 3 and DeltaTDrop 2, the outlet is 40 and the mean 42.5.
                    If Not B.EnvelopDrop = 0 Then
                        OutData.TempCOout = B.TE - B.EnvelopDrop - B.DeltaTDrop
                        OutData.TempCOMean = ((B.TE + (B.TE - B.EnvelopDrop - B.DeltaTDrop)) / 2)
                    Else
                        OutData.TempCOout = 0
                        OutData.TempCOMean = 0
                    End If
                Else
                    OutData.TempEvap = B.TE
                    OutData.TempLiqBeforeED = Val(B.Dati.TliqTsurr)   '  temp bordo a liquido sottoraffreddato
                    ' When the inlet saturation temperature differs from TE, the inlet value is
                    ' InletSaturTemp + DeltaTDrop and the mean is (TE + inlet)/2. For example, TE
                    ' 5, InletSaturTemp 7 and DeltaTDrop 1 give 8 and 6.5. Equal values send an
                    ' empty string and zeros.
                    If Not B.InletSaturTemp = B.TE Then
                        OutData.InSatTempED = CStr(B.InletSaturTemp)
                        OutData.TempEDinlet = (B.InletSaturTemp + B.DeltaTDrop)  ' Temperatura finale a bordo
                        OutData.TempEDMean = ((B.TE + B.InletSaturTemp + B.DeltaTDrop) / 2)
                    Else
                        OutData.InSatTempED = ""
                        OutData.TempEDinlet = 0
                        OutData.TempEDMean = 0
                    End If
                    OutData.PressTempED = PressFreon
                    OutData.CapilDiamOut = B.Capil.DiamOut
                    OutData.DpCapillary = B.Capil.DW
                End If
            ElseIf InData.FunctionType = 5 Then
                OutData.TempCond = 0
                OutData.TempGasSurr = 0
                OutData.TempCOout = 0
                OutData.TempCOMean = 0
                OutData.TempEvap = 0
                OutData.TempLiqBeforeED = 0
                OutData.InSatTempED = 0
                OutData.TempEDinlet = 0
                OutData.TempEDMean = 0
                OutData.PressTempED = 0
                OutData.CapilDiamOut = 0
                OutData.DpCapillary = 0
                OutData.Refrig = ""
                B.Capil.DiamOut = 0
                B.Dati.TliqTsurr = ""
                B.InletSaturTemp = 0
                B.DeltaTDrop = 0
                PressFreon = 0
                B.Capil.DW = 0
                OutData.IntFluidName = "Propylene Glycol"
                ' Unlike the ethylene glycol branch, the concentration here is read from the input
                ' text through Val rather than from B.PERC.
                OutData.GLYCOLCONC = Val(B.Dati.PERC)
                OutData.GammaIn = B.PesoSpecif
                OutData.CPIn = B.CalSpecif * 3600 / 860
                OutData.KIn = B.LiqConductiv / 0.86
                OutData.ViscIn = B.VIS
            End If
            ' TipoCalc labels the method only when the extended calculation ran. One registered
            ' name has its own rule. Geometry 1 or 10 earns the certified label for fluid codes 1,
            ' 5 or 7 (Dati.FluidoInt's values for types 1, 2 and 5) with fin material 1 and tube
            ' code 1 or 2, and otherwise Tested. Geometry 2 is always Tested, and any other
            ' geometry leaves TipoCalc unset.
            If Not B.ExecAriCalc = 0 Then
                If Trim(B.REGISTRATION.Cliente) = "VALDAFEN" Then
                    If B.Geometria = 1 Or B.Geometria = 10 Then
                        If (B.FluidoInt = 1 Or B.FluidoInt = 5 Or B.FluidoInt = 7) And
                                B.FinCod.MATER = 1 And (B.TubMat = 1 Or B.TubMat = 2) Then

                            OutData.TipoCalc = "EUROVENT Cert. "
                        Else
                            OutData.TipoCalc = "Tested         "
                        End If
                    ElseIf B.Geometria = 2 Then
                        OutData.TipoCalc = "Tested         "
                    End If
                Else
                    ' For other names, option 8 gives the certified label under the same fluid,
                    ' fin and tube conditions, and otherwise the uncertified label. Option 4 gives
                    ' Tested. Option 0 cannot reach here, because ExecAriCalc is then 0.
                    If B.Dati.ConstrOpt1 = "8" Then
                        If (B.FluidoInt = 1 Or B.FluidoInt = 5 Or B.FluidoInt = 7) And
                                B.FinCod.MATER = 1 And (B.TubMat = 1 Or B.TubMat = 2) Then

                            OutData.TipoCalc = "EUROVENT Cert. "
                        Else
                            OutData.TipoCalc = "EUROVENT without certification "
                            ' Notice 089 replaces any message set above, including 029, but not a
                            ' protection error, which always wins.
                            If Not ProType.ErrProt Then
                                B.ErCode = "089"
                                B.ErMesg = "calculation performed according to EUROVENT method but without certification"
                            End If
                        End If
                    ElseIf B.Dati.ConstrOpt1 = "4" Then
                        OutData.TipoCalc = "Tested  "
                    End If
                End If
            Else
                OutData.TipoCalc = "Standard       "
            End If
            ' For geometry 1 with the extended calculation, safety factor 1.10 together with
            ' tolerance -5 is sent as a blank tolerance and factor 1, so Scarto reads 0. Otherwise
            ' each value is restored from InData unless it already holds its special value. This
            ' also refills fields that AzzeraOutput blanked.
            If Not B.ExecAriCalc = 0 Then
                If B.Geometria = 1 Then
                    If B.Dati.FC = "1.10" And Val(B.Dati.TOLER) = -5 Then
                        B.Dati.TOLER = "  "
                        B.Dati.FC = "1   "
                    Else
                        If Not Val(B.Dati.FC) = 1.1 Then B.Dati.FC = Format(InData.SafetyF, "0.00")
                        If Not Val(B.Dati.TOLER) = -5 Then B.Dati.TOLER = Format(InData.SCARTO, "0")
                    End If
                End If
            End If
            OutData.Scarto = Val(B.Dati.TOLER)
            ' CoeffSic is the safety factor text after that adjustment, for example "1   " in the
            ' special case, or empty after a rejection outside geometry 1.
            OutData.CoeffSic = B.Dati.FC
            OutData.Mattel = B.MatFrame
            OutData.MatCol = B.MatColl
            OutData.SpessAlette = B.YF
            OutData.IntX = B.IntX
            OutData.IntY = B.IntY
            ' TubiSpess returns the thickness text: the input, a default filled in above, or empty
            ' after a rejection unless a later override rewrote it.
            OutData.TubiSpess = B.Dati.SpessTub
            OutData.Nc_Gas = B.NCGas
            OutData.Frost_mm = 0
            ' Frost notices apply only after the extended calculation, and only when RC is below
            ' 1. A mean surface temperature above 0.5 and up to 4 gives 079, below 0.5 gives 080,
            ' and exactly 0.5 gives neither. Frost_mm is CondAcqua/0.2/Superf; for example,
            ' 10/0.2/25 = 2.0. It is formatted to one decimal for 079 and two for 080.
            If B.ExecAriCalc And B.RC < 1 Then
                If B.TS2 > 0.5 And B.TS2 <= 4 Then
                    If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                        B.ErCode = "079"
                        B.ErMesg = " average surface temperature < 4 °C, the possible formation of frost on the fins   -- The capacity and the air pressure drop are referred to fins without frost"
                    End If
                    ' The Superf test keeps the division from running on a zero surface, which
                    ' AzzeraOutput produces after an error.
                    If B.Superf > 0 Then
                        OutData.MeanSurfTemp = B.TS2
                        OutData.Frost_mm = Format(B.CondAcqua / 0.2 / B.Superf, "0.0")
                    End If
                ElseIf B.TS2 < 0.5 Then
                    If B.ErCode.Trim = "" And B.ErMesg.Trim = "" Then
                        B.ErCode = "080"
                        B.ErMesg = "average surface temperature < 0.5 °C, frost formation on the fins --- The capacity and the air pressure drop are referred to fins without frost"
                    End If
                    If B.Superf > 0 Then
                        OutData.MeanSurfTemp = B.TS2
                        OutData.Frost_mm = Format(B.CondAcqua / 0.2 / B.Superf, "0.00")
                    End If
                End If
            End If
            OutData.CatPED = B.CatPed
            ' Design pressure and temperature come from shared AriType values and pass through
            ' AirUt2.VirgP, like the inputs did.
            OutData.PressProject = CStr(AriType.PsPrj)
            OutData.PressProject = AirUt2.VirgP(OutData.PressProject)
            OutData.TempProject = CStr(AriType.TsPrj)
            OutData.TempProject = AirUt2.VirgP(OutData.TempProject)
            ' associazione Classe-Gruppo PED 97/23 CE
            If AriType.Classificazione = 3 Then            'classe fluido contenuto
                OutData.ClassFluido = "NON pericoloso"     ' classe  2
            ElseIf AriType.Classificazione = 2 Then
                OutData.ClassFluido = "Tossico"     ' classe  1
            ElseIf AriType.Classificazione = 1 Then
                OutData.ClassFluido = "Infiammabile"     ' classe  1
            End If
            OutData.GruppoFluido = AriType.Gruppo
            If AriType.Tensione < 0.5 Then             'gruppo fluido contenuto
                OutData.TensFluido = "<= 0.5"          ' gruppo 1
            Else
                OutData.TensFluido = "> 0.5"           ' gruppo 2
            End If
            ' CatPedV and CatPedP each map 0 to Art. 4.3 and 1 to 4 to Cat. 1 to Cat. 4; any other
            ' value leaves the field untouched.
            If AriType.CatPedV = 0 Then
                OutData.CatPedVol = "Art. 4.3"
            ElseIf AriType.CatPedV = 1 Then
                OutData.CatPedVol = "Cat. 1"
            ElseIf AriType.CatPedV = 2 Then
                OutData.CatPedVol = "Cat. 2"
            ElseIf AriType.CatPedV = 3 Then
                OutData.CatPedVol = "Cat. 3"
            ElseIf AriType.CatPedV = 4 Then
                OutData.CatPedVol = "Cat. 4"
            End If
            If AriType.CatPedP = 0 Then
                OutData.CatPedDN = "Art. 4.3"
            ElseIf AriType.CatPedP = 1 Then
                OutData.CatPedDN = "Cat. 1"
            ElseIf AriType.CatPedP = 2 Then
                OutData.CatPedDN = "Cat. 2"
            ElseIf AriType.CatPedP = 3 Then
                OutData.CatPedDN = "Cat. 3"
            ElseIf AriType.CatPedP = 4 Then
                OutData.CatPedDN = "Cat. 4"
            End If
            ' ER and ERCode carry the message that survived. An unguarded assignment replaces
            ' earlier ones, and a guarded one only fills an empty slot. Notice 089 replaces
            ' everything but a protection error, and a protection error replaces everything.
            OutData.ER = B.ErMesg
            OutData.ERCode = B.ErCode
            OutData.NameCli = B.REGISTRATION.Cliente
            OutData.redll = AriType.ReDll
            ' The treatment description is chosen from the shared InDataProtection, which is
            ' nonzero only for the two names allowed to request a treatment. A value of 0, or
            ' anything outside 1 to 4, yields an empty description.
            If InDataProtection = 1 Then
                OutData.DescProtezSup = "THERMOGUARD Fin Guard Silver"
            ElseIf InDataProtection = 2 Then
                OutData.DescProtezSup = "BLYGOLD PoluAL XT "
            ElseIf InDataProtection = 3 Then
                OutData.DescProtezSup = "ENERGY GUARD DCC ALLUMINIUM"
            ElseIf InDataProtection = 4 Then
                OutData.DescProtezSup = "HERESITE P413"
            Else
                OutData.DescProtezSup = ""
            End If
        End Sub

        ''' <summary>
        ''' Clears the result side of the record so that a rejected request reports zeros. Numeric
        ''' results and price become 0, connection and PED texts become empty, SpessAle becomes "0"
        ''' and SpessTub "". ErCode and ErMesg are left alone, so callers set them themselves, and
        ''' the shared PressFreon is reset as well. Blanked text fields read as 0 through Val in
        ''' later checks.
        ''' </summary>
        Public Shared Sub AzzeraOutput(ByRef ARI As AriType.Aridata)
            ARI.EffectiveFaceHi = 0
            ARI.IA = 0
            ARI.NT = 0
            ARI.FaceM2 = 0
            ARI.T2Reqrd = 0
            ARI.TE = 0
            ARI.TU = 0
            ARI.QW = 0
            ARI.VaEffect = 0
            ARI.VW = 0
            ARI.DPWmH2O = 0
            ARI.DPAmmH2O = 0
            ARI.NrReq = 0
            ARI.NR = 0
            ARI.NC = 0
            ARI.CondAcqua = 0
            ARI.ReqPowerKcalh = 0
            ARI.Prezzo = 0
            ARI.YF = 0
            ARI.CoilFTA = 0
            ARI.CoilFTB = 0
            ARI.FrameDepth = 0
            ARI.CoilWeight = 0
            ARI.Volint = 0
            ARI.UR2R = 0
            ARI.RC = 0
            ARI.DPAmmH2O = 0
            ARI.DPariaSecca = 0
            ARI.DPWmH2O = 0
            ARI.DeltaTDrop = 0
            ARI.InletConnection = ""
            ARI.OutConnection = ""
            ARI.Superf = 0
            ' ARI.PA is the numeric spacing result. The Dati.PA input text is not touched, so
            ' later spacing checks still see the requested spacing.
            ARI.PA = 0
            ARI.PERC = 0
            ARI.PesoSpecif = 0
            ARI.CalSpecif = 0
            ARI.LiqConductiv = 0
            ARI.VIS = 0
            ARI.Dati.PressVapore = ""
            ARI.Dati.trtv = ""
            ARI.Dati.TOLER = ""
            ARI.Dati.FC = ""
            ARI.MatFrame = ""
            ARI.MatColl = ""
            ' Later fin blocks read this "0" as zero thickness and may fill in a default. Any
            ' error they would add is blocked by the message already set.
            ARI.Dati.SpessAle = "0"
            ARI.ExtraPED = 0
            ' An empty CatPed differs from Art. 4.3, but notice 029 is raised only when no message
            ' is set, so it does not stack on top of a rejection.
            ARI.CatPed = ""
            ARI.IntX = 0
            ARI.IntY = 0
            ARI.NCGas = 0
            ARI.Dati.SpessTub = ""
            ARI.Capil.DiamOut = 0
            ARI.Dati.TliqTsurr = ""
            ARI.InletSaturTemp = 0
            ARI.DeltaTDrop = 0
            PressFreon = 0
            ARI.Capil.DW = 0
            ARI.PreMax = ""
            ARI.TempMax = ""
        End Sub

        ''' <summary>
        ''' Looks up the minimum copper tube thickness sT for a refrigerant coil. The lookup uses
        ''' the refrigerant code in numRefrig, a geometry group (1, 2 and 10 share one table; 3 has
        ''' its own) and a reference temperature xT. A band that ends below xT, or any other
        ''' geometry, leaves sT at 0 and raises 026. A thinner tube raises 021 quoting sT. Both
        ''' errors are set only when ErCode is empty; ErMesg is not checked.
        ''' </summary>
        Public Shared Sub CheckSpessTubi_Freon(ByRef ARI As AriType.Aridata)
            Dim sT As Single
            Dim xT As Single
            ' xT adds 5 degrees when inlet air is warmer than trtv, and otherwise uses trtv alone.
            ' With trtv 40 and T1 25, xT stays 40; with trtv 5 and T1 27, it becomes 10.
            Dim ii As Boolean = Val(ARI.Dati.T1) > Val(ARI.Dati.trtv)
            Dim B As Boolean
            Dim b2 As Boolean
            If ii Then
                xT = Val(ARI.Dati.trtv) + 5
            Else
                xT = Val(ARI.Dati.trtv)
            End If
            ' Every refrigerant block has the same shape, with inclusive upper limits. For
            ' geometries 1, 2 and 10, the bands step through 0.4 and 0.5, then 0.7 for most codes,
            ' with an extra 1.0 band for code 10 only. For geometry 3, they step through 0.35 and
            ' then 0.5.
            ii = ARI.Dati.numRefrig = "10"
            If ii Then
                B = ARI.Dati.Geometria = "1" Or ARI.Dati.Geometria = "2" Or ARI.Dati.Geometria = "10"
                If B Then
                    ' Example for code 10, geometry 1: xT 40 falls in the band above 28 up to 43,
                    ' so 0.5 mm is needed and a 0.40 tube raises 021. An xT of 70 is beyond 64 and
                    ' raises 026.
                    b2 = xT <= 28
                    If b2 Then
                        sT = 0.4
                    Else
                        b2 = xT > 28 And xT <= 43
                        If b2 Then
                            sT = 0.5
                        Else
                            b2 = xT > 43 And xT <= 54
                            If b2 Then
                                sT = 0.7
                            Else
                                b2 = xT > 54 And xT <= 64
                                If b2 Then
                                    sT = 1
                                Else
                                    sT = 0
                                End If
                            End If
                        End If
                    End If
                Else
                    b2 = ARI.Dati.Geometria = "3"
                    If b2 Then
                        B = xT <= 13
                        If B Then
                            sT = 0.35
                        Else
                            b2 = xT > 13 And xT <= 49
                            If b2 Then
                                sT = 0.5
                            Else
                                sT = 0
                            End If
                        End If
                    End If
                End If
            Else
                ' Code 7 uses limits of 39, 55 and 64 for the shared table, and 26 and 61 for
                ' geometry 3. For example, xT 50 with geometry 3 needs 0.5 mm.
                b2 = ARI.Dati.numRefrig = "7"
                If b2 Then
                    B = ARI.Dati.Geometria = "1" Or ARI.Dati.Geometria = "2" Or ARI.Dati.Geometria = "10"
                    If B Then
                        ii = xT <= 39
                        If ii Then
                            sT = 0.4
                        Else
                            b2 = xT > 39 And xT <= 55
                            If b2 Then
                                sT = 0.5
                            Else
                                b2 = xT > 55 And xT <= 64
                                If b2 Then
                                    sT = 0.7
                                Else
                                    sT = 0
                                End If
                            End If
                        End If
                    Else
                        b2 = ARI.Dati.Geometria = "3"
                        If b2 Then
                            B = xT <= 26
                            If B Then
                                sT = 0.35
                            Else
                                b2 = xT > 26 And xT <= 61
                                If b2 Then
                                    sT = 0.5
                                Else
                                    sT = 0
                                End If
                            End If
                        End If
                    End If
                Else
                    b2 = ARI.Dati.numRefrig = "6"
                    If b2 Then
                        B = ARI.Dati.Geometria = "1" Or ARI.Dati.Geometria = "2" Or ARI.Dati.Geometria = "10"
                        If B Then
                            ii = xT <= 46
                            If ii Then
                                sT = 0.4
                            Else
                                b2 = xT > 46 And xT <= 61
                                If b2 Then
                                    sT = 0.5
                                Else
                                    b2 = xT > 61 And xT <= 64
                                    If b2 Then
                                        sT = 0.7
                                    Else
                                        sT = 0
                                    End If
                                End If
                            End If
                        Else
                            b2 = ARI.Dati.Geometria = "3"
                            If b2 Then
                                B = xT <= 33
                                If B Then
                                    sT = 0.35
                                Else
                                    b2 = xT > 33 And xT <= 64
                                    If b2 Then
                                        sT = 0.5
                                    Else
                                        sT = 0
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Code 4 has the highest limits and no 0.7 band. Up to 65 needs 0.4 and up
                        ' to 80 needs 0.5 for geometries 1, 2 and 10, so xT 70 gives 0.5 and xT 81
                        ' gives 026.
                        b2 = ARI.Dati.numRefrig = "4"
                        If b2 Then
                            B = ARI.Dati.Geometria = "1" Or ARI.Dati.Geometria = "2" Or ARI.Dati.Geometria = "10"
                            If B Then
                                ii = xT <= 65
                                If ii Then
                                    sT = 0.4
                                Else
                                    b2 = xT > 65 And xT <= 80
                                    If b2 Then
                                        sT = 0.5
                                    Else
                                        sT = 0
                                    End If
                                End If
                            Else
                                b2 = ARI.Dati.Geometria = "3"
                                If b2 Then
                                    B = xT <= 52
                                    If B Then
                                        sT = 0.35
                                    Else
                                        b2 = xT > 52 And xT <= 80
                                        If b2 Then
                                            sT = 0.5
                                        Else
                                            sT = 0
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            b2 = ARI.Dati.numRefrig = "2"
                            If b2 Then
                                B = ARI.Dati.Geometria = "1" Or ARI.Dati.Geometria = "2" Or ARI.Dati.Geometria = "10"
                                If B Then
                                    ii = xT <= 46
                                    If ii Then
                                        sT = 0.4
                                    Else
                                        b2 = xT > 46 And xT <= 62
                                        If b2 Then
                                            sT = 0.5
                                        Else
                                            b2 = xT > 62 And xT <= 64
                                            If b2 Then
                                                sT = 0.7
                                            Else
                                                sT = 0
                                            End If
                                        End If
                                    End If
                                Else
                                    b2 = ARI.Dati.Geometria = "3"
                                    If b2 Then
                                        B = xT <= 34
                                        If B Then
                                            sT = 0.35
                                        Else
                                            b2 = xT > 34 And xT <= 64
                                            If b2 Then
                                                sT = 0.5
                                            Else
                                                sT = 0
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                b2 = ARI.Dati.numRefrig = "14"
                                If b2 Then
                                    B = ARI.Dati.Geometria = "1" Or ARI.Dati.Geometria = "2" Or ARI.Dati.Geometria = "10"
                                    If B Then
                                        ii = xT <= 38
                                        If ii Then
                                            sT = 0.4
                                        Else
                                            b2 = xT > 38 And xT <= 57
                                            If b2 Then
                                                sT = 0.5
                                            Else
                                                b2 = xT > 57 And xT <= 64
                                                If b2 Then
                                                    sT = 0.7
                                                Else
                                                    sT = 0
                                                End If
                                            End If
                                        End If
                                    Else
                                        b2 = ARI.Dati.Geometria = "3"
                                        If b2 Then
                                            B = xT <= 30
                                            If B Then
                                                sT = 0.35
                                            Else
                                                b2 = xT > 30 And xT <= 63
                                                If b2 Then
                                                    sT = 0.5
                                                Else
                                                    sT = 0
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    b2 = ARI.Dati.numRefrig = "16"
                                    If b2 Then
                                        B = ARI.Dati.Geometria = "1" Or ARI.Dati.Geometria = "2" Or ARI.Dati.Geometria = "10"
                                        If B Then
                                            ii = xT <= 42
                                            If ii Then
                                                sT = 0.4
                                            Else
                                                b2 = xT > 42 And xT <= 57
                                                If b2 Then
                                                    sT = 0.5
                                                Else
                                                    b2 = xT > 57 And xT <= 64
                                                    If b2 Then
                                                        sT = 0.7
                                                    Else
                                                        sT = 0
                                                    End If
                                                End If
                                            End If
                                        Else
                                            b2 = ARI.Dati.Geometria = "3"
                                            If b2 Then
                                                B = xT <= 30
                                                If B Then
                                                    sT = 0.35
                                                Else
                                                    b2 = xT > 30 And xT <= 64
                                                    If b2 Then
                                                        sT = 0.5
                                                    Else
                                                        sT = 0
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' Code 17 also stops at 0.5. An xT above 64 yields 026 for
                                        ' every geometry.
                                        b2 = ARI.Dati.numRefrig = "17"
                                        If b2 Then
                                            B = ARI.Dati.Geometria = "1" Or ARI.Dati.Geometria = "2" Or ARI.Dati.Geometria = "10"
                                            If B Then
                                                ii = xT <= 49
                                                If ii Then
                                                    sT = 0.4
                                                Else
                                                    b2 = xT > 49 And xT <= 64
                                                    If b2 Then
                                                        sT = 0.5
                                                    Else
                                                        sT = 0
                                                    End If
                                                End If
                                            Else
                                                b2 = ARI.Dati.Geometria = "3"
                                                If b2 Then
                                                    B = xT <= 38
                                                    If B Then
                                                        sT = 0.35
                                                    Else
                                                        b2 = xT > 38 And xT <= 64
                                                        If b2 Then
                                                            sT = 0.5
                                                        Else
                                                            sT = 0
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Code 18 extends the geometry 3 table to 67 and the
                                            ' shared table to 74. So xT 70 with geometry 1 needs
                                            ' 0.7 mm, while with geometry 3 it raises 026.
                                            b2 = ARI.Dati.numRefrig = "18"
                                            If b2 Then
                                                B = ARI.Dati.Geometria = "1" Or ARI.Dati.Geometria = "2" Or ARI.Dati.Geometria = "10"
                                                If B Then
                                                    ii = xT <= 45
                                                    If ii Then
                                                        sT = 0.4
                                                    Else
                                                        b2 = xT > 45 And xT <= 61
                                                        If b2 Then
                                                            sT = 0.5
                                                        Else
                                                            b2 = xT > 61 And xT <= 74
                                                            If b2 Then
                                                                sT = 0.7
                                                            Else
                                                                sT = 0
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    b2 = ARI.Dati.Geometria = "3"
                                                    If b2 Then
                                                        B = xT <= 33
                                                        If B Then
                                                            sT = 0.35
                                                        Else
                                                            b2 = xT > 33 And xT <= 67
                                                            If b2 Then
                                                                sT = 0.5
                                                            Else
                                                                sT = 0
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The thickness text is read with Val, so an empty string left by AzzeraOutput reads
            ' as 0. In that case ErCode is already set, and the guards below add nothing.
            Dim A As Single = Val(ARI.Dati.SpessTub)
            ii = sT = 0
            If ii Then
                B = ARI.ErCode = ""
                If B Then
                    ARI.ErMesg = "Attention: FREON with heigh pressure, please verify thickness tubes need "
                    ARI.ErCode = "026"
                    AzzeraOutput(ARI)
                End If
            Else
                ' The comparison is strict, so a tube exactly at the minimum passes; for example,
                ' 0.50 against 0.5.
                ii = A < sT
                If ii Then
                    B = ARI.ErCode = ""
                    If B Then
                        ARI.ErCode = "021"
                        ARI.ErMesg = "Attention: FREON with heigh pressure, pls. considering exchanges tubes with hight thickness : " & Str(sT) & " mm minimun"
                        AzzeraOutput(ARI)
                    End If
                End If
            End If
        End Sub
    End Class
End Class
