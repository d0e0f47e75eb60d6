Imports Xunit

''' <summary>
''' Refrigerant coils through the calculation stages behind the licence check: the R410A
''' evaporator with its capillaries and the R410A condenser, the coils of the four refrigerants
''' whose tables were added (R22, R404A, R407F, R427A), and the branches their classes share.
''' </summary>
Public Class RefrigerantCoilTests

    Public Delegate Sub ThermCaract(ByRef ARI As AriType.Aridata)

    Friend Shared Function Refrigerant(fluidNumber As Integer, te As Single, Optional t1 As Single = 27, Optional tubeThick As Single = 0) As AriType.Aridata
        Dim d = Coil.WaterCooling() : d.FunctionType = 4 : d.FluidNumber = fluidNumber : d.TEIn = te : d.T1 = t1 : d.DWIn = 0
        d.TubeThick = tubeThick
        Dim B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("", B.ErMesg.Trim)
        ' Refrigerant side: QW is the liquid flow in l/h, FreonDJ the kcal/kg it takes up or gives off.
        Assert.InRange(B.QW * B.LiqDensity * B.FreonDJ, B.ReqPowerKcalh * 0.98, B.ReqPowerKcalh * 1.02)
        Return B
    End Function

    <Fact>
    Public Sub R410AEvaporatorWithCapillaries()
        Dim B = Refrigerant(5, 5)
        Assert.Equal("ED", B.FunctionString.Trim)
        Assert.Equal("R410A", B.RefrigNam.Trim)
        Assert.InRange(B.ReqPowerKcalh / 860, 12, 30)
        Assert.True(B.T2Reqrd < B.T1 And B.T2Reqrd > B.TE)
        Assert.Equal(9.331F, AriType.PressFreon, 3)                    ' 0.93315 MPa dew at 5 °C, read as 0.9331, in bar
        ' Capillaries from the distributor: an outside diameter, a length of at least 700 mm in 50 mm steps, a drop.
        Assert.True(B.Capil.DiamOut > 0)
        Assert.True(B.Capil.Leng >= 700 And B.Capil.Leng Mod 50 = 0)
        Assert.True(B.Capil.DW > 0)
    End Sub

    <Fact>
    Public Sub R410ACondenser()
        ' Copper tubes: R410A condensing at 44-54 °C on geometry 1 needs 0.7 mm; the default 0.4 mm gets 021.
        Dim d = Coil.WaterCooling() : d.FunctionType = 4 : d.FluidNumber = 5 : d.TEIn = 45 : d.T1 = 30 : d.DWIn = 0
        Dim thin = Coil.Fill(d)
        Coil.Calculate(thin)
        Assert.Equal("021", thin.ErCode)
        Dim B = Refrigerant(5, 45, 30, 0.7)
        Assert.Equal("CO", B.FunctionString.Trim)
        Assert.True(B.T2Reqrd > B.T1 And B.T2Reqrd < B.TE)
        Assert.Equal(1.0F, B.RC)
        Assert.InRange(AriType.PsPrj, 30.1, 30.3)                       ' (2.7261 MPa x 10 - 1) x 1.15
        ' At 64 °C the design pressure, 46.97, is under the 47 limit but above the 70 °C row's
        ' 46.6: the search for the design temperature ends on that last row.
        B = Refrigerant(5, 64, 30, 1.0)
        Assert.Equal("70", B.TempMax.Trim)
    End Sub

    <Fact>
    Public Sub TubeThicknessBandsMeet()
        ' 0.5 mm copper tubes at temperatures that fell between two bands of minimum thickness:
        ' R407C on P30-12 at 40 °C, R22 and R407C on geometry 1 at 47 °C, R404A on P30-12 at 27 °C.
        For Each c In {(3, 40, 4), (1, 47, 1), (3, 47, 1), (4, 27, 4)}
            Dim d = Coil.WaterCooling() : d.FunctionType = 4 : d.FluidNumber = c.Item1 : d.TEIn = c.Item2 : d.T1 = 20 : d.DWIn = 0
            d.FixedCoilGeom = c.Item3 : d.TubeThick = 0.5
            Dim B = Coil.Fill(d)
            Coil.Calculate(B)
            Assert.Equal("", B.ErCode.Trim)
        Next
    End Sub

    <Fact>
    Public Sub EvaporatorThatTakesTheSecondCapacityPass()
        ' R22 at 3 °C with 4 rows needs more rows than it has (NrReq above NR x 1.005), so
        ' CicloFinSpac calculates it again on its circuits and goes on to the circuit check and
        ' the capillaries.
        Dim B = Refrigerant(1, 3)
        Assert.True(B.NrReq > B.NR * 1.005)
        Assert.True(B.Capil.DiamOut > 0)
        PED.CheckPED(B)
        Assert.Equal("Art. 4.3", B.CatPed)
    End Sub

    ' Evaporators: PressFreon is the table's (dew) pressure at TE read as six characters, in bar.
    <Fact>
    Public Sub R22Evaporator()
        Dim B = Refrigerant(1, -10)
        Assert.Equal("R22", B.RefrigNam.Trim)
        Assert.Equal(3.547F, AriType.PressFreon, 3)                    ' 0.35479 MPa at -10 °C
    End Sub

    <Fact>
    Public Sub R404AEvaporator()
        Dim B = Refrigerant(4, -10)
        Assert.Equal("R404A", B.RefrigNam.Trim)
        Assert.Equal(4.299F, AriType.PressFreon, 3)                    ' dew 0.42998 MPa at -10 °C
    End Sub

    <Fact>
    Public Sub R407FEvaporator()
        Dim B = Refrigerant(6, 5)
        Assert.Equal("R407F", B.RefrigNam.Trim)
        Assert.Equal(6.181F, AriType.PressFreon, 3)                    ' dew 0.6181 MPa at 5 °C
        Assert.Equal(5.4F, B.EnvelopDrop)                               ' glide of the 6 °C row
    End Sub

    <Fact>
    Public Sub R427AEvaporator()
        Dim B = Refrigerant(9, 5)
        Assert.Equal("R427A", B.RefrigNam.Trim)
        Assert.Equal(5.328F, AriType.PressFreon, 3)                    ' dew 0.5328 MPa at 5 °C
    End Sub

    <Fact>
    Public Sub SharedBranchesOfTheNewTables()
        Dim classes As ThermCaract() = {AddressOf FREON_R22.R22_ThermCaract, AddressOf FREON_R404A.R404A_ThermCaract,
                                        AddressOf FREON_R407F.R407F_ThermCaract, AddressOf FREON_R427A.R427A_ThermCaract}
        For Each caract In classes
            ' Below the table (-20 °C): 048, results cleared.
            Dim A = Saturated(2, -21, 30)
            caract(A)
            Assert.Equal("048", A.ErCode)
            Assert.Equal(0.0F, A.LiqDensity)
            ' Evaporating at 60 °C puts the design pressure, from the 65 °C row, past the table's limit: 084.
            A = Saturated(2, 60, 30)
            caract(A)
            Assert.Equal("084", A.ErCode)
            Assert.Equal(">>", A.PreMax)
            ' Heating (condensing) at 45 °C with gas at 70 °C: latent heat plus superheat, design
            ' pressure from the 45 °C row, and a design temperature above 45 °C.
            A = Saturated(1, 45, 70)
            caract(A)
            Assert.Equal("", A.ErCode)
            Assert.InRange(A.EvapoDeltEnt, 25, 50)                       ' kcal/kg
            Assert.Equal(A.EvapoDeltEnt + A.CpRefGas * 25, A.FreonDJ, 3)
            Assert.InRange(AriType.PsPrj, 15, 25)
            Assert.True(AriType.TsPrj > 45)
            A = Saturated(1, 45, 71)
            caract(A)
            Assert.Equal("048", A.ErCode)                               ' gas above the table
        Next
    End Sub

    Private Shared Function Saturated(heatOrCool As Integer, te As Single, tu As Single) As AriType.Aridata
        Dim A As AriType.Aridata
        A.ErCode = "" : A.ErMesg = "" : A.Dati.Ricircolo = "1"
        A.HeatOrCool = heatOrCool : A.TE = te : A.TU = tu : A.FluidSaturTemp = te
        Return A
    End Function
End Class
