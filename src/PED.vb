''' <summary>
''' Grades a heat-exchanger collector under the PED pressure-equipment rules and writes the outcome
''' into an Aridata record. CheckPED does the whole path: it maps the connection size to a table
''' position and a nominal DN for the tube material, computes the collector's internal volume,
''' classifies the inner fluid, derives the design pressure PsPrj and temperature TsPrj, then calls
''' PedVolColl and PedDNColl. The two graders each read PsPrj from shared state and write their own
''' result (CatPedV, CatPedP), so PsPrj must be set before either runs. CheckPED then combines the
''' two grades into ARI.CatPed, PreMax, TempMax and, except for "Art. 4.3", an error 029 with a zero
''' price. PressioneFreonVapore and CalcPressFreon are separate helpers that step through a table or
''' a polynomial to find a design temperature.
''' </summary>
Public Class PED


    ''' <summary>
    ''' Works on the caller's record by reference and also writes shared members (Gruppo,
    ''' Classificazione, Tensione, PsPrj, TsPrj, TempMax, CatPedV, CatPedP), so those keep the last
    ''' call's values. Any early exit leaves ARI.CatPed at "??".
    ''' </summary>
    Public Shared Sub CheckPED(ByRef ARI As Aridata)

        ' variable used for diameter choice
        Dim DiamTubCollMM As Integer ' diameter assigned
        ' Collector volume: the inner cross-section times (EffectiveFaceHi + 150) / 1000, scaled
        ' by 1000. It is passed to PedVolColl.
        Dim VolumePEDCList As Single

        ' Start from "unknown" and no PED surcharge, so every early exit below reports "??" rather
        ' than a stale category.
        ARI.CatPed = "??"
        ARI.ExtraPED = 0
        ' With no connection diameter there is nothing to grade. The method returns with CatPed
        ' "??" and ARI.ExtraPED 0.
        If ARI.DiamAttac = 0 Then
            ExtraPED = 0
            Exit Sub
        End If

        ' connection and diameter choice
        Dim jDiam As Integer = ARI.jDiam
        Dim Diam As String
        Dim StringTemp1 As String
        Dim testoPressVapore As String
        Dim tens As Single, TempProjectFreon As Single
        Dim PressFreonVapore As Single
        Dim CalcTemp As Single

        Diam = ARI.InletConnection

        ' For an "ED" unit the collector is sized from the outlet connection; every other function
        ' uses the inlet.
        If Trim(ARI.FunctionString) = "ED" Then Diam = ARI.OutConnection


        ' ED/CO units with NC equal to NCGas take no size lookup. Only connections "16" and "12"
        ' clear the collector tables, and DiamTubCollMM stays 0. These units are graded "Art. 4.3"
        ' further down without the graders.
        If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") And ARI.NC / ARI.NCGas = 1 Then
            If Trim(Diam) = "16" Or Trim(Diam) = "12" Then
                jDiam = 0
                publicPrezzi.DiamCol = 0
                publicPrezzi.SpessCol = 0
            End If
        ElseIf ARI.TubMat < 3 And ARI.InDataCollMat <= 1 Then
            '********************
            'Black Steel ASME SA106-B
            '********************

            jDiam = 0
            ' An unmatched connection leaves jDiam 0 and DN 0. DN 0 falls into the smallest-DN
            ' band of PedDNColl.
            DiamTubCollMM = 0

            ' Each inch size is accepted with or without a trailing apostrophe. It gives a
            ' position 1 to 10 in the two tables below and a nominal DN in millimetres.
            If Trim(Diam) = "1/2'" Or Trim(Diam) = "1/2" Then
                jDiam = 1
                DiamTubCollMM = 15 ' DN
            ElseIf Trim(Diam) = "3/4'" Or Trim(Diam) = "3/4" Then
                jDiam = 2
                DiamTubCollMM = 20
            ElseIf Trim(Diam) = "1'" Or Trim(Diam) = "1" Then
                jDiam = 3
                DiamTubCollMM = 25
            ElseIf Trim(Diam) = "1 1/4'" Or Trim(Diam) = "1 1/4" Then
                jDiam = 4
                DiamTubCollMM = 32
            ElseIf Trim(Diam) = "1 1/2'" Or Trim(Diam) = "1 1/2" Then
                jDiam = 5
                DiamTubCollMM = 40
            ElseIf Trim(Diam) = "2'" Or Trim(Diam) = "2" Then
                jDiam = 6
                DiamTubCollMM = 50
            ElseIf Trim(Diam) = "2 1/2'" Or Trim(Diam) = "2 1/2" Then
                jDiam = 7
                DiamTubCollMM = 65
            ElseIf Trim(Diam) = "3'" Or Trim(Diam) = "3" Then
                jDiam = 8
                DiamTubCollMM = 80
            ElseIf Trim(Diam) = "4'" Or Trim(Diam) = "4" Then
                jDiam = 9
                DiamTubCollMM = 100
            ElseIf Trim(Diam) = "5'" Or Trim(Diam) = "5" Then
                jDiam = 10
                DiamTubCollMM = 125
            End If
            ' Both tables are laid out as 4-character columns, one per jDiam position. For "2"
            ' (position 6) the sixth columns hold 60 and 3.2.
            publicPrezzi.DiamCol = fng(jDiam, "21  27  33  42  48  60  76  89  114 139 ", 4)
            publicPrezzi.SpessCol = fng(jDiam, "2.9 2.9 2.9 2.9 2.9 3.2 3.2 3.6 4.0 5.0 ", 4)

        ElseIf ARI.TubMat < 3 And (ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "ED" And ARI.InDataCollMat = 2 Or Trim(ARI.FunctionString) = "CO" And ARI.InDataCollMat = 2) Then

            '********************
            'Black Steel ASTM-EN 10216-Series 1
            '********************

            jDiam = 0

            ' Metric outer diameters and inch sizes share positions. For example, "1/2" takes
            ' position 2 (22) rather than 1 (18), and both "54" and "60" give DN 50 while pointing
            ' at different table columns.
            If Trim(Diam) = "18" Then
                jDiam = 1
                DiamTubCollMM = 15
            ElseIf Trim(Diam) = "22" Or Trim(Diam) = "1/2'" Or Trim(Diam) = "1/2" Then
                jDiam = 2
                DiamTubCollMM = 15
            ElseIf Trim(Diam) = "28" Or Trim(Diam) = "3/4'" Or Trim(Diam) = "3/4" Then
                jDiam = 3
                DiamTubCollMM = 20
            ElseIf Trim(Diam) = "35" Or Trim(Diam) = "36" Or Trim(Diam) = "1'" Or Trim(Diam) = "1" Then
                jDiam = 4
                DiamTubCollMM = 25
            ElseIf Trim(Diam) = "42" Or Trim(Diam) = "1 1/4'" Or Trim(Diam) = "1 1/4" Then
                jDiam = 5
                DiamTubCollMM = 32
            ElseIf Trim(Diam) = "48" Or Trim(Diam) = "1 1/2'" Or Trim(Diam) = "1 1/2" Then
                jDiam = 6
                DiamTubCollMM = 40
            ElseIf Trim(Diam) = "54" Then
                jDiam = 7
                DiamTubCollMM = 50
            ElseIf Trim(Diam) = "60" Or Trim(Diam) = "2'" Or Trim(Diam) = "2" Then
                jDiam = 8
                DiamTubCollMM = 50
            ElseIf Trim(Diam) = "66" Then
                jDiam = 9
                DiamTubCollMM = 65
            ElseIf Trim(Diam) = "75" Or Trim(Diam) = "76" Or Trim(Diam) = "2 1/2'" Or Trim(Diam) = "2 1/2" Then
                jDiam = 10
                DiamTubCollMM = 65
            ElseIf Trim(Diam) = "89" Or Trim(Diam) = "90" Or Trim(Diam) = "3'" Or Trim(Diam) = "3" Then
                jDiam = 11
                DiamTubCollMM = 80
            ElseIf Trim(Diam) = "108" Or Trim(Diam) = "4'" Or Trim(Diam) = "4" Then
                jDiam = 12
                DiamTubCollMM = 100
            End If
            ' Twelve columns here against ten in the SA106-B table. The positions of the two
            ' branches are not interchangeable.
            publicPrezzi.DiamCol = fng(jDiam, "18  22  28  36  42  48  54  60  66  76  89  108     ", 4)
            publicPrezzi.SpessCol = fng(jDiam, "1.0 1.0 1.0 1.0 1.0 1.5 2.0 2.0 2.0 2.0 2.0 2.5 ", 4)

        ElseIf (ARI.TubMat = 7 Or ARI.TubMat = 8) And (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then

            '********************
            'STAINLESS STEEL TP304L_White Steel
            '********************

            jDiam = 0

            ' Stainless ED and CO units are caught here before the copper and general stainless
            ' branches, so they are sized from metric diameters only and an inch size matches
            ' nothing. 27 and 33 are the two smallest stainless connections Calc5.P60Evap gives
            ' (DN 20 and DN 25).
            If Trim(Diam) = "18" Then
                jDiam = 1
                DiamTubCollMM = 15
            ElseIf Trim(Diam) = "22" Then
                jDiam = 2
                DiamTubCollMM = 15
            ElseIf Trim(Diam) = "28" Or Trim(Diam) = "27" Then
                jDiam = 3
                DiamTubCollMM = 20
            ElseIf Trim(Diam) = "35" Or Trim(Diam) = "36" Or Trim(Diam) = "33" Then
                jDiam = 4
                DiamTubCollMM = 25
            ElseIf Trim(Diam) = "42" Then
                jDiam = 5
                DiamTubCollMM = 32
            ElseIf Trim(Diam) = "48" Then
                jDiam = 6
                DiamTubCollMM = 40
            ElseIf Trim(Diam) = "54" Then
                jDiam = 7
                DiamTubCollMM = 50
            ElseIf Trim(Diam) = "60" Then
                jDiam = 8
                DiamTubCollMM = 50
            ElseIf Trim(Diam) = "66" Then
                jDiam = 9
                DiamTubCollMM = 65
            ElseIf Trim(Diam) = "75" Or Trim(Diam) = "76" Then
                jDiam = 10
                DiamTubCollMM = 65
            ElseIf Trim(Diam) = "89" Or Trim(Diam) = "90" Then
                jDiam = 11
                DiamTubCollMM = 80
            ElseIf Trim(Diam) = "108" Or Trim(Diam) = "114" Then
                jDiam = 12
                DiamTubCollMM = 100
            End If
            ' Position 12 holds 114 in this table, while the EN 10216 table holds 108 there. A
            ' "108" connection is therefore given a 114 collector for stainless.
            publicPrezzi.DiamCol = fng(jDiam, "18  22  28  36  42  48  54  60  66  76  89  114     ", 4)

            publicPrezzi.SpessCol = fng(jDiam, "1.5 1.5 1.5 1.5 1.5 1.5 2.0 2.0 2.5 2.5 2.5 3.0 ", 4)


        ElseIf ARI.TubMat = 5 Then
            '********************
            'Copper
            '********************

            jDiam = 0
            ' Same size list and same two tables as the SA106-B branch, so copper and black-steel
            ' collectors of one size get identical volumes.
            If Trim(Diam) = "1/2'" Or Trim(Diam) = "1/2" Then
                jDiam = 1
                DiamTubCollMM = 15
            ElseIf Trim(Diam) = "3/4'" Or Trim(Diam) = "3/4" Then
                jDiam = 2
                DiamTubCollMM = 20
            ElseIf Trim(Diam) = "1'" Or Trim(Diam) = "1" Then
                jDiam = 3
                DiamTubCollMM = 25
            ElseIf Trim(Diam) = "1 1/4'" Or Trim(Diam) = "1 1/4" Then
                jDiam = 4
                DiamTubCollMM = 32
            ElseIf Trim(Diam) = "1 1/2'" Or Trim(Diam) = "1 1/2" Then
                jDiam = 5
                DiamTubCollMM = 40
            ElseIf Trim(Diam) = "2'" Or Trim(Diam) = "2" Then
                jDiam = 6
                DiamTubCollMM = 50
            ElseIf Trim(Diam) = "2 1/2'" Or Trim(Diam) = "2 1/2" Then
                jDiam = 7
                DiamTubCollMM = 65
            ElseIf Trim(Diam) = "3'" Or Trim(Diam) = "3" Then
                jDiam = 8
                DiamTubCollMM = 80
            ElseIf Trim(Diam) = "4'" Or Trim(Diam) = "4" Then
                jDiam = 9
                DiamTubCollMM = 100
            ElseIf Trim(Diam) = "5'" Or Trim(Diam) = "5" Then
                jDiam = 10
                DiamTubCollMM = 125
            End If
            publicPrezzi.DiamCol = fng(jDiam, "21  27  33  42  48  60  76  89  114 139 ", 4)
            publicPrezzi.SpessCol = fng(jDiam, "2.9 2.9 2.9 2.9 2.9 3.2 3.2 3.6 4.0 5.0 ", 4)

        ElseIf ARI.TubMat = 7 Or ARI.TubMat = 8 Then
            'STAINLESS STEEL

            jDiam = 0
            ' Reached only for stainless units that are not ED/CO, because those were caught by
            ' the earlier stainless branch. Their sizes are inch-only.
            If Trim(Diam) = "1/2'" Or Trim(Diam) = "1/2" Then
                jDiam = 1
                DiamTubCollMM = 15
            ElseIf Trim(Diam) = "3/4'" Or Trim(Diam) = "3/4" Then
                jDiam = 2
                DiamTubCollMM = 20
            ElseIf Trim(Diam) = "1'" Or Trim(Diam) = "1" Then
                jDiam = 3
                DiamTubCollMM = 25
            ElseIf Trim(Diam) = "1 1/4'" Or Trim(Diam) = "1 1/4" Then
                jDiam = 4
                DiamTubCollMM = 32
            ElseIf Trim(Diam) = "1 1/2'" Or Trim(Diam) = "1 1/2" Then
                jDiam = 5
                DiamTubCollMM = 40
            ElseIf Trim(Diam) = "2'" Or Trim(Diam) = "2" Then
                jDiam = 6
                DiamTubCollMM = 50
            ElseIf Trim(Diam) = "2 1/2'" Or Trim(Diam) = "2 1/2" Then
                jDiam = 7
                DiamTubCollMM = 65
            ElseIf Trim(Diam) = "3'" Or Trim(Diam) = "3" Then
                jDiam = 8
                DiamTubCollMM = 80
            ElseIf Trim(Diam) = "4'" Or Trim(Diam) = "4" Then
                jDiam = 9
                DiamTubCollMM = 100
            ElseIf Trim(Diam) = "5'" Or Trim(Diam) = "5" Then
                jDiam = 10
                DiamTubCollMM = 125
            End If
            ' Differs from the copper table in the second column (28 against 27) and uses thinner
            ' walls, which gives a larger inner section for the same size.
            publicPrezzi.DiamCol = fng(jDiam, "21  28  33  42  48  60  76  89  114 139 ", 4)
            publicPrezzi.SpessCol = fng(jDiam, "1.5 1.5 1.5 1.5 1.5 2.0 2.5 2.5 3.0 3.0 ", 4)
        End If

        'PED calculation
        ' VOLUMETRIC VOLUME PED CALCULATION

        tens = (ARI.EffectiveFaceHi + 150) / 1000
        ' Inner radius = (DiamCol - 2 x SpessCol) / 2000, and area = radius squared x 3.14.
        ' Example: 60 and 3.2 give 53.6 / 2000 = 0.0268, squared 0.00071824, times 3.14 =
        ' 0.0022553.
        VolumePEDCList = ((Val(publicPrezzi.DiamCol) - Val(publicPrezzi.SpessCol * 2)) / 2000) ^ 2 * 3.14

        ' Continuing the example, EffectiveFaceHi 1000 gives tens 1.15, so the volume is 0.0022553
        ' x 1.15 x 1000, about 2.59.
        VolumePEDCList = VolumePEDCList * tens * 1000
        'volume defined for the collector

        Dim Tignea As Single

        ' The design temperature is the larger of TE and TU. Below the threshold the fluid gets
        ' the lower Tensione (0.45) and Tignea records the threshold, later used as TempMax.
        ' Otherwise Tensione is 0.55.
        If ARI.FluidoInt = 1 Then
            CalcTemp = ARI.TE
            If ARI.TU > ARI.TE Then CalcTemp = ARI.TU
            Gruppo = 2
            Classificazione = 3
            If CalcTemp < 110 Then
                Tensione = 0.45
                Tignea = 110
            Else
                Tensione = 0.55
            End If
        ElseIf ARI.FluidoInt = 5 Then
            CalcTemp = ARI.TE
            If ARI.TU > ARI.TE Then CalcTemp = ARI.TU
            Classificazione = 2
            Gruppo = 1
            ' The temperature threshold depends on the glycol percentage band, and each band is
            ' checked with <= from the lowest up. Example: 32% falls into the <= 35 band, with
            ' threshold 116.
            If ARI.GycolPerc <= 25 Then
                If CalcTemp < 113 Then
                    Tensione = 0.45
                    Tignea = 113
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 30 Then
                If CalcTemp < 115 Then
                    Tensione = 0.45
                    Tignea = 115
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 35 Then
                If CalcTemp < 116 Then
                    Tensione = 0.45
                    Tignea = 116
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 40 Then
                If CalcTemp < 117 Then
                    Tensione = 0.45
                    Tignea = 117
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 45 Then
                If CalcTemp < 118 Then
                    Tensione = 0.45
                    Tignea = 118
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 50 Then
                If CalcTemp < 119 Then
                    Tensione = 0.45
                    Tignea = 119
                Else
                    Tensione = 0.55
                End If
            Else
                ' Above 50% glycol, class, group and Tensione are zeroed. Neither grader has a
                ' branch for class 0, so CatPedV stays -1 and the error 029 path is taken.
                Classificazione = 0
                Gruppo = 0
                Tensione = 0
            End If
        ElseIf ARI.FluidoInt = 7 Then
            CalcTemp = ARI.TE
            If ARI.TU > ARI.TE Then CalcTemp = ARI.TU
            ' Fluid 7 is graded as class 3 group 2, unlike fluid 5, which is class 2 group 1.
            Classificazione = 3
            Gruppo = 2
            If ARI.GycolPerc <= 25 Then
                If CalcTemp < 114 Then
                    Tensione = 0.45
                    Tignea = 114
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 30 Then
                If CalcTemp < 114 Then
                    Tensione = 0.45
                    Tignea = 114
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 35 Then
                If CalcTemp < 115 Then
                    Tensione = 0.45
                    Tignea = 115
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 40 Then
                If CalcTemp < 115 Then
                    Tensione = 0.45
                    Tignea = 116
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 45 Then
                If CalcTemp < 117 Then
                    Tensione = 0.45
                    Tignea = 117
                Else
                    Tensione = 0.55
                End If
            ElseIf ARI.GycolPerc <= 50 Then
                If CalcTemp < 118 Then
                    Tensione = 0.45
                    Tignea = 118
                Else
                    Tensione = 0.55
                End If
            Else
                Classificazione = 0
                Gruppo = 0
                Tensione = 0

            End If
        ElseIf ARI.FluidoInt = 3 Then
            Classificazione = 3
            Gruppo = 2
            ' Water's Tensione comes from the stated vapour pressure. A value of exactly 0.5 takes
            ' the lower 0.45.
            If Val(ARI.Dati.PressVapore) > 0.5 Then
                Tensione = 0.55
            Else
                Tensione = 0.45
            End If
        ElseIf ARI.FluidoInt = 4 Then
            Classificazione = 3
            Gruppo = 2
            ' Fluid 4 always takes the higher Tensione. No pressure is derived for it below, so
            ' PsPrj keeps whatever value it already held.
            Tensione = 0.55
        End If
        ' Only the higher-Tensione case derives the pressure from a temperature. The lower case
        ' uses fixed values of 10 for pressure and 100 for temperature.
        If ARI.FluidoInt = 1 Or ARI.FluidoInt = 5 Or ARI.FluidoInt = 7 Then
            ' calculation of pressure at the corresponding temperature, used for variable temperature values


            If Tensione > 0.5 Then

                If ARI.TE > ARI.TU Then
                    TempProjectFreon = ARI.TE
                Else
                    TempProjectFreon = ARI.TU
                End If
                ' Quartic in T/100 scaled by 100, evaluated at the larger of TE and TU. The next
                ' line multiplies by 10 and subtracts 1, and the design pressure is 1.15 times
                ' that.
                PressFreonVapore = (3.81664E-06 + (TempProjectFreon / 100) * -0.000356654 + (TempProjectFreon / 100) ^ 2 * 0.001494165 + (TempProjectFreon / 100) ^ 3 * -0.00160018 + (TempProjectFreon / 100) ^ 4 * 0.00144074) * 100
                PressFreonVapore = PressFreonVapore * 10 - 1
                PsPrj = PressFreonVapore * 1.15

                ' Above 39 the unit is out of range. Temperature and pressure read ">>", and the
                ' method returns before any grading.
                If PsPrj > 39 Then
                    ARI.TempMax = ">>"
                    ARI.PreMax = ">>"
                    ARI.CatPed = "??"
                    TsPrj = 0
                    ExtraPED = 0
                    Exit Sub
                End If

                StringTemp1 = PsPrj
                ARI.PreMax = VirgP(StringTemp1)
                ' Steps the temperature up by 0.1 until the polynomial pressure reaches PsPrj. If
                ' the starting pressure is zero or negative, PsPrj is not above it, so the loop
                ' stops on the first pass.
                Do
                    PressFreonVapore = (3.81664E-06 + (TempProjectFreon / 100) * -0.000356654 + (TempProjectFreon / 100) ^ 2 * 0.001494165 + (TempProjectFreon / 100) ^ 3 * -0.00160018 + (TempProjectFreon / 100) ^ 4 * 0.00144074) * 100
                    TempProjectFreon = TempProjectFreon + 0.1
                Loop Until PressFreonVapore * 10 - 1 >= PsPrj

                ' The pressure is evaluated before the increment, so the temperature that met the
                ' target is the final value minus 0.1. It is rounded to one decimal.
                StringTemp1 = Format(TempProjectFreon - 0.1, "0.0")
                TempMax = VirgP(StringTemp1)
                TsPrj = Val(TempMax)

                ' For a negative entering temperature the result is replaced. Example: TE = -10
                ' gives TempMax "-13", while TsPrj keeps the looped value.
                If ARI.TE < 0 Then
                    'With a negative entering temperature, 3 degrees are subtracted from it

                    StringTemp1 = ARI.TE - 3
                    TempMax = VirgP(StringTemp1)
                End If
            Else
                'Pressure for the high temperature
                TempMax = Tignea
                ' Fixed design values for the low-Tensione case. Tignea is still 0 here when the
                ' glycol percentage was above 50.
                ARI.PreMax = "10"
                PsPrj = 10
                TsPrj = 100

            End If


        ElseIf ARI.FluidoInt = 3 Then
            'Water
            If Val(ARI.Dati.PressVapore) = 0 Then
                ' calculated using the design temperature

                If ARI.TE > ARI.TU Then
                    TempProjectFreon = ARI.TE
                Else
                    TempProjectFreon = ARI.TU
                End If
                ' With no stated vapour pressure, it is taken from VapPress at the larger of TE
                ' and TU, minus 1.
                PressFreonVapore = VapPress(TempProjectFreon) - 1
            Else
                PressFreonVapore = Val(ARI.Dati.PressVapore)
            End If
            ' The design pressure is the vapour pressure with a 15% margin. It is formatted for
            ' PreMax and kept numerically in PsPrj.
            testoPressVapore = PressFreonVapore * 1.15
            ARI.PreMax = VirgP(testoPressVapore)
            PsPrj = PressFreonVapore * 1.15

            If PsPrj > 39 Then
                ARI.TempMax = ">>"
                ARI.PreMax = ">>"
                ARI.CatPed = "??"
                TsPrj = 0
                ExtraPED = 0
                Exit Sub
            End If

            StringTemp1 = PsPrj
            ARI.PreMax = VirgP(StringTemp1)

            ' Unlike the freon case, the search starts from TE and not from the larger of TE and
            ' TU.
            TempProjectFreon = ARI.TE
            Do
                PressFreonVapore = (3.81664E-06 + (TempProjectFreon / 100) * -0.000356654 + (TempProjectFreon / 100) ^ 2 * 0.001494165 + (TempProjectFreon / 100) ^ 3 * -0.00160018 + (TempProjectFreon / 100) ^ 4 * 0.00144074) * 100
                TempProjectFreon = TempProjectFreon + 0.1
            Loop Until PressFreonVapore * 10 - 1 >= PsPrj

            StringTemp1 = Format(TempProjectFreon - 0.1, "0.0")
            ARI.TempMax = VirgP(StringTemp1)
            TsPrj = Val(ARI.TempMax)


            ' When the outlet is warmer than the inlet, the design temperature becomes TU + 10.
            ' Example: TU 80 gives 90 for both TempMax and TsPrj.
            If ARI.TE < ARI.TU Then
                'the max design temperature is high enough with respect to the exit one (otherwise one could have very low values, not suitable for the pipes choice)
                StringTemp1 = ARI.TU + 10
                TempMax = VirgP(StringTemp1)
                TsPrj = ARI.TU + 10
            End If
        ElseIf ARI.FluidoInt = 4 Then
            'GLYCOL
        End If

        ' High-temperature cases are not graded here. Price and surcharge are zeroed and error 029
        ' is raised before the graders run.
        If ARI.T1 > ARI.TU And ARI.TU > 100 Then
            ARI.TempMax = ">>"
            TsPrj = 0
            ARI.CatPed = "??"
            ExtraPED = 0
            ARI.Prezzo = 0

            ARI.ErCode = "029"
            ARI.ErMesg = "Heat exchanger subject to PED testing, in conformity to PED 2014/68/UE directive - Please contact the technical department to check the category and calculate price"
            Exit Sub
        End If
        ' A second high-temperature stop: either process temperature above 110 together with T1
        ' above 110.
        If (ARI.TE > 110 Or ARI.TU > 110) And ARI.T1 > 110 Then
            ARI.TempMax = ">>"
            PsPrj = 0
            TsPrj = 0
            ARI.CatPed = "??"
            ExtraPED = 0
            ARI.Prezzo = 0
            '29/11/2013
            ARI.ErCode = "029"
            ARI.ErMesg = "Heat exchanger subject to PED testing, in conformity to PED 2014/68/UE directive - Please contact the technical department to check the category and calculate price"
            Exit Sub
        End If

        If Not (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") Then
            ' Defaults a zero NCGas to 1 for non-ED/CO units, so the NC / NCGas ratio below is
            ' defined.
            If ARI.NCGas = 0 Then ARI.NCGas = 1
        End If

        ' ED/CO units with NC equal to NCGas skip both graders and are "Art. 4.3" without a
        ' surcharge, keeping their price and setting no error code.
        If (Trim(ARI.FunctionString) = "ED" Or Trim(ARI.FunctionString) = "CO") And ARI.NC / ARI.NCGas = 1 Then
            ARI.CatPed = "Art. 4.3"
            CatPedP = 0
            ExtraPED = 0
        Else
            ' Volume first, then DN. Both read the shared PsPrj set above and write separate
            ' results, so their order does not change either grade.
            PedVolColl(Classificazione, Gruppo, Tensione, VolumePEDCList)
            PedDNColl(Classificazione, Gruppo, Tensione, DiamTubCollMM) '02/05/2012
            ' A grader result of -1 marks the unit as out of range. The chain below still runs and
            ' reaches its final Else, which repeats the error and sets PreMax and TempMax.
            If CatPedP < 0 Or CatPedV < 0 Then
                ARI.ErCode = "029"
                ARI.ErMesg = "Heat exchanger subject to PED testing, in conformity to PED 2014/68/UE directive - Please contact the technical department to check the category and calculate price"

                ARI.ExtraPED = 0

                ARI.Prezzo = 0
                ARI.CatPed = "??"
            End If
            ' Only matching grades produce a category. Example: volume Cat. 2 with DN Cat. 1 falls
            ' to the final Else and reports "??". Only "Art. 4.3" keeps the price and raises no
            ' error.
            If CatPedP = 0 And CatPedV = 0 Then
                ARI.CatPed = "Art. 4.3"
                ARI.PreMax = PsPrj
                ARI.TempMax = TsPrj
            ElseIf CatPedP = 1 And CatPedV = 1 Then
                ARI.ErCode = "029"
                ARI.ErMesg = "Heat exchanger subject to PED testing, in conformity to PED 2014/68/UE directive - Please contact the technical department to check the category and calculate price"

                ARI.ExtraPED = 0
                ARI.Prezzo = 0
                ARI.CatPed = "Cat. 1"
                ARI.PreMax = PsPrj
                ARI.TempMax = TsPrj
            ElseIf CatPedP = 2 And CatPedV = 2 Then
                ARI.ErCode = "029"
                ARI.ErMesg = "Heat exchanger subject to PED testing, in conformity to PED 2014/68/UE directive - Please contact the technical department to check the category and calculate price"

                ARI.ExtraPED = 0
                ARI.Prezzo = 0
                ARI.CatPed = "Cat. 2"
                ARI.PreMax = PsPrj
                ARI.TempMax = TsPrj
            ElseIf CatPedP = 3 And CatPedV = 3 Then
                ARI.ErCode = "029"
                ARI.ErMesg = "Heat exchanger subject to PED testing, in conformity to PED 2014/68/UE directive - Please contact the technical department to check the category and calculate price"

                ARI.ExtraPED = 0
                ARI.Prezzo = 0
                ARI.CatPed = "Cat. 3"
                ARI.PreMax = PsPrj
                ARI.TempMax = TsPrj
            ElseIf CatPedP = 4 And CatPedV = 4 Then
                ARI.ErCode = "029"
                ARI.ErMesg = "Heat exchanger subject to PED testing, in conformity to PED 2014/68/UE directive - Please contact the technical department to check the category and calculate price"

                ARI.ExtraPED = 0
                ARI.Prezzo = 0
                ARI.CatPed = "Cat. 4"
                ARI.PreMax = PsPrj
                ARI.TempMax = TsPrj
            Else
                ' Mismatched grades, or any -1, end up here with an unknown category but still
                ' report the design pressure and temperature.
                ARI.ErCode = "029"
                ARI.ErMesg = "Heat exchanger subject to PED testing, in conformity to PED 2014/68/UE directive - Please contact the technical department to check the category and calculate price"

                ARI.ExtraPED = 0
                ARI.Prezzo = 0
                ARI.CatPed = "??"
                ARI.PreMax = PsPrj
                ARI.TempMax = TsPrj
            End If

        End If

    End Sub
    ''' <summary>
    ''' Looks up the first table pressure at or above PsPrj and takes its paired temperature. PsPrj
    ''' is rounded up to that step. Fluid 4 does nothing here.
    ''' </summary>
    Public Shared Sub PressioneFreonVapore(ByRef ARI As Aridata)

        ' Determining the vapor pressure for the corresponding design temperature
        If ARI.FluidoInt = 4 Then
        ElseIf (ARI.FluidoInt = 1 Or ARI.FluidoInt = 5 Or ARI.FluidoInt = 7 Or ARI.FluidoInt = 3) Then
            Dim i As Integer
            Dim StrConn, stringp As String

            Dim MatrTEMP As String
            ' The two tables are parallel, with 5-character fields, 23 entries each and a "****"
            ' end marker in the 24th field.
            MatrTEMP = "120  133  144  152  159  165  171  175  180  184  188  192  195  198  204  210  215  220  224  228  232  236  239  ****"

            Dim MatrPRESS As String
            MatrPRESS = "1.00 2.00 3.00 4.00 5.00 6.00 7.00 8.00 9.00 10.0 11.0 12.0 13.0 14.0 16.0 18.0 20.0 22.0 24.0 26.0 28.0 30.0 32.0 ****"
            ' pressure determination

            For i = 1 To 24
                ' Field i starts at character (i - 1) x 5 + 1. Example: PsPrj 8.5 first matches i
                ' = 9, "9.00", paired with "180", giving PsPrj 9 and TsPrj 180.
                StrConn = Mid(MatrTEMP, (i - 1) * 5 + 1, 5)
                stringp = Mid(MatrPRESS, (i - 1) * 5 + 1, 5)
                ' Reaching the end marker means PsPrj is above 32, the last pressure step.
                ' Temperature reads ">>" and the category "??".
                If Left(stringp, 4) = "****" Then
                    ARI.TempMax = ">>"

                    TsPrj = 0
                    ARI.CatPed = "??"
                    ExtraPED = 0
                    Exit Sub
                End If
                If Val(stringp) >= PsPrj Then
                    ARI.TempMax = StrConn
                    ARI.PreMax = stringp
                    PsPrj = Val(stringp)
                    TsPrj = Val(StrConn)
                    Exit Sub
                End If
            Next
        End If
    End Sub

    'This routine calculates if the pipe is subject to the PED directive and the relative category for the internal fluid, using the volume
    Public Shared Sub PedVolColl(ByVal Classific, ByVal Grp, ByVal Tens, ByVal VolCollCalc)


        ' -1 stays as the result whenever the class, group and Tensione match no branch.
        CatPedV = -1

        Dim PsPeCo As Single = PsPrj
        ' Pressure-volume product used for the band limits. Example: PsPrj 20 with volume 2.59
        ' gives about 51.9.
        Dim VolSeparatorColl As Single = PsPeCo * VolCollCalc
        '33 categorie volume e pressione f

        If Classific = 3 And Grp = 2 And Tens <= 0.5 Then
            'Fluido 1 pericoloso  (Gas Freon)-Gas simpl.comburente
            If PsPeCo > 100 Then
                ' Each class starts with the same two out-of-range checks: pressure above 100 or
                ' volume above 5000 gives -1.
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf VolCollCalc > 5000 Then
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf PsPeCo <= 10 Then
                ' In this low-Tensione gas class, any pressure up to 10 is "Art. 4.3" regardless
                ' of volume.
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub
            ElseIf VolSeparatorColl <= 10000 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub

            ElseIf VolSeparatorColl > 10000 Then
                ARI.CatPed = "Cat. 1"
                CatPedV = 1
            Else
            End If

        ElseIf Classific = 3 And Grp = 2 And Tens >= 0.5 Then
            'Gas Freon
            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedV = -1
                Exit Sub
            ElseIf VolCollCalc > 5000 Then
                ARI.CatPed = "??"
                CatPedV = -1
                Exit Sub
            ElseIf VolCollCalc <= 1 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub
            ElseIf VolSeparatorColl <= 50 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub
            ElseIf VolSeparatorColl > 50 And VolSeparatorColl <= 200 Then
                ' Example: the product 51.9 is above 50 and at most 200, so it is Cat. 1.
                ARI.CatPed = "Cat. 1"
                CatPedV = 1
                Exit Sub
            ElseIf VolSeparatorColl > 200 And VolSeparatorColl <= 1000 Then
                ARI.CatPed = "Cat. 2"
                CatPedV = 2
                Exit Sub
            ElseIf VolSeparatorColl > 1000 And VolSeparatorColl <= 3000 Then
                ARI.CatPed = "Cat. 3"
                CatPedV = 3
                Exit Sub
            ElseIf VolSeparatorColl > 3000 Then
                ARI.CatPed = "Cat. 4"
                CatPedV = 4
            Else
            End If
        ElseIf Classific = 2 And Grp = 1 And Tens <= 0.5 Then
            'Liquidi pericolosi (solito glicole freddo)

            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf VolCollCalc > 5000 Then
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf VolCollCalc <= 1 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub
            ElseIf PsPeCo <= 10 Then
                ' The category above a product of 200 depends on pressure: Cat. 1 up to 10, Cat. 2
                ' above it.
                If VolSeparatorColl <= 200 Then
                    ARI.CatPed = "Art. 4.3"
                    CatPedV = 0
                    Exit Sub
                ElseIf VolSeparatorColl > 200 Then
                    ARI.CatPed = "Cat. 1"
                    CatPedV = 1
                Else
                End If
            ElseIf PsPeCo > 10 Then
                If VolSeparatorColl <= 200 Then
                    ARI.CatPed = "Art. 4.3"
                    CatPedV = 0
                    Exit Sub
                ElseIf VolSeparatorColl > 200 Then
                    ARI.CatPed = "Cat. 2"
                    CatPedV = 2
                Else
                End If
            Else
            End If
            ' Ends this class in every outcome, including the two sub-branches that have no Exit
            ' Sub of their own.
            Exit Sub

        ElseIf Classific = 2 And Grp = 1 And Tens >= 0.5 Then
            'Liquidi pericolosi (solito glicole freddo)

            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf VolCollCalc > 5000 Then
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf VolCollCalc <= 1 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub
            ElseIf VolSeparatorColl <= 25 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub

            ElseIf VolSeparatorColl > 25 And VolSeparatorColl <= 50 Then
                ARI.CatPed = "Cat. 1"
                CatPedV = 1
                Exit Sub
            ElseIf VolSeparatorColl > 50 And VolSeparatorColl <= 200 Then
                ARI.CatPed = "Cat. 2"
                CatPedV = 2
                Exit Sub

            ElseIf VolSeparatorColl > 200 And VolSeparatorColl <= 1000 Then
                ARI.CatPed = "Cat. 3"
                CatPedV = 3
                Exit Sub
            ElseIf VolSeparatorColl > 1000 Then
                ARI.CatPed = "Cat. 4"
                CatPedV = 4
            Else
            End If

        ElseIf Classific = 1 And Grp = 1 And Tens <= 0.5 Then
            'Liquidi  non pericolosi (solito glicole freddo ma non pericoloso)

            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf VolCollCalc > 5000 Then
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf VolCollCalc <= 1 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub
            ElseIf VolSeparatorColl <= 200 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub

            ElseIf PsPeCo <= 10 And VolSeparatorColl > 200 Then
                ARI.CatPed = "Cat. 1"
                CatPedV = 1
                Exit Sub
            ElseIf PsPeCo > 10 And VolSeparatorColl > 200 Then
                ARI.CatPed = "Cat. 2"
                CatPedV = 2
                Exit Sub
            Else
            End If
        ElseIf Classific = 1 And Grp = 1 And Tens >= 0.5 Then
            'Liquidi  non pericolosi (solito glicole freddo ma non pericoloso)
            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf VolCollCalc > 5000 Then
                ARI.CatPed = "??"
                CatPedV = -1

                Exit Sub
            ElseIf VolCollCalc <= 1 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub
            ElseIf VolSeparatorColl <= 25 Then
                ARI.CatPed = "Art. 4.3"
                CatPedV = 0
                Exit Sub

            ElseIf VolSeparatorColl > 25 And VolSeparatorColl <= 50 Then
                ARI.CatPed = "Cat. 1"
                CatPedV = 1
                Exit Sub
            ElseIf VolSeparatorColl > 50 And VolSeparatorColl <= 200 Then
                ARI.CatPed = "Cat. 2"
                CatPedV = 2
                Exit Sub

            ElseIf VolSeparatorColl > 200 And VolSeparatorColl <= 1000 Then
                ARI.CatPed = "Cat. 3"
                CatPedV = 3
                Exit Sub
            ElseIf VolSeparatorColl > 1000 Then
                ARI.CatPed = "Cat. 4"
                CatPedV = 4
            Else
            End If


        Else
            ' Any other combination, including the zeroed class from over-50% glycol, is out of
            ' range.
            ARI.CatPed = "??"
            CatPedV = -1

        End If

    End Sub
    'This routine calculates if the pipe is subject to the PED directive and the relative category for the internal fluid, using the nominal diameter
    ' If changes are made in another function of the project, check the changes and adjust the function
    '*********************************
    Public Shared Sub PedDNColl(ByVal Classific, ByVal Grp, ByVal Tens, ByVal DNColl)

        ' -1 survives when the final Else below matches, so an unknown class leaves CatPedP
        ' negative.
        CatPedP = -1
        Dim PsPeCo As Single = PsPrj

        ' Nominal-diameter-pressure product used for the band limits. Example: DN 50 at PsPrj 25
        ' gives 1250.
        Dim VolSeparatorColl As Single = PsPeCo * DNColl
        '33 categorie volume e pressione f

        If Classific = 3 And Grp = 2 And Tens <= 0.5 Then
            'Fluido 1 pericoloso  (Gas Freon)-Gas simplexcomburente
            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedP = -1
                Exit Sub
            ElseIf DNColl > 250 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf PsPeCo <= 10 Then
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub
            ElseIf DNColl <= 200 Then
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub
            ElseIf VolSeparatorColl <= 5000 Then
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub

            ElseIf VolSeparatorColl > 5000 Then
                ARI.CatPed = "Cat. 1"
                CatPedP = 1
                Exit Sub
            Else

            End If
        ElseIf Classific = 3 And Grp = 2 And Tens >= 0.5 Then
            'Gas Freon-Gas simplexcomburente
            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedP = -1
                Exit Sub
            ElseIf DNColl > 250 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf DNColl <= 32 Then
                ' Small collectors up to DN 32 are always "Art. 4.3" in this gas class. DN 0 from
                ' an unmatched connection lands here too.
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub
            ElseIf DNColl > 32 And DNColl <= 100 Then
                ' These DN sub-branches set only CatPedP and leave the category text unchanged.
                ' CheckPED writes the text from the combined grades anyway.
                If VolSeparatorColl <= 1000 Then
                    CatPedP = 0
                    Exit Sub
                ElseIf VolSeparatorColl > 1000 Then
                    CatPedP = 1
                Else
                End If
            ElseIf DNColl > 100 And DNColl <= 250 Then
                If VolSeparatorColl <= 1000 Then
                    CatPedP = 0
                    Exit Sub
                ElseIf VolSeparatorColl > 1000 And VolSeparatorColl <= 3500 Then
                    CatPedP = 1
                    Exit Sub
                Else
                    CatPedP = 2
                    Exit Sub

                End If
            ElseIf VolSeparatorColl <= 1000 Then
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub
            ElseIf VolSeparatorColl > 1000 And VolSeparatorColl <= 3500 Then
                ARI.CatPed = "Cat. 1"
                CatPedP = 1
                Exit Sub
            ElseIf VolSeparatorColl > 3500 And VolSeparatorColl <= 5000 Then
                ARI.CatPed = "Cat. 2"
                CatPedP = 2

                Exit Sub
            ElseIf VolSeparatorColl > 5000 Then
                ARI.CatPed = "Cat. 3"
                CatPedP = 3
            Else
            End If
        ElseIf Classific = 2 And Grp = 1 And Tens <= 0.5 Then
            'Liquidi pericolosi (solito glicole freddo)


            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf DNColl > 300 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf DNColl <= 25 Then
                ' For liquids, DN up to 25 is always "Art. 4.3", whatever the pressure.
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub
            ElseIf PsPeCo <= 10 Then
                If VolSeparatorColl <= 2000 Then
                    ARI.CatPed = "Art. 4.3"
                    CatPedP = 0
                    Exit Sub
                ElseIf VolSeparatorColl > 2000 Then
                    ARI.CatPed = "Cat. 1"
                    CatPedP = 1
                    Exit Sub
                Else
                End If
            Else
                If VolSeparatorColl <= 2000 Then
                    ARI.CatPed = "Art. 4.3"
                    CatPedP = 0
                    Exit Sub
                ElseIf VolSeparatorColl > 2000 Then
                    ARI.CatPed = "Cat. 2"
                    CatPedP = 2
                    Exit Sub
                Else
                End If
            End If
        ElseIf Classific = 2 And Grp = 1 And Tens >= 0.5 Then
            'Liquidi pericolosi (solito glicole freddo)

            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf DNColl > 300 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf DNColl <= 25 Then
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub
            ElseIf DNColl <= 100 And VolSeparatorColl <= 1000 Then
                ' Example: DN 50 at PsPrj 15 gives a product of 750, which is at most 1000, so it
                ' is Cat. 1.
                ARI.CatPed = "Cat. 1"
                CatPedP = 1
                Exit Sub
            ElseIf DNColl <= 100 And VolSeparatorColl > 1000 Then
                ARI.CatPed = "Cat. 2"
                CatPedP = 2
                Exit Sub
            ElseIf DNColl <= 350 And VolSeparatorColl <= 3500 Then
                ARI.CatPed = "Cat. 2"
                CatPedP = 2
                Exit Sub
            ElseIf DNColl <= 350 And VolSeparatorColl > 3500 Then
                ARI.CatPed = "Cat. 3"
                CatPedP = 3
            Else
            End If

        ElseIf Classific = 1 And Grp = 1 And Tens <= 0.5 Then
            'Liquidi  non pericolosi (solito glicole freddo ma non pericoloso)

            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf DNColl > 300 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf DNColl <= 25 Then
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub
            ElseIf VolSeparatorColl <= 2000 Then
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub
            ElseIf VolSeparatorColl > 2000 Then
                ARI.CatPed = "Cat. 1"
                CatPedP = 1
            Else
            End If
        ElseIf Classific = 1 And Grp = 1 And Tens >= 0.5 Then
            'Liquidi  non pericolosi (solito glicole freddo ma non pericoloso)

            If PsPeCo > 100 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf DNColl > 300 Then
                ARI.CatPed = "??"
                CatPedP = -1

                Exit Sub
            ElseIf DNColl <= 25 Then
                ARI.CatPed = "Art. 4.3"
                CatPedP = 0
                Exit Sub
            ElseIf DNColl <= 100 And VolSeparatorColl <= 1000 Then
                ARI.CatPed = "Cat. 1"
                CatPedP = 1
                Exit Sub
            ElseIf DNColl <= 100 And VolSeparatorColl > 1000 Then
                ARI.CatPed = "Cat. 2"
                CatPedP = 2
                Exit Sub
            ElseIf DNColl <= 350 And VolSeparatorColl <= 3500 Then
                ARI.CatPed = "Cat. 2"
                CatPedP = 2
                Exit Sub
            ElseIf DNColl <= 350 And VolSeparatorColl > 3500 Then
                ARI.CatPed = "Cat. 3"
                CatPedP = 3
            Else
            End If
        Else
        End If


    End Sub
    ' Routine to calculate the pressure at the requested temperature
    Public Shared Sub CalcPressFreon(ByVal Temp, ByVal Cost, ByVal Grado1, ByVal Grado2, ByVal Grado3)
        ' Cubic in Temp/100 with caller-supplied coefficients, scaled by 100. It stores the
        ' pressure at the starting temperature in PressFreonAbs.
        PressFreonAbs = (Cost + (Temp / 100) * Grado1 + (Temp / 100) ^ 2 * Grado2 + (Temp / 100) ^ 3 * Grado3) * 100
        Dim Result As Single
        Dim Temp2 As Single
        Temp2 = Temp
        ' Steps up by 0.1 until the pressure minus 1 reaches 1.15 times (PressFreonAbs - 1). As in
        ' CheckPED, the temperature that met it is the final value minus 0.1.
        Do
            Result = (Cost + (Temp2 / 100) * Grado1 + (Temp2 / 100) ^ 2 * Grado2 + (Temp2 / 100) ^ 3 * Grado3) * 100
            Temp2 = Temp2 + 0.1
        Loop Until Result - 1 >= (PressFreonAbs - 1) * 1.15
        TempMax = Temp2 - 0.1
        ' A negative TE overrides the search result with TE - 3.
        If ARI.TE < 0 Then TempMax = ARI.TE - 3
    End Sub

End Class
