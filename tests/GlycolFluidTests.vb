Imports Xunit

''' <summary>
''' Glycol coils through the stages behind the licence check, and the fluid tables
''' of fluids.dat read by Calc3. Reference figures: Melinder (IIR 2010) for the aqueous
''' glycols, Lemmon et al. (2000, 2004) for air at 1 atm.
''' </summary>
Public Class GlycolFluidTests

    Private Shared Function Props(fluid As Integer, t As Single, Optional perc As Single = 0) As AriType.GlycolData
        Dim g As AriType.GlycolData
        g.FluidoInt = fluid : g.TMED = t : g.TE = t : g.TU = t : g.PERC = perc
        Calc3.FluidProps(g)
        Return g
    End Function

    Private Shared Function GlycolCoil(functionType As Integer) As AriType.Aridata
        Dim d = Coil.WaterCooling() : d.FunctionType = functionType : d.GLYCOLCONC = 30
        Dim B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("", B.ErMesg.Trim)
        ' Heat balance on the fluid side: l/h x 5 K x kg/dm3 x kcal/kg K.
        Assert.InRange(B.QW * 5 * B.PesoSpecif * B.CalSpecif, B.ReqPowerKcalh * 0.98, B.ReqPowerKcalh * 1.02)
        Return B
    End Function

    <Fact>
    Public Sub EthyleneGlycolCoil()
        Dim water = Coil.Fill(Coil.WaterCooling()) : Coil.Calculate(water)
        Dim B = GlycolCoil(2)
        Assert.True(B.PesoSpecif > 1.02 And B.CalSpecif < 0.95)      ' denser, lower heat capacity than water
        Assert.True(B.VIS > 2)                                         ' water: 1.3 mPa s at 9.5 °C
        Assert.True(B.ReqPowerKcalh < water.ReqPowerKcalh And B.ReqPowerKcalh > 0.6 * water.ReqPowerKcalh)
        Assert.True(B.T2Reqrd > water.T2Reqrd And B.T2Reqrd < B.T1)
    End Sub

    <Fact>
    Public Sub PropyleneGlycolCoil()
        Dim eg = GlycolCoil(2)
        Dim B = GlycolCoil(5)
        Assert.True(B.VIS > eg.VIS)                                    ' propylene glycol is the more viscous
        Assert.True(B.PesoSpecif > 1 And B.CalSpecif < 1)
        Assert.True(B.ReqPowerKcalh > 0 And B.ReqPowerKcalh < eg.ReqPowerKcalh)
    End Sub

    <Fact>
    Public Sub PropertiesAgainstTheSources()
        ' FluidProps gives kg/dm3, kcal/kg K, kcal/h m K and mPa s.
        Dim g = Props(1, 9.5, 30)
        Assert.Equal("", g.ErMesg)
        Assert.Equal(1.042, g.PesoSpecif, 3)
        Assert.Equal(3.687 * 0.86 / 3.6, g.CalSpecif, 3)
        Assert.Equal(0.455 * 0.86, g.LiqConductiv, 3)
        Assert.InRange(g.VIS, 3.0, 3.07)
        g = Props(2, 9.5, 30)
        Assert.Equal(1.028, g.PesoSpecif, 3)
        Assert.Equal(3.8285 * 0.86 / 3.6, g.CalSpecif, 3)
        Assert.InRange(g.VIS, 4.48, 4.59)
        g = Props(21, 20)
        Assert.Equal(2, g.TABLETYPE)
        Assert.InRange(g.PesoSpecif, 0.001199, 0.001209)
        Assert.Equal(1.0061 * 0.86 / 3.6, g.CalSpecif, 3)
        Assert.InRange(g.VIS, 0.0181, 0.0183)
    End Sub

    <Fact>
    Public Sub PropertyErrors()
        Assert.Equal("liquid type", Props(0, 10, 30).ErMesg)
        Assert.Equal("liquid type", Props(22, 10, 30).ErMesg)
        Assert.Equal("liquid type", Props(5, 10, 30).ErMesg)            ' listed without data
        Assert.Equal("Liquid Temp.", Props(1, 101, 30).ErMesg)
        Assert.Equal("Liquid Temp.", Props(21, -41).ErMesg)
        Assert.Equal("Liquid Concentr.", Props(1, 10, 9.9).ErMesg)
        Assert.Equal("Liquid Concentr.", Props(2, 10, 60.1).ErMesg)
        Assert.Equal("FREEZING", Props(1, -15, 30).ErMesg)               ' 30 % freezes at -14.6 °C
        Assert.Equal("", Props(1, -14, 30).ErMesg)
    End Sub

    <Fact>
    Public Sub FluidList()
        Dim A As AriType.Aridata
        Dim names As New List(Of String)
        A.I = 0
        Do
            Calc3.FillData(A)
            If A.I = 0 Then Exit Do
            names.Add(A.ErMesg)
        Loop
        Assert.Equal(21, names.Count)
        Assert.StartsWith("Ethylene glycol", names(0))
        Assert.EndsWith("10% - 60%", names(0))
        Assert.StartsWith("Propylene glycol", names(1))
        Assert.StartsWith("(no data)", names(4))
        Assert.StartsWith("Air", names(20))
        Assert.EndsWith("-40°C / 160°C", names(20))
        A.I = 2 : Calc3.GiveFluidNam(A)
        Assert.StartsWith("Propylene glycol", A.ErMesg)
    End Sub
End Class
