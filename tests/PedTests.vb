Imports Xunit

''' <summary>
''' PED category of the headers after a calculation, as TreSTc runs and reports it, and
''' the design-pressure helpers PED.PressioneFreonVapore and PED.CalcPressFreon.
''' </summary>
Public Class PedTests

    Private Shared Function Checked(d As Types.CoilInputData) As AriType.Aridata
        Dim B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("", B.ErMesg.Trim)
        PED.CheckPED(B)
        Return B
    End Function

    Private Shared Function R410ACondenser(tubes As Integer, Optional big As Boolean = False) As Types.CoilInputData
        Dim d = Coil.WaterCooling() : d.FunctionType = 4 : d.FluidNumber = 5 : d.TEIn = 45 : d.T1 = 30 : d.DWIn = 0
        d.TubeMaterial = tubes
        If tubes = 1 Then d.TubeThick = 0.7                             ' copper: R410A at 45 °C needs 0.7 mm
        If big Then d.LAIn = 4000 : d.HBIn = 2400 : d.AQIn = 20 : d.NRIn = 8 : d.CollMat = 1
        Return d
    End Function

    <Fact>
    Public Sub CategoryAfterTheCalculation()
        ' TreSTc reports the PED figures of the R410A condenser below from its own calculation
        ' (then the licence error), whatever ran before it.
        Dim inData As Object = R410ACondenser(1)
        Dim outData As Object = New Types.CoilOutputData()
        MainClass3S.SubClass1.TreSTc(inData, outData)
        Dim o As Types.CoilOutputData = outData
        Assert.Equal("163", o.ERCode)
        Assert.StartsWith("30.2", o.PressProject)
        Assert.Equal("NON pericoloso", o.ClassFluido)
        Assert.Equal("2", o.GruppoFluido.Trim)

        ' Water coil: design pressure floor 10 bar at 100 °C, harmless fluid of group 2.
        Dim B = Checked(Coil.WaterCooling())
        Assert.Equal("Art. 4.3", B.CatPed)
        Assert.Equal(10.0F, AriType.PsPrj)
        Assert.Equal(100.0F, AriType.TsPrj)
        Assert.Equal(3, AriType.Classificazione)
        Assert.Equal("2", AriType.Gruppo.ToString.Trim)

        ' R410A condenser at 45 °C: design pressure (P(45 °C) x 10 - 1) x 1.15 from its table.
        B = Checked(R410ACondenser(1))
        Assert.Equal("Art. 4.3", B.CatPed)
        Assert.InRange(AriType.PsPrj, 30.1, 30.3)
        ' Stainless tubes size the headers from metric connections (27, 33 ... 114 mm).
        B = Checked(R410ACondenser(4, True))
        Assert.NotEqual("??", B.CatPed)
        Dim evaporator = R410ACondenser(4) : evaporator.TEIn = 5 : evaporator.T1 = 27
        B = Checked(evaporator)
        Assert.Equal("27", B.OutConnection.Trim)
        Assert.Equal("Art. 4.3", B.CatPed)
        ' A large condenser's headers hold enough gas at that pressure for Category 1: notice 029, no price.
        B = Checked(R410ACondenser(1, True))
        Assert.Equal("Cat. 1", B.CatPed)
        Assert.Equal("029", B.ErCode)
        Assert.Equal(0.0F, B.Prezzo)
        ' Water at 150/130 °C heating dry air from 112 °C, above 110 °C on both sides: notice 029.
        Dim hot = Coil.WaterCooling() : hot.T1 = 112 : hot.UR1 = 1 : hot.TEIn = 150 : hot.TUIn = 130 : hot.NRIn = 2
        B = Checked(hot)
        Assert.Equal("??", B.CatPed)
        Assert.Equal("029", B.ErCode)
    End Sub

    <Fact>
    Public Sub DesignPressureHelpers()
        Dim B = Coil.Fill(Coil.WaterCooling())
        B.FluidoInt = 1
        ' Rounds the design pressure up to the next step of its table: 4.6 bar -> 5 bar at 159 °C.
        AriType.PsPrj = 4.6 : PED.PressioneFreonVapore(B)
        Assert.Equal(5.0F, AriType.PsPrj)
        Assert.Equal(159.0F, AriType.TsPrj)
        ' Above the last step (32 bar) the table has no answer.
        AriType.PsPrj = 40 : PED.PressioneFreonVapore(B)
        Assert.Equal(">>", B.TempMax.Trim)
        Assert.Equal("??", B.CatPed)

        ' A rising pressure curve P = 100 (0.01 + 0.02 x + 0.01 x^2), x = T / 100: 1.96 at 40 °C;
        ' the design temperature is where P - 1 reaches 1.15 (P(40) - 1), 45.1 °C.
        AriType.ARI.TE = 10
        PED.CalcPressFreon(40, 0.01, 0.02, 0.01, 0)
        Assert.Equal(1.96, AriType.PressFreonAbs, 3)
        Assert.InRange(AriType.TempMax, 45.0, 45.15)
    End Sub
End Class
