Imports Xunit

''' <summary>
''' Helpers a caller may use: fin and tube thickness lists of FinsC and the unit
''' conversion of the input record, AirUt3.UnitConver.
''' </summary>
Public Class HelperCallsTests

    Private Shared Function FinRecord(passo As String, fin As Integer, pitch As Single) As AriType.Aridata
        Dim F As AriType.Aridata
        AirUtl.GetTubFinCodes(F)
        ReDim F.AvailFin.Thickn(5) : ReDim F.AvailFin.CollarType(5) : ReDim F.AvailTub.Thickn(5)
        F.PASSO = passo : F.FinCod.MATER = fin : F.FinMat = fin : F.FinCod.Pitch = pitch : F.TubMat = 1
        F.REGISTRATION.User = ""
        Return F
    End Function

    Private Shared Function Thicknesses(F As AriType.Aridata) As String
        FinsC.GiveAllFinThick(F)
        Return String.Join(" ", Enumerable.Range(1, F.AvailFin.NumOf).Select(Function(k) F.AvailFin.Thickn(k).ToString("0.00")))
    End Function

    <Fact>
    Public Sub FinAndTubeThicknesses()
        ' Aluminium on P60-16: 0.12 and 0.23 mm up to 4 mm spacing, only 0.23 above.
        Assert.Equal("0.12 0.23", Thicknesses(FinRecord("P60-16", 1, 2.5)))
        Assert.Equal("0.23", Thicknesses(FinRecord("P60-16", 1, 5)))
        Assert.Equal("0.10 0.12", Thicknesses(FinRecord("P30-16", 2, 2.5)))
        Assert.Equal("", Thicknesses(FinRecord("P30-16", 1, 5)))          ' P30-16 stops at 4 mm

        Dim F = FinRecord("P60-16", 1, 5)
        FinsC.StdFinThik(F)
        Assert.Equal(0.18F, F.FinCod.StdThickn)                          ' thinnest that fits 5 mm
        Assert.Equal(-1, CInt(FinsC.AvailFinMat(F)))
        FinsC.MaxFinPitch(F)                                             ' on the 0.18 that AvailFinMat restores
        Assert.Equal(5.0F, F.FinCod.MaxPitchSTD)
        F.PASSO = "P99-99" : FinsC.MaxFinPitch(F)
        Assert.Equal(-1.0F, F.FinCod.MaxPitchSTD)                        ' unknown geometry

        F.TubMat = 1 : F.Geometria = 3 : FinsC.GiveAllTubThick(F)
        Assert.Equal(2, F.AvailTub.NumOf)
        Assert.Equal(0.35F, F.AvailTub.Thickn(1))
        F.TubMat = 5 : F.Geometria = 1 : FinsC.GiveAllTubThick(F)
        Assert.Equal(1, F.AvailTub.NumOf)
        Assert.Equal(1.5F, F.AvailTub.Thickn(1))
    End Sub

    <Fact>
    Public Sub UnitConversionOfTheInputRecord()
        Dim U = Coil.Fill(Coil.WaterCooling())
        ' From technical units (2: m3/h, kcal/h, m H2O, kg/cm2) to SI (1: m3/s, kW, kPa, bar).
        U.Dati.UNIT = "2" : U.UNIT = 1
        U.Dati.m3h = "5004" : U.Dati.KCALH = "8600" : U.Dati.DpwMax = "5.0" : U.Dati.PressVapore = "1.0"
        AirUt3.UnitConver(U)
        Assert.Equal(1.39, Val(U.Dati.m3h), 3)
        Assert.Equal(10.0, Val(U.Dati.KCALH), 3)
        Assert.Equal(49.0, Val(U.Dati.DpwMax), 3)
        Assert.Equal(0.98, Val(U.Dati.PressVapore), 3)
        Assert.Equal("1", U.Dati.UNIT)
        ' And back.
        U.UNIT = 2
        AirUt3.UnitConver(U)
        Assert.Equal(5004.0, Val(U.Dati.m3h), 3)
        Assert.Equal(8600.0, Val(U.Dati.KCALH), 3)
        ' SI2 (3) keeps the air flow per hour and converts the rest.
        U.UNIT = 3
        AirUt3.UnitConver(U)
        Assert.Equal(5004.0, Val(U.Dati.m3h), 3)
        Assert.Equal(10.0, Val(U.Dati.KCALH), 3)
    End Sub
End Class
