Imports Xunit

''' <summary>
''' Air properties (AirUt2 in atm and kcal/kg, AirUtl in hPa and kcal/kg) against the ASHRAE
''' Handbook Fundamentals (2017) psychrometric values at sea level.
''' </summary>
Public Class AirPropertiesTests

    Private Shared Sub Near(expected As Double, actual As Double, relTol As Double)
        Assert.InRange(actual, expected - Math.Abs(expected) * relTol, expected + Math.Abs(expected) * relTol)
    End Sub

    <Fact>
    Public Sub SaturationPressureOfWater()
        ' ASHRAE: 3.5694 kPa at 27 °C, 2.3392 kPa at 20 °C, 0.8726 kPa at 5 °C (101.325 kPa = 1 atm).
        Near(3.5694 / 101.325, AirUt2.VapPress(27), 0.005)
        Near(23.392, AirUtl.ARISatVaporPress(20), 0.005)
        Near(0.8726 / 101.325, AirUt2.VapPress(5), 0.005)
    End Sub

    <Fact>
    Public Sub HumidityRatioEnthalpyAndBack()
        ' 27 °C, 50 %: W = 0.01115 kg/kg, h = 55.6 kJ/kg = 13.28 kcal/kg.
        Dim W As Single = AirUt2.AbsHumid(27, 50, 1)
        Near(0.01115, W, 0.01)
        Near(55.6 / 4.1868, AirUt2.AirEnthal(27, W), 0.01)
        Near(55.6 / 4.1868, AirUtl.ARIEnthalpy(27, W), 0.01)
        Near(55.6 / 4.1868, AirUt2.Enthalpy(27, 0.5, 1), 0.01)
        Near(W, AirUt2.AbsHumid2(27, AirUt2.AirEnthal(27, W)), 0.001)
        Near(50, AirUt2.RelUmid(27, W, 1), 0.01)
        Near(50, AirUtl.ARIRelHum(27, W, 1013.25), 0.01)
    End Sub

    <Fact>
    Public Sub WetBulbAndSaturation()
        ' 27 °C, 50 %: thermodynamic wet bulb 19.5 °C; W from 27 °C dry / 19.5 °C wet bulb 0.01115.
        Dim W As Single = AirUt2.AbsHumid(27, 50, 1)
        Near(19.5, AirUt2.WetBulb(AirUt2.AirEnthal(27, W), 27, W, 1), 0.02)
        Near(0.01115, AirUt2.AbsHumid1(27, 19.5, 1), 0.02)
        Near(0.01115, AirUtl.ARIAbsUmidity(27, 19.5, 1013.25), 0.02)
        ' Saturated air at 25 °C: h = 76.4 kJ/kg; the saturation temperature of that enthalpy is 25 °C.
        Near(76.4 / 4.1868, AirUt2.Enthalpy(25, 1, 1), 0.01)
        Near(25, AirUt2.SaturTemp(76.4 / 4.1868, 1), 0.01)
    End Sub
End Class
