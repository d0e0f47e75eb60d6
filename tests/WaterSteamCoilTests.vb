Imports Xunit

''' <summary>
''' Water and steam coils through the calculation stages behind the licence
''' check, and the fin-geometry lookup in wgeom.dat (Calc4.DATIFIX) that every calculation makes.
''' </summary>
Public Class WaterSteamCoilTests

    ' Air-side heat in kcal/h from the inlet and outlet air states.
    Private Shared Function AirSideKcalh(B As AriType.Aridata) As Double
        Dim x1 = AirUt2.AbsHumid(B.T1, B.UmidRel1, 1), x2 = AirUt2.AbsHumid(B.T2Reqrd, B.UR2R, 1)
        Return B.DryKGH * Math.Abs(AirUt2.AirEnthal(B.T1, x1) - AirUt2.AirEnthal(B.T2Reqrd, x2))
    End Function

    <Fact>
    Public Sub WaterCoolingCoil()
        Dim B = Coil.Fill(Coil.WaterCooling())
        Coil.Calculate(B)
        Assert.Equal("", B.ErMesg.Trim)
        Dim kW = B.ReqPowerKcalh / 860
        Assert.InRange(kW, 12, 25)                                   ' 1.39 m3/s, 4 rows, 27 °C / 50 % to 7/12 °C water
        Assert.InRange(B.T2Reqrd, 15, 22)
        Assert.True(B.UR2R > 50)                                     ' cooled and dehumidified air leaves wetter
        Assert.True(B.CondAcqua > 0)
        Assert.InRange(B.QW * 5, B.ReqPowerKcalh * 0.98, B.ReqPowerKcalh * 1.02)   ' water side: l/h x 5 K
        Assert.InRange(AirSideKcalh(B), B.ReqPowerKcalh * 0.95, B.ReqPowerKcalh * 1.05)
        Assert.InRange(B.DPAmmH2O * 9.81, 30, 150)                   ' Pa
        Assert.InRange(B.DPWmH2O * 9.81, 5, 60)                      ' kPa, within DWIn 50 kPa + 20 %
        ' Sizing for 60 kW, more than this air can give down to 7 °C water, runs out of rows.
        Dim d = Coil.WaterCooling() : d.NRIn = 0 : d.PotRIn = 60
        B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("051", B.ErCode)
        ' 150 circuits on 8 rows of 40 tubes: more than the largest header (140 circuits) takes.
        d = Coil.WaterCooling() : d.HBIn = 2400 : d.NRIn = 8 : d.NCIn = 150 : d.AQIn = 2
        B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("072", B.ErCode)
    End Sub

    <Fact>
    Public Sub WaterHeatingCoil()
        Dim d = Coil.WaterCooling() : d.T1 = 10 : d.TEIn = 80 : d.TUIn = 60
        Dim B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("", B.ErMesg.Trim)
        Assert.True(B.T2Reqrd > 25 And B.T2Reqrd < 60)
        Assert.Equal(1.0F, B.RC)                                     ' sensible only
        Assert.InRange(B.QW * 20, B.ReqPowerKcalh * 0.98, B.ReqPowerKcalh * 1.02)
        Assert.InRange(AirSideKcalh(B), B.ReqPowerKcalh * 0.95, B.ReqPowerKcalh * 1.05)
        ' Sizing for 120 kW, air leaving within 0.3 K of the 80 °C water, needs more than 40 rows.
        d.NRIn = 0 : d.PotRIn = 120
        B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("051", B.ErCode)
    End Sub

    <Fact>
    Public Sub SteamCoil()
        Dim d = Coil.WaterCooling() : d.FunctionType = 3 : d.T1 = 10 : d.TEIn = 0 : d.TUIn = 0
        d.PressVapSat = 1 : d.TubeMaterial = 3 : d.PosizVap = 6 : d.NRIn = 2
        Dim B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("", B.ErMesg.Trim)
        Assert.Equal("STEAM", Trim(B.RefrigNam))
        Assert.InRange(B.TE, 119.5, 121)                            ' 1 bar gauge saturates at 120.2 °C
        Assert.True(B.T2Reqrd > B.T1 And B.T2Reqrd < B.TE)
        ' Condensing steam: about 2100 kJ/kg (500 kcal/kg) per kg/h of condensate.
        Assert.InRange(B.ReqPowerKcalh / B.QW, 450, 560)
        Assert.InRange(AirSideKcalh(B), B.ReqPowerKcalh * 0.95, B.ReqPowerKcalh * 1.05)
        ' Vertical, four rows: steam headers are sized for three rows at most, so no dimension is given.
        d.PosizVap = 1 : d.NRIn = 4 : d.NCIn = 14
        B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("", B.InletConnection.Trim)
        Assert.Equal(0.0F, B.Volint)
    End Sub

    <Fact>
    Public Sub FinGeometryLookup()
        Dim B = Coil.Fill(Coil.WaterCooling())
        B.PASSO = "P60-16" : B.FinMatNam = "Al" : B.PA = 2.5
        Assert.Equal(0, CInt(Calc4.DATIFIX(B)))                      ' exact spacing row
        Assert.Equal(60.0F, B.TubePitch)
        Dim hfa = B.HFA
        Assert.True(hfa > 0 And B.HFB > 0 And B.DpaBaseCost > 0)
        B.PA = 3 : Calc4.DATIFIX(B)
        Assert.True(B.HFA < hfa)                                    ' wider spacing, less fin surface per m2 face
        B.FinMatNam = "AlMg2.5" : B.PA = 2.5 : Calc4.DATIFIX(B)
        Assert.Equal(hfa, B.HFA)                                    ' looked up as Al
        B.FinMatNam = "Fe"
        Assert.Equal(-1, CInt(Calc4.DATIFIX(B)))                     ' P60-16 has no steel fins
        B.FinMatNam = "Al" : B.PASSO = "P60-21"
        Assert.Equal(-1, CInt(Calc4.DATIFIX(B)))

        ' Through the stages the missing geometry is reported as "coil type".
        Dim d = Coil.WaterCooling() : d.FinMaterial = 5
        B = Coil.Fill(d)
        Coil.Calculate(B)
        Assert.Equal("coil type", B.ErMesg.Trim)

        ' A range row (negative SpacF, then SpacI and SpacMax) scales HFA and DpaBaseCost by -SpacF / PA.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "wgeom-range")
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "wgeom.dat"),
            "P60-16, Al, *" & vbCrLf & "16.5, 15.7, 60, 0, 0.66, 1.6, 1" & vbCrLf &
            "1.6, 500, 0.5, 0.5" & vbCrLf & "-3, 2, 4, 300, 0.55, 0.3" & vbCrLf & "-1" & vbCrLf & "fine" & vbCrLf)
        Dim home = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = dir
            B.PASSO = "P60-16" : B.FinMatNam = "Al" : B.PA = 2.5
            Assert.Equal(0, CInt(Calc4.DATIFIX(B)))
            Assert.Equal(360.0F, B.HFA, 3)
            Assert.Equal(0.55F, B.HFB)
            Assert.Equal(0.36F, B.DpaBaseCost, 5)
            B.PA = 5
            Assert.Equal(-1, CInt(Calc4.DATIFIX(B)))                 ' outside 2-4
        Finally
            Environment.CurrentDirectory = home
            FileClose(99)
        End Try
    End Sub
End Class
