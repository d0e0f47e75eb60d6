Imports Xunit

''' <summary>
''' Input checks of TreSTc and the licence check: without the registration file
''' every call returns ERCode 163, whatever the input, and never throws.
''' </summary>
Public Class InputChecksTests

    Private Shared Function Run(d As Types.CoilInputData) As Types.CoilOutputData
        Dim inData As Object = d
        Dim outData As Object = New Types.CoilOutputData()
        MainClass3S.SubClass1.TreSTc(inData, outData)
        Return CType(outData, Types.CoilOutputData)
    End Function

    <Fact>
    Public Sub RejectedInputsReturnTheLicenceError()
        Dim bad As New List(Of Types.CoilInputData)
        Dim d = Coil.WaterCooling() : d.FunctionType = 7 : bad.Add(d)           ' fluid 066
        d = Coil.WaterCooling() : d.TubeMaterial = 9 : bad.Add(d)               ' tube material 073
        d = Coil.WaterCooling() : d.FunctionType = 4 : d.FluidNumber = 11 : bad.Add(d) ' refrigerant 025
        d = Coil.WaterCooling() : d.FixedFinSpacing = 3.5 : bad.Add(d)           ' fin spacing 001
        d = Coil.WaterCooling() : d.UpperBorder = 10 : bad.Add(d)                ' frame border 082
        For Each coilIn In bad
            Dim o = Run(coilIn)
            Assert.Equal("163", o.ERCode)
            Assert.Equal("CONFIGURATION FILE NOT FOUND", o.ER)
            Assert.Equal(0.0F, o.Price)
        Next
    End Sub

    <Fact>
    Public Sub ValidCoilEndsInTheLicenceErrorWithZeroedResults()
        Dim o = Run(Coil.WaterCooling())
        Assert.Equal("163", o.ERCode)
        Assert.Equal(0.0F, o.QW)
        Assert.Equal(0.0F, o.P)
    End Sub
End Class
