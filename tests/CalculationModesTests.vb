Imports Xunit

''' <summary>
''' Calculation modes: standard, tested with the SCARTO tolerance and EUROVENT, for a water
''' and a refrigerant coil of geometry 1; the labels TreSTc reports for them; overall against
''' finned dimensions; the water coil on geometries 2-4.
''' </summary>
Public Class CalculationModesTests

    Private Shared Function Rated(d As Types.CoilInputData, calcType As Integer, Optional scarto As Single = 0) As AriType.Aridata
        d.CalcType = calcType : d.SCARTO = scarto
        Dim B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("", B.ErMesg.Trim)
        Return B
    End Function

    Private Shared Function R410AEvaporator() As Types.CoilInputData
        Dim d = Coil.WaterCooling() : d.FunctionType = 4 : d.FluidNumber = 5 : d.TEIn = 5 : d.DWIn = 0
        Return d
    End Function

    <Fact>
    Public Sub TestedAndEuroventAgreeWithStandard()
        For Each d In {Coil.WaterCooling(), R410AEvaporator()}
            Dim standard = Rated(d, 0)
            Dim tested = Rated(d, 1).ReqPowerKcalh
            Dim eurovent = Rated(d, 2)
            Assert.InRange(tested, standard.ReqPowerKcalh * 0.8, standard.ReqPowerKcalh * 1.25)
            ' EUROVENT uses its own correlations, the standard mode wgeom.dat's figures.
            Assert.InRange(eurovent.ReqPowerKcalh, standard.ReqPowerKcalh * 0.8, standard.ReqPowerKcalh * 1.25)
            Assert.InRange(eurovent.DPAmmH2O, standard.DPAmmH2O * 0.7, standard.DPAmmH2O * 1.4)
            Assert.Equal("-5", eurovent.Dati.TOLER)                    ' EUROVENT geometry 1: tolerance -5 %, FC 1.1
            Assert.Equal("1.1", eurovent.Dati.FC)
            ' The tested mode takes its tolerance from SCARTO: a negative one lowers the capacity.
            Assert.True(Rated(d, 1, -10).ReqPowerKcalh < tested)
        Next
    End Sub

    <Fact>
    Public Sub LabelsReportedByTreSTc()
        For Each c In {New With {.Coil = Coil.WaterCooling(), .Type = 0, .Label = "Standard"},
                       New With {.Coil = Coil.WaterCooling(), .Type = 1, .Label = "Tested"},
                       New With {.Coil = Coil.WaterCooling(), .Type = 2, .Label = "EUROVENT Cert."},
                       New With {.Coil = R410AEvaporator(), .Type = 2, .Label = "EUROVENT without certification"}}
            Dim d = c.Coil : d.CalcType = c.Type : d.SCARTO = -5
            Dim inData As Object = d
            Dim outData As Object = New Types.CoilOutputData()
            MainClass3S.SubClass1.TreSTc(inData, outData)
            Dim o As Types.CoilOutputData = outData
            Assert.Equal(c.Label, o.TipoCalc.Trim)
            Assert.Equal("163", o.ERCode)                               ' the licence error wins over notice 089
        Next
    End Sub

    <Fact>
    Public Sub WaterCoilOnTheOtherGeometries()
        Dim p60 = Rated(Coil.WaterCooling(), 0)
        For Each g In {New With {.Fixed = 2, .Passo = "P30-16"}, New With {.Fixed = 3, .Passo = "P40-16"},
                       New With {.Fixed = 4, .Passo = "P30-12"}}
            Dim d = Coil.WaterCooling() : d.FixedCoilGeom = g.Fixed
            Dim B = Rated(d, 0)
            Assert.Equal(g.Passo, B.PASSO.Trim)
            ' A tube pitch of 30 or 40 mm puts more tubes and fin surface on the same face and rows
            ' than P60-16's 60 mm: more heat and more air pressure drop.
            Assert.True(B.ReqPowerKcalh > p60.ReqPowerKcalh And B.DPAmmH2O > p60.DPAmmH2O)
            Assert.InRange(B.T2Reqrd, 7, 27)                             ' between the water inlet and the air inlet
            Assert.InRange(B.QW * 5, B.ReqPowerKcalh * 0.98, B.ReqPowerKcalh * 1.02)   ' water side: l/h x 5 K
            Assert.InRange(B.DPWmH2O * 9.81, 5, 60)                      ' kPa, within DWIn 50 kPa + 20 %
        Next
    End Sub

    <Fact>
    Public Sub OverallDimensionsHoldTheFrame()
        Dim d = Coil.WaterCooling() : d.UpperBorder = 50 : d.LowerBorder = 50
        Dim finned = Rated(d, 0)
        d.Overall = 1
        Dim overall = Rated(d, 0)
        ' Finned: 1000 x 600 is the finned face. Overall: 1000 x 600 is the outside of the coil.
        Assert.Equal(600, CInt(finned.EffectiveFaceHi))
        Assert.True(finned.CoilFTB > 600)
        Assert.True(overall.CoilFTA <= 1000 And overall.CoilFTB <= 600)
        Assert.True(overall.FaceM2 < finned.FaceM2 And overall.ReqPowerKcalh < finned.ReqPowerKcalh)
    End Sub
End Class
