Imports Xunit

''' <summary>
''' Refrigerant coils (job 4) through the calculation stages behind the licence check: the R410A
''' evaporator with its capillaries and the R410A condenser.
''' </summary>
Public Class RefrigerantCoilTests

    Friend Shared Function Refrigerant(fluidNumber As Integer, te As Single, Optional t1 As Single = 27) As AriType.Aridata
        Dim d = Coil.WaterCooling() : d.FunctionType = 4 : d.FluidNumber = fluidNumber : d.TEIn = te : d.T1 = t1 : d.DWIn = 0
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
        Dim B = Refrigerant(5, 45, 30)
        Assert.Equal("CO", B.FunctionString.Trim)
        Assert.True(B.T2Reqrd > B.T1 And B.T2Reqrd < B.TE)
        Assert.Equal(1.0F, B.RC)
        Assert.InRange(AriType.PsPrj, 30.1, 30.3)                       ' (2.7261 MPa x 10 - 1) x 1.15
    End Sub
End Class
