' Works out the operating point of an air coil, prepares the moist-air inlet state, and then hands
' the work to one of the calc4105, calc4106, calc4108 or calc4109 routines. AriCalc fills the
' shared Aridata record with temperatures, geometry and constants. It then runs Converter,
' AriGeomCalc and AirInDatCalc in that order, and picks a solver from FluidoInt, IsSprayCoil and
' the inlet state. Every stage reports failure by setting PressedKey to 10, and AriCalc checks
' that flag between stages.
Imports TelleRix.AirUtl
Imports TelleRix.AriType
Public Class Eurovent

    Public Shared Sub AriCalc(ByRef ARI As Aridata)
        '
        '----------------------------------------------------------------------------
        '   AIRCOOLING-10 - ARICALC - CALLS PROGRAMS DEPENDING ON HEAT EXCH.
        '   TYPE
        '----------------------------------------------------------------------------
        '
        ARI.KCAL = ARI.ReqPowerKcalh
        ' For FluidoInt 3 only DeltaTDrop is taken off TE, with a 0.1 minimum drop, so the outlet
        ' stays just below TE.
        If ARI.FluidoInt = 3 Then
            If ARI.DeltaTDrop > 0 Then
                ARI.TempCondOut = ARI.TE - ARI.DeltaTDrop
            Else
                ARI.TempCondOut = ARI.TE - 0.1
            End If
            ARI.TempEvapoInlet = ARI.TE
        Else
            ' Example: TE 40, EnvelopDrop 2 and DeltaTDrop 1 give a TempCondOut of 37.
            ARI.TempCondOut = ARI.TE - ARI.EnvelopDrop - ARI.DeltaTDrop
            ARI.TempEvapoInlet = ARI.InletSaturTemp + ARI.DeltaTDrop
        End If
        ARI.LT = ARI.IA
        ARI.H = ARI.QuotB
        ARI.DI = ARI.CoilTubeDiamIn
        ARI.T2 = ARI.T2Reqrd
        ARI.StandardCalc = -1
        ARI.Program = "410-6"
        ARI.WhatCp = 1
        ARI.OutImperial = 0
        ' f3 is seconds per hour and F4 is kJ per kcal; later code uses F4 to turn kcal enthalpies
        ' and specific heats into kJ.
        ARI.f3 = 3600
        ARI.F4 = 4.1868
        ARI.PI = 3.1416
        ARI.SPIR = 0
        ' A "/CAT" anywhere in the command arguments turns on catalogue mode.
        If InStr(ARI.CommandArgs, "/CAT") <> 0 Then
            ARI.CATALOGO = -1
        Else
            ARI.CATALOGO = 0
        End If
        Calc6.Converter(ARI)
        ' PressedKey 10 is the abort signal, so no later stage runs once an earlier one has
        ' failed.
        If ARI.PressedKey = 10 Then Exit Sub
        Call AriGeomCalc(ARI)
        Call AirInDatCalc(ARI)
        If ARI.PressedKey = 10 Then Exit Sub
        ARI.IsSpecialGas = 0
        ' Catalogue mode stops once the inlet air is prepared and leaves an error code for the
        ' caller to act on.
        If ARI.CATALOGO <> 0 Then
            ARI.Program = "410-6"
            ARI.ErCode = "041"
            ARI.ErMesg = "Call CATALOGO4106"
            ARI.PressedKey = 10
            Exit Sub
        End If
        '
        If ARI.IsSprayCoil <> 0 Then
            '     CALL PROGRAM FOR ADIABATIC EVAPORATIVE CONDENSER
            If ARI.FluidoInt >= 5 Or ARI.FluidoInt = 2 Then
                ARI.Program = "410-9"
                CalcEuro2.calc4109(ARI)
            Else
                ARI.Program = "410-6"
                CalcEuro3.calc4106(ARI)
                ARI.WW = ARI.WW * 1000
            End If
        Else
            '
            '   STANDARD CALCULATION
            '
            If ARI.T1 > ARI.TW1 And ARI.T1 < 280 And ARI.X1 > 0 Then
                If ARI.FluidoInt >= 5 Or ARI.FluidoInt = 2 Then
                    ARI.Program = "410-9"
                    CalcEuro2.calc4109(ARI)
                    ' When ACD is more than 98% of AC, for example 99 against 100, the run is
                    ' repeated with the fallback routine.
                    If ARI.ACD / ARI.AC * 100 > 98 Then
                        ARI.Program = "410-8"
                        CalcEuro4.calc4108(ARI)
                    End If
                Else
                    ARI.Program = "410-6"
                    CalcEuro3.calc4106(ARI)
                    ARI.WW = ARI.WW * 1000
                    If (ARI.ACD / ARI.AC * 100) > 98 Then
                        ARI.Program = "410-5"
                        CalcEuro5.calc4105(ARI)
                    End If
                End If
            Else
                ' Inlet air that is not warmer than TW1, is at 280 or above, or is dry goes
                ' straight to the fallback routine.
                If ARI.FluidoInt >= 5 Or ARI.FluidoInt = 2 Then
                    ARI.Program = "410-8"
                    CalcEuro4.calc4108(ARI)
                Else
                    ARI.Program = "410-5"
                    CalcEuro5.calc4105(ARI)
                End If
            End If
        End If
        ' Parallel or cross flow is accepted only from calc4105, and any other result is flagged
        ' as an error.
        If ARI.PARALLEL Or ARI.CROSS Then
            If Not (ARI.Program = "410-5") Then
                ARI.ErMesg = "USE COUNTERFLOW"
                ARI.PressedKey = 10
            End If
        End If
    End Sub
    Public Shared Sub AirInDatCalc(ByRef ARI As Aridata)
        '
        '-----------------------------------------------------------------------
        '    AIRCOOLING-10 SUBROUTINE AIRINDATCALC
        '-----------------------------------------------------------------------
        Dim I, J As Integer
        Dim DTBU, TD, TSUP As Single
        ARI.Pbatter = ARI.PS
        ' With a relative humidity given, the wet-bulb temperature is searched for by raising it
        ' until the computed humidity passes UR1.
        If ARI.UR1I > 0 Then
            ARI.UR1 = ARI.UR1I
            ' The search starts at -30, or at T1 - 30 when T1 is within 2 degrees of -30.
            TD = ARI.T1 : TSUP = -30 : If (TD - TSUP) <= 2 Then TSUP = TD - 30
            DTBU = TD - TSUP
            ARI.T1wb = TSUP
            ' Each pass makes the step ten times finer: for T1 20 the range is 50, so the steps
            ' are 5, 0.5, 0.05, 0.005 and 0.0005.
            For I = 1 To 5
                DTBU = DTBU / 10
                For J = 1 To 10
                    ARI.T1wb = ARI.T1wb + DTBU
                    ARI.X = ARIAbsUmidity(ARI.T1, ARI.T1wb, ARI.Pbatter)
                    ARI.EnthJ = ARIEnthalpy(ARI.T1, ARI.X)
                    ARI.X1 = ARI.X * 1000
                    ARI.J1 = ARI.EnthJ
                    If ARIRelHum(ARI.T1, ARI.X, ARI.Pbatter) > ARI.UR1 Then
                        ARI.T1wb = ARI.T1wb - DTBU
                        ' Stepping back one step and setting J to 99 ends the inner loop, and the
                        ' next pass resumes below the crossing.
                        J = 99
                    End If
                Next J
            Next I
            ' If the search never moved above its start, no wet-bulb value was found and the
            ' calculation is aborted.
            If ARI.T1wb = TSUP Then
                ARI.PressedKey = 10
                Exit Sub
            End If
        End If
        ARI.X = ARIAbsUmidity(ARI.T1, ARI.T1wb, ARI.Pbatter)

        ARI.EnthJ = ARIEnthalpy(ARI.T1, ARI.X)
        ARI.X1 = ARI.X * 1000

        ' With neither humidity nor wet-bulb given, the air is taken as dry, with X set to 0.
        If ARI.UR1I = 0 And ARI.T1wb = 0 Then ARI.X1 = -1
        If ARI.X1 < 0 Then ARI.X = 0 : ARI.X1 = 0 : ARI.EnthJ = ARIEnthalpy(ARI.T1, ARI.X)
        ARI.H1 = ARI.EnthJ * ARI.F4
        ' Ideal-gas density of moist air: pressure in atm times 28.9645 over R and T, corrected by
        ' the air-to-water molar mass ratio 1.6078.
        ARI.GAMMAU = ARI.PS / 1013.25 * 28.9645 / 0.08205 / (273.15 + ARI.T1) / (1 + 1.6078 * ARI.X1 / 1000)
        If ARI.IsSpecialGas <> 0 Then ARI.X1 = 0 : ARI.GAMMAU = ARI.SpecGasGam

        If ARI.IsSpecialCp <> 0 Then ARI.X1 = 0

        ARI.KGARIAU = ARI.QUEF * ARI.GAMMAU
        ARI.KGARIAS = ARI.KGARIAU / (1 + ARI.X1 / 1000)
        ARI.GAMMASEC = ARI.GAMMAU / (1 + ARI.X1 / 1000)
        ' Either the volume flow QUEF or the dry-air mass flow WA60 is given, and the other is
        ' derived from it.
        If ARI.QUEF > 0 Then ARI.WA60 = ARI.KGARIAS / 3.6 : GoTo 3186
        ARI.QUEF = ARI.WA60 / ARI.GAMMASEC * 3.6
        '
        '----------------------------------------------------------------------------
        '   AIRCOOLING-10 - AIRINDATCALC - COMPUTING OF QT,H1,H2....
        '----------------------------------------------------------------------------
        '
3186:
        If ARI.UR1I = 0 And ARI.T1wb > 0 Then : ARI.J1 = ARI.EnthJ : ARI.UR = ARIRelHum(ARI.T1, ARI.X, ARI.Pbatter) : ARI.UR1 = ARI.UR : End If
        ARI.WA = ARI.WA60 / 1000
        ' A QT that is not zero is kept; otherwise the duty comes from the outlet state given by
        ' UDB and URH.
        If ARI.QT <> 0 Then GoTo 3130
        Dim PS2 As Single = ARI.URH / 100 * ARISatVaporPress(ARI.UDB)
        ' Humidity ratio from vapour pressure, using the water-to-air molar mass ratio 0.62198,
        ' with negatives clamped to 0.
        ARI.X2 = 0.62198 * PS2 / (ARI.PS - PS2)
        If ARI.X2 < 0 Then ARI.X2 = 0
        ARI.J2 = ARIEnthalpy(ARI.UDB, ARI.X2)
        ARI.QT = (ARI.H1 - ARI.J2 * ARI.F4) * ARI.WA60

3130:
        Dim IGAM As Single = 1.2
        If ARI.IsSpecialGas <> 0 Then IGAM = ARI.SpecGasGam
        ' A spray coil adds QT to the air enthalpy, and any other coil removes it.
        If ARI.IsSprayCoil <> 0 Then
            ARI.H2 = ARI.H1 + ARI.QT / ARI.WA60
        Else
            ARI.H2 = ARI.H1 - ARI.QT / ARI.WA60

        End If
        ARI.QA = ARI.WA60 / IGAM

        ' Face area is H times L scaled down by 1e6, and VA is the face velocity taken from QA.
        ARI.SEZFRONT = ARI.H * ARI.L / 1000000
        ARI.VA = ARI.QA / ARI.SEZFRONT / 1000
        '-------------------------------------------
        '     CP
        '-------------------------------------------
        ARI.CP = (0.24 + 0.44 * ARI.X1 / 1000) * ARI.F4
        ' Special gas and special Cp settings replace the moist-air specific heat, and CPG
        ' multiplies the result by IGAM.
        If ARI.IsSpecialGas <> 0 Then ARI.CP = ARI.SpecGasCP * ARI.F4
        If ARI.IsSpecialCp <> 0 Then ARI.CP = -AirUt2.DecP(ARI.Dati.TBU1) * ARI.F4
        ARI.CPG = IGAM * ARI.CP

    End Sub
End Class
