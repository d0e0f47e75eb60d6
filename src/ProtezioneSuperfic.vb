' Prices an optional protective surface treatment for a finned coil and checks that the treatment
' suits the coil. One shared routine reads the treatment choice from InDataProtection and the fin
' material, geometry, rows, tubes, fin spacing and four temperatures from ARI, then writes the
' price to the shared ExtraProtection. Checks run in a fixed order: the no-treatment exits, fin
' material, row limits per geometry, then the temperature window, and only after all of them is
' the price computed. Each failure sets ErrPrezzo to "Si", and all but the final fallback also set
' an error code and message on ARI.
Imports System.Math
Public Class ProtezioneSuperfic
    ''' <summary>
    ''' ARI is passed ByRef, so the ErCode and ErMesg written here reach the caller's variable. The
    ''' results go to shared fields, ExtraProtection, CoeffTratSuperficiale and TraspVernEuroCad,
    ''' instead of a return value. On early exits the last two keep whatever values they held before
    ''' the call.
    ''' </summary>
    Public Shared Sub Protezioni(ByRef ARI As AriType.Aridata)
        ' Locals start at 0 in Visual Basic. Only treatment 3 sets y and only the other priced
        ' treatments set z, so a branch that skips either one sees 0.
        Dim x As Single
        Dim y As Single
        Dim z As Single
        ' Fin material 0 and treatment 0 both end with a zero price and no error. These checks
        ' come first, so no later check can flag an untreated coil.
        If ARI.FinCod.MATER = 0 Then
            ExtraProtection = 0
            Exit Sub
        End If
        If InDataProtection = 0 Then
            ExtraProtection = 0
            Exit Sub
        End If
        ' Only fin materials 1, 2 and 5 get past this check. Treatments 1 and 2 have price tables
        ' for materials 1 and 2 only, so material 5 ends there with error 103 or 104, and only
        ' treatments 3 and 4 price it.
        If ARI.FinCod.MATER = 3 Or ARI.FinCod.MATER = 4 Or ARI.FinCod.MATER > 5 Then
            ' Nothing in this routine ever resets ErrPrezzo.
            ErrPrezzo = "Si"
            ARI.ErCode = "093"
            ARI.ErMesg = "Protective surface treatment not possible with fins in CuSn or Aluver or Fe or Aisi"
            ExtraProtection = 0
            Exit Sub
        End If
        ' Row limits for treatments 1 and 2 depend on the geometry code: at most 8 rows for 10, 9
        ' for 1 and 2, and 10 for 3. Any other geometry code skips the check.
        If InDataProtection = 1 Or InDataProtection = 2 Then
            If ARI.Geometria = 10 Then
                If ARI.NR > 8 Then
                    ErrPrezzo = "Si"
                    ARI.ErCode = "094"
                    ARI.ErMesg = "Surface  protective  treatment  Thermoguard  or  BlyGold not possible with the number of rows >  8  for P40-16 geometry"
                    ExtraProtection = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 1 Then
                If ARI.NR > 9 Then
                    ErrPrezzo = "Si"
                    ARI.ErCode = "095"
                    ARI.ErMesg = "Surface  protective  treatment  Thermoguard  or  BlyGold not possible with the number of rows >  9  for P60-16 geometry"
                    ExtraProtection = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 2 Then
                If ARI.NR > 9 Then
                    ErrPrezzo = "Si"
                    ARI.ErCode = "096"
                    ARI.ErMesg = "Surface  protective  treatment  Thermoguard  or  BlyGold not possible with the number of rows >  9  for P30-16 geometry"
                    ExtraProtection = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 3 Then
                If ARI.NR > 10 Then
                    ErrPrezzo = "Si"
                    ARI.ErCode = "097"
                    ARI.ErMesg = "Surface  protective  treatment  Thermoguard  or  BlyGold not possible with the number of rows >  10  for P30-16 geometry"
                    ExtraProtection = 0
                    Exit Sub
                End If
            End If
        End If
        ' Treatment 3 allows at most 10 rows on each of the four known geometries, and all four
        ' branches give error 098. Other geometry codes are not checked.
        If InDataProtection = 3 Then
            If ARI.Geometria = 10 Then
                If ARI.NR > 10 Then
                    ErrPrezzo = "Si"
                    ARI.ErCode = "098"
                    ARI.ErMesg = "Surface  protective  treatment ENERGY GUARD DCC ALLUMINIUM not possible with the number of rows >  10  "
                    ExtraProtection = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 1 Then
                If ARI.NR > 10 Then
                    ErrPrezzo = "Si"
                    ARI.ErCode = "098"
                    ARI.ErMesg = "Surface  protective  treatment ENERGY GUARD DCC ALLUMINIUM not possible with the number of rows >  10  "
                    ExtraProtection = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 2 Then
                If ARI.NR > 10 Then
                    ErrPrezzo = "Si"
                    ARI.ErCode = "098"
                    ARI.ErMesg = "Surface  protective  treatment ENERGY GUARD DCC ALLUMINIUM not possible with the number of rows >  10  "
                    ExtraProtection = 0
                    Exit Sub
                End If
            ElseIf ARI.Geometria = 3 Then
                If ARI.NR > 10 Then
                    ErrPrezzo = "Si"
                    ARI.ErCode = "098"
                    ARI.ErMesg = "Surface  protective  treatment ENERGY GUARD DCC ALLUMINIUM not possible with the number of rows >  10  "
                    ExtraProtection = 0
                    Exit Sub
                End If
            End If
        End If
        ' T1, T2, TE and TU must each lie in the treatment's inclusive window: -20 to 150 for
        ' treatments 1 and 2, -50 to 180 for 3, and -70 to 205 for 4. Unlike the earlier checks,
        ' these exits leave ExtraProtection unchanged instead of zeroing it.
        If InDataProtection = 1 Then
            If ARI.T1 > 150 Or ARI.T2 > 150 Or ARI.TE > 150 Or ARI.TU > 150 Or _
              ARI.T1 < -20 Or ARI.T2 < -20 Or ARI.TE < -20 Or ARI.TU < -20 Then
                ErrPrezzo = "Si"
                ARI.ErCode = "099"
                ARI.ErMesg = "ATTENTION  treatment with THERMOGUARD Fin Guard Silver with operating temperature exceeds acceptable limits for THERMOGUARD Fin Guard Silver protection  "
                Exit Sub
            End If
        ElseIf InDataProtection = 2 Then
            If ARI.T1 > 150 Or ARI.T2 > 150 Or ARI.TE > 150 Or ARI.TU > 150 Or _
               ARI.T1 < -20 Or ARI.T2 < -20 Or ARI.TE < -20 Or ARI.TU < -20 Then
                ErrPrezzo = "Si"
                ARI.ErCode = "100"
                ARI.ErMesg = "ATTENTION  treatment with BLYGOLD PoluAL XT with operating temperature exceeds acceptable limits for BLYGOLD PoluAL XT protection  "
                Exit Sub
            End If
        ElseIf InDataProtection = 3 Then
            If ARI.T1 > 180 Or ARI.T2 > 180 Or ARI.TE > 180 Or ARI.TU > 180 Or _
               ARI.T1 < -50 Or ARI.T2 < -50 Or ARI.TE < -50 Or ARI.TU < -50 Then
                ErrPrezzo = "Si"
                ARI.ErCode = "101"
                ARI.ErMesg = "ATTENTION  treatment with ENERGY GUARD DCC ALLUMINIUM with operating temperature exceeds acceptable limits for ENERGY GUARD DCC ALLUMINIUM protection  "
                Exit Sub
            End If
        ElseIf InDataProtection = 4 Then
            If ARI.T1 > 205 Or ARI.T2 > 205 Or ARI.TE > 205 Or ARI.TU > 205 Or _
               ARI.T1 < -70 Or ARI.T2 < -70 Or ARI.TE < -70 Or ARI.TU < -70 Then
                ErrPrezzo = "Si"
                ARI.ErCode = "102"
                ARI.ErMesg = "ATTENTION  treatment with ERESITE with operating temperature exceeds acceptable limits for ERESITE protection  "
                Exit Sub
            End If
        End If
        If InDataProtection = 1 Then
            ' Treatments 1, 2 and 4 take TrasportoDonelli and treatment 3 takes TrasportoSpavi.
            ' The value is set even when the price later fails.
            TraspVernEuroCad = TrasportoDonelli
            ' x is NT times the tube pitch, times NR times the row pitch (both divided by 1000),
            ' times IA/PA, times 2. z is NR times the row pitch. Example, geometry 1 with NT=20,
            ' NR=4, IA=1000, PA=2.5: x = 1.2 × 0.12 × 400 × 2 = 115.2 and z = 120.
            If ARI.Geometria = 1 Then
                ' P60-16
                x = ARI.NT * 60 / 1000 * (ARI.NR * 30) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 30
            ElseIf ARI.Geometria = 2 Then
                'P30-16-R
                x = ARI.NT * 30 / 1000 * (ARI.NR * 30) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 30
            ElseIf ARI.Geometria = 3 Then
                ' P30-16
                x = ARI.NT * 30 / 1000 * (ARI.NR * 26) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 26
            ElseIf ARI.Geometria = 10 Then
                ' P40-16
                x = ARI.NT * 40 / 1000 * (ARI.NR * 34.64) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 34.64
            Else
                ' An unknown geometry leaves x and z at 0. That is priced, not rejected: the base
                ' is 50, times the spacing factor, times 1.05 for depth. For example, PA 2 gives
                ' 52.5.
                x = 0
            End If
            ' The reset is needed because neither table below runs for fin materials other than 1
            ' and 2.
            ExtraProtection = 0
            ' The base price is piecewise linear in x, with bands breaking at 100 and 1000 and a
            ' price of 0 above 200000. Each band starts close to where the previous one ends: 50 +
            ' 100 × 1.579 = 207.9 against 207.92. Example, x = 115.2: 207.92 + 15.2 × 1.798 =
            ' 235.25.
            If ARI.FinCod.MATER = 1 Then
                'RAME
                If x <= 100 Then
                    ExtraProtection = 50 + x * 1.579
                ElseIf x > 100 And x <= 1000 Then
                    ExtraProtection = 207.92 + (x - 100) * 1.798
                ElseIf x > 1000 And x <= 200000 Then
                    ExtraProtection = 1825.76 + (x - 1000) * 1.757
                ElseIf x > 200000 Then
                    ExtraProtection = 0
                End If
                ' The fin-spacing factor grows by 5% per PA band up to 10, and any PA above 10
                ' zeroes the price.
                If ARI.PA <= 2.5 Then
                    ExtraProtection = ExtraProtection * 1
                ElseIf ARI.PA > 2.5 And ARI.PA <= 4 Then
                    ExtraProtection = ExtraProtection * 1.05
                ElseIf ARI.PA > 4 And ARI.PA <= 6 Then
                    ExtraProtection = ExtraProtection * 1.1
                ElseIf ARI.PA > 6 And ARI.PA <= 8 Then
                    ExtraProtection = ExtraProtection * 1.15
                ElseIf ARI.PA > 8 And ARI.PA <= 10 Then
                    ExtraProtection = ExtraProtection * 1.2
                ElseIf ARI.PA > 10 Then
                    ExtraProtection = 0
                End If
                ' The depth factor is 1.05 at or below 50 and 1 up to 100, then rises 4% per band
                ' up to 280, and deeper coils zero the price. In the example, z = 120 gives 235.25
                ' × 1.04 = 244.66.
                If z <= 50 Then
                    ExtraProtection = ExtraProtection * 1.05
                ElseIf z > 50 And z <= 100 Then
                    ExtraProtection = ExtraProtection * 1
                ElseIf z > 100 And z <= 150 Then
                    ExtraProtection = ExtraProtection * 1.04
                ElseIf z > 150 And z <= 200 Then
                    ExtraProtection = ExtraProtection * 1.08
                ElseIf z > 200 And z <= 280 Then
                    ExtraProtection = ExtraProtection * 1.12
                ElseIf z > 280 Then
                    ExtraProtection = 0
                End If
            ElseIf ARI.FinCod.MATER = 2 Then
                'ALLUMINIO PURO
                If x <= 100 Then
                    ' Same bands as material 1 with higher rates: 50 + 100 × 1.826 = 232.6 matches
                    ' the next band's start exactly. The spacing and depth factors below match
                    ' material 1.
                    ExtraProtection = 50 + x * 1.826
                ElseIf x > 100 And x <= 1000 Then
                    ExtraProtection = 232.6 + (x - 100) * 2.078
                ElseIf x > 1000 And x <= 200000 Then
                    ExtraProtection = 2103.22 + (x - 1000) * 2.031
                ElseIf x > 200000 Then
                    ExtraProtection = 0
                End If
                If ARI.PA <= 2.5 Then
                    ExtraProtection = ExtraProtection * 1
                ElseIf ARI.PA > 2.5 And ARI.PA <= 4 Then
                    ExtraProtection = ExtraProtection * 1.05
                ElseIf ARI.PA > 4 And ARI.PA <= 6 Then
                    ExtraProtection = ExtraProtection * 1.1
                ElseIf ARI.PA > 6 And ARI.PA <= 8 Then
                    ExtraProtection = ExtraProtection * 1.15
                ElseIf ARI.PA > 8 And ARI.PA <= 10 Then
                    ExtraProtection = ExtraProtection * 1.2
                ElseIf ARI.PA > 10 Then
                    ExtraProtection = 0
                End If
                If z <= 50 Then
                    ExtraProtection = ExtraProtection * 1.05
                ElseIf z > 50 And z <= 100 Then
                    ExtraProtection = ExtraProtection * 1
                ElseIf z > 100 And z <= 150 Then
                    ExtraProtection = ExtraProtection * 1.04
                ElseIf z > 150 And z <= 200 Then
                    ExtraProtection = ExtraProtection * 1.08
                ElseIf z > 200 And z <= 280 Then
                    ExtraProtection = ExtraProtection * 1.12
                ElseIf z > 280 Then
                    ExtraProtection = 0
                End If
            End If
            ' For non-negative x a valid price is at least 50 and every factor is at least 1. So 0
            ' here only comes from an out-of-range band or a fin material with no price.
            If ExtraProtection = 0 Then
                ErrPrezzo = "Si"
                ARI.ErCode = "103"
                ARI.ErMesg = "Surface treatment Thermo Guard Fin Guard Silver not possible per m2 surface or fin spacing outside limits "
            End If
            ' This is set even after error 103, because that check does not exit.
            CoeffTratSuperficiale = CoeffThermoguard
        ElseIf InDataProtection = 2 Then
            TraspVernEuroCad = TrasportoDonelli
            ' Treatment 2 repeats treatment 1's surface and factors, and only the base rates and
            ' the error code 104 differ.
            If ARI.Geometria = 1 Then
                ' P60-16
                x = ARI.NT * 60 / 1000 * (ARI.NR * 30) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 30
            ElseIf ARI.Geometria = 2 Then
                'P30-16-R
                x = ARI.NT * 30 / 1000 * (ARI.NR * 30) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 30
            ElseIf ARI.Geometria = 3 Then
                ' P30-16 
                x = ARI.NT * 30 / 1000 * (ARI.NR * 26) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 26
            ElseIf ARI.Geometria = 10 Then
                ' P40-16    
                x = ARI.NT * 40 / 1000 * (ARI.NR * 34.64) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 34.64
            Else
                x = 0
            End If
            ExtraProtection = 0
            If ARI.FinCod.MATER = 1 Then
                'RAME
                If x <= 100 Then
                    ' Example with x = 115.2 and material 1: 214.5 + 15.2 × 1.873 = 242.97. The
                    ' factor is 1 for PA 2.5 and 1.04 for z 120, giving 252.69.
                    ExtraProtection = 50 + x * 1.645
                ElseIf x > 100 And x <= 1000 Then
                    ExtraProtection = 214.5 + (x - 100) * 1.873
                ElseIf x > 1000 And x <= 200000 Then
                    ExtraProtection = 1899.75 + (x - 1000) * 1.83
                ElseIf x > 200000 Then
                    ExtraProtection = 0
                End If
                If ARI.PA <= 2.5 Then
                    ExtraProtection = ExtraProtection * 1
                ElseIf ARI.PA > 2.5 And ARI.PA <= 4 Then
                    ExtraProtection = ExtraProtection * 1.05
                ElseIf ARI.PA > 4 And ARI.PA <= 6 Then
                    ExtraProtection = ExtraProtection * 1.1
                ElseIf ARI.PA > 6 And ARI.PA <= 8 Then
                    ExtraProtection = ExtraProtection * 1.15
                ElseIf ARI.PA > 8 And ARI.PA <= 10 Then
                    ExtraProtection = ExtraProtection * 1.2
                ElseIf ARI.PA > 10 Then
                    ExtraProtection = 0
                End If
                If z <= 50 Then
                    ExtraProtection = ExtraProtection * 1.05
                ElseIf z > 50 And z <= 100 Then
                    ExtraProtection = ExtraProtection * 1
                ElseIf z > 100 And z <= 150 Then
                    ExtraProtection = ExtraProtection * 1.04
                ElseIf z > 150 And z <= 200 Then
                    ExtraProtection = ExtraProtection * 1.08
                ElseIf z > 200 And z <= 280 Then
                    ExtraProtection = ExtraProtection * 1.12
                ElseIf z > 280 Then
                    ExtraProtection = 0
                End If
            ElseIf ARI.FinCod.MATER = 2 Then
                'ALLUMINIO PURO
                If x <= 100 Then
                    ExtraProtection = 50 + x * 1.892
                ElseIf x > 100 And x <= 1000 Then
                    ExtraProtection = 239.18 + (x - 100) * 2.153
                ElseIf x > 1000 And x <= 200000 Then
                    ExtraProtection = 2177.21 + (x - 1000) * 2.105
                ElseIf x > 200000 Then
                    ExtraProtection = 0
                End If
                If ARI.PA <= 2.5 Then
                    ExtraProtection = ExtraProtection * 1
                ElseIf ARI.PA > 2.5 And ARI.PA <= 4 Then
                    ExtraProtection = ExtraProtection * 1.05
                ElseIf ARI.PA > 4 And ARI.PA <= 6 Then
                    ExtraProtection = ExtraProtection * 1.1
                ElseIf ARI.PA > 6 And ARI.PA <= 8 Then
                    ExtraProtection = ExtraProtection * 1.15
                ElseIf ARI.PA > 8 And ARI.PA <= 10 Then
                    ExtraProtection = ExtraProtection * 1.2
                ElseIf ARI.PA > 10 Then
                    ExtraProtection = 0
                End If
                If z <= 50 Then
                    ExtraProtection = ExtraProtection * 1.05
                ElseIf z > 50 And z <= 100 Then
                    ExtraProtection = ExtraProtection * 1
                ElseIf z > 100 And z <= 150 Then
                    ExtraProtection = ExtraProtection * 1.04
                ElseIf z > 150 And z <= 200 Then
                    ExtraProtection = ExtraProtection * 1.08
                ElseIf z > 200 And z <= 280 Then
                    ExtraProtection = ExtraProtection * 1.12
                ElseIf z > 280 Then
                    ExtraProtection = 0
                End If
            End If
            If ExtraProtection = 0 Then
                ErrPrezzo = "Si"
                ARI.ErCode = "104"
                ARI.ErMesg = "Surface treatment BLYGOLD PoluAL XT not possible per m2 surface or fin spacing outside limits "
            End If
            CoeffTratSuperficiale = CoeffBlygoldXT
        ElseIf InDataProtection = 3 Then
            'energy guard dcc aluminium
            TraspVernEuroCad = TrasportoSpavi
            ' Here y is NT times the tube pitch times IA, divided by a million. x reduces to y ×
            ' NR × row pitch / PA × 2, because the / 1000 * 1000 pair cancels, so it is the same
            ' product the other treatments compute. With the same example, y = 1.2 and x = 1.2 ×
            ' 120 / 2.5 × 2 = 115.2.
            If ARI.Geometria = 1 Then
                ' P60-16
                y = ARI.NT * 60 * ARI.IA / (1000 * 1000)
                x = y * ARI.NR * 30 / 1000 * 1000 / ARI.PA * 2
            ElseIf ARI.Geometria = 2 Then
                'P30-16-R
                y = ARI.NT * 30 * ARI.IA / (1000 * 1000)
                x = y * ARI.NR * 30 / 1000 * 1000 / ARI.PA * 2
            ElseIf ARI.Geometria = 3 Then
                ' P30-16
                y = ARI.NT * 30 * ARI.IA / (1000 * 1000)
                x = y * ARI.NR * 26 / 1000 * 1000 / ARI.PA * 2
            ElseIf ARI.Geometria = 10 Then
                ' P40-16 
                y = ARI.NT * 40 * ARI.IA / (1000 * 1000)
                x = y * ARI.NR * 34.64 / 1000 * 1000 / ARI.PA * 2
            Else
                ' An unknown geometry takes x from ARI.Superf and leaves y at 0, so the price
                ' becomes FISSO plus Superf × EuroM2.
                x = ARI.Superf
            End If
            ' Below a y of 2, y is charged at EuroM2SFmax2 and FISSO is added. From 2 up, y is
            ' charged at EuroM2SFplus and there is no FISSO. x is charged at EuroM2 in both cases.
            ' Treatment 3 has no spacing or depth factor and no zero-price error.
            If y < 2 Then
                ExtraProtection = y * EuroM2SFmax2 + x * EuroM2 + FISSO
            Else
                ExtraProtection = y * EuroM2SFplus + x * EuroM2
            End If
            CoeffTratSuperficiale = CoeffEnergyGuard
        ElseIf InDataProtection = 4 Then
            TraspVernEuroCad = TrasportoDonelli
            If ARI.Geometria = 1 Then
                ' P60-16
                x = ARI.NT * 60 / 1000 * (ARI.NR * 30) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 30
            ElseIf ARI.Geometria = 2 Then
                'P30-16-R
                x = ARI.NT * 30 / 1000 * (ARI.NR * 30) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 30
            ElseIf ARI.Geometria = 3 Then
                ' P30-16
                x = ARI.NT * 30 / 1000 * (ARI.NR * 26) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 26
            ElseIf ARI.Geometria = 10 Then
                ' P40-16
                x = ARI.NT * 40 / 1000 * (ARI.NR * 34.64) / 1000 * (ARI.IA / ARI.PA) * 2
                z = ARI.NR * 34.64
            Else
                x = 0
            End If
            ' The Heresite base is a flat 120 up to x = 15. Above that it follows bands divided by
            ' 0.95, adding about 5.3%, so the price jumps from 120 to about 126.3 just above 15.
            ' Band starts follow on, for example 120 + 35 × 6.809 = 358.32. Example, x = 115.2:
            ' (653.37 + 15.2 × 4.79) / 0.95 = 764.40.
            If x <= 15 Then
                ExtraProtection = 120
            ElseIf x > 15 And x <= 50 Then
                ExtraProtection = (120 + (x - 15) * 6.809) / .95
            ElseIf x > 50 And x <= 100 Then
                ExtraProtection = (358.32 + (x - 50) * 5.901) / .95
            ElseIf x > 100 And x <= 150 Then
                ExtraProtection = (653.37 + (x - 100) * 4.79) / .95
            ElseIf x > 150 And x <= 500 Then
                ExtraProtection = (892.87 + (x - 150) * 4) / .95
            ElseIf x > 500 And x <= 200000 Then
                ExtraProtection = (2292.87 + (x - 500) * 3.5) / .95
            Else
                ExtraProtection = 0
            End If
            ' Unlike treatments 1 and 2, a PA above 10 takes a 1.25 factor instead of zeroing the
            ' price.
            If ARI.PA <= 2.5 Then
                ExtraProtection = ExtraProtection * 1
            ElseIf ARI.PA > 2.5 And ARI.PA <= 4 Then
                ExtraProtection = ExtraProtection * 1.05
            ElseIf ARI.PA > 4 And ARI.PA <= 6 Then
                ExtraProtection = ExtraProtection * 1.1
            ElseIf ARI.PA > 6 And ARI.PA <= 8 Then
                ExtraProtection = ExtraProtection * 1.15
            ElseIf ARI.PA > 8 And ARI.PA <= 10 Then
                ExtraProtection = ExtraProtection * 1.2
            ElseIf ARI.PA > 10 Then
                ExtraProtection = ExtraProtection * 1.25
            End If
            ' Here depth lowers the price: 1.05 at or below 50, 1 up to 200, then 0.97, 0.94, 0.9
            ' and 0.85 up to 200000, and 0 beyond that. In the example, z = 120 keeps 764.40.
            If z <= 50 Then
                ExtraProtection = ExtraProtection * 1.05
            ElseIf z > 50 And z <= 200 Then
                ExtraProtection = ExtraProtection * 1
            ElseIf z > 200 And z <= 400 Then
                ExtraProtection = ExtraProtection * 0.97
            ElseIf z > 400 And z <= 600 Then
                ExtraProtection = ExtraProtection * 0.94
            ElseIf z > 600 And z <= 800 Then
                ExtraProtection = ExtraProtection * 0.9
            ElseIf z > 800 And z <= 200000 Then
                ExtraProtection = ExtraProtection * 0.85
            Else
                ExtraProtection = 0
            End If
            ' Every factor here is positive and the base is at least 120, so a 0 comes only from
            ' the Else branch of the base table or of the depth table.
            If ExtraProtection = 0 Then
                ErrPrezzo = "Si"
                ARI.ErCode = "105"
                ARI.ErMesg = "Surface treatment HERESITE not possible per m2 surface or fin spacing outside limits "
            End If
            CoeffTratSuperficiale = CoeffHeresite
        Else
            ExtraProtection = 0
            ErrPrezzo = "Si"
        End If
    End Sub

End Class
