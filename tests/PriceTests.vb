Imports Xunit

''' <summary>
''' Prices: the demo registration's price table DLL_DEMO.TAB read by publicPrezzi.LetturaCod,
''' the copper, new copper and steel/stainless price routines and surface protection. The
''' registration normally comes from the licence file, so each test sets it on its own record.
''' </summary>
Public Class PriceTests

    Public Delegate Sub Stage(ByRef B As AriType.Aridata)

    Private Shared Function Priced(d As Types.CoilInputData, price As Stage, Optional protection As Integer = 0) As AriType.Aridata
        Dim B = Coil.Fill(d)
        B.REGISTRATION.Cliente = "DLL_DEMO"
        Coil.Calculate(B)
        Assert.Equal("", B.ErMesg.Trim)
        publicPrezzi.InDataProtection = protection
        If price IsNot Nothing Then price(B)
        Return B
    End Function

    Private Shared Function Rows(n As Integer, Optional d As Types.CoilInputData? = Nothing) As Types.CoilInputData
        Dim c = If(d, Coil.WaterCooling())
        c.NRIn = n
        Return c
    End Function

    Private Shared Sub GrowsWithRows(price As Stage, Optional d As Types.CoilInputData? = Nothing)
        Dim two = Priced(Rows(2, d), price).Prezzo
        Dim four = Priced(Rows(4, d), price).Prezzo
        Dim six = Priced(Rows(6, d), price).Prezzo
        Assert.True(two > 0)
        Assert.True(four > two And six > four)
    End Sub

    <Fact>
    Public Sub CopperTubeCoil()
        GrowsWithRows(AddressOf PrezziBattCu.PrezzoBattCu)
    End Sub

    <Fact>
    Public Sub CopperTubeCoilNewPrices()
        GrowsWithRows(AddressOf PrezziBattCuNew.PrezzoBattCuNew)
    End Sub

    <Fact>
    Public Sub StainlessTubeCoil()
        Dim d = Coil.WaterCooling() : d.TubeMaterial = 4
        GrowsWithRows(AddressOf PrezziBattInox.PrezzoBattInoxFe, d)
        ' A bigger face costs more too.
        Dim small = Priced(d, AddressOf PrezziBattInox.PrezzoBattInoxFe).Prezzo
        d.LAIn = 2000
        Assert.True(Priced(d, AddressOf PrezziBattInox.PrezzoBattInoxFe).Prezzo > small)
    End Sub

    <Fact>
    Public Sub SurfaceProtection()
        Dim plain = Priced(Coil.WaterCooling(), AddressOf PrezziBattCu.PrezzoBattCu).Prezzo
        Dim B = Priced(Coil.WaterCooling(), AddressOf PrezziBattCu.PrezzoBattCu, 1)
        Assert.True(publicPrezzi.ExtraProtection > 0)
        Assert.True(B.Prezzo > plain)

        ' Refusals: Aluver fins (093), too many rows for the geometry (094 P40-16, 095 P60-16, 096 P30-16).
        Dim d = Coil.WaterCooling() : d.FinMaterial = 4
        B = Priced(d, AddressOf ProtezioneSuperfic.Protezioni, 1)
        Assert.Equal("093", B.ErCode)
        For Each c In {New With {.Geo = 3, .Rows = 9, .Code = "094"}, New With {.Geo = 1, .Rows = 10, .Code = "095"},
                       New With {.Geo = 2, .Rows = 10, .Code = "096"}}
            d = Coil.WaterCooling() : d.FixedCoilGeom = c.Geo
            B = Priced(d, Nothing, 2)
            B.NR = c.Rows
            ProtezioneSuperfic.Protezioni(B)
            Assert.Equal(c.Code, B.ErCode)
            Assert.Equal(0.0F, publicPrezzi.ExtraProtection)
        Next
    End Sub
End Class
