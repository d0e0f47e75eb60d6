''' <summary>
''' Rates a water cooling coil through the library's entry, as a calling program does.
''' Run it with its build output folder as the current directory, where the data files are.
''' </summary>
Module Program
    Sub Main()
        Dim coilIn As New Types.CoilInputData With {
            .FunctionType = 1, .T1 = 27, .UR1 = 50, .TEIn = 7, .TUIn = 12, .AQIn = 1.39,
            .FixedCoilGeom = 1, .TubeMaterial = 1, .FinMaterial = 1, .FixedFinSpacing = 2.5,
            .LAIn = 1000, .HBIn = 600, .NRIn = 4, .SafetyF = 1, .DWIn = 50}
        Dim inData As Object = coilIn
        Dim outData As Object = New Types.CoilOutputData()
        MainClass3S.SubClass1.TreSTc(inData, outData)
        Dim r As Types.CoilOutputData = outData
        Console.WriteLine("ERCode    " & r.ERCode & "  " & r.ER)
        Console.WriteLine("COILMODEL " & r.COILMODEL)
        Console.WriteLine("Price     " & r.Price)
        Console.WriteLine("QW        " & r.QW)
        Console.WriteLine("T2        " & r.T2)
        Console.WriteLine("U2        " & r.U2)
        Console.WriteLine("DA        " & r.DA)
        Console.WriteLine("DW        " & r.DW)
        Console.WriteLine("NR        " & r.NR)
        Console.WriteLine("NC        " & r.NC)
    End Sub
End Module
