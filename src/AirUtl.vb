' Computes the inlet moist-air state, air flows and specific heat of an air-side record, and the
' heat-exchange surfaces and ratios of a finned coil, writing results back into the same Aridata
' structure passed by reference. AirInDatCalc builds its results from the psychrometric helpers
' ARIAbsUmidity, ARIEnthalpy and ARIRelHum, which all rest on ARISatVaporPress. AriGeomCalc uses
' only geometry and material fields. GetTubFinCodes fills the material code numbers and their
' conductivity tables.
Imports System.Math

Public Class AirUtl


    ''' <summary>
    ''' Finds the humidity ratio X and enthalpy. If UR1I &gt; 0 it searches for the wet bulb T1wb in
    ''' five passes of ten steps from TM, each pass using a tenth of the previous step. For T1=20
    ''' the steps are 5, 0.5, 0.05, 0.005 and 0.0005. It then derives density, flows, outlet
    ''' enthalpy H2, face velocity and specific heat.
    ''' </summary>
    Public Shared Sub AirInDatCalc(ByRef ARI As AriType.Aridata)
        Dim CONTR As Integer
        Dim KDELTP As Single
        Dim VALT1 As Single
        Dim TM As Single
        Dim KTRAT As Integer

        ARI.Pbatter = ARI.PS

        If ARI.UR1I > 0 Then
            ARI.UR1 = ARI.UR1I
            VALT1 = ARI.T1
            TM = -30
            ' Keeps the starting point at least 2 degrees below T1, so the first step size KDELTP
            ' stays positive.
            If VALT1 - TM <= 2 Then TM = VALT1 - 30
            KDELTP = VALT1 - TM
            ARI.T1wb = TM

            For KTRAT = 1 To 5
                KDELTP = KDELTP / 10
                For CONTR = 1 To 10
                    ARI.T1wb = ARI.T1wb + KDELTP

                    ARI.X = CSng(ARIAbsUmidity(ARI.T1, ARI.T1wb, ARI.Pbatter))
                    ARI.EnthJ = CSng(ARIEnthalpy(ARI.T1, ARI.X))

                    ARI.X1 = ARI.X * 1000
                    ARI.J1 = ARI.EnthJ

                    ' Stepping past the target relative humidity undoes that step and sets CONTR =
                    ' 99 to end the inner loop. The next pass refines from the last value below
                    ' the target.
                    If ARIRelHum(ARI.T1, ARI.X, ARI.Pbatter) > ARI.UR1 Then
                        ARI.T1wb = ARI.T1wb - KDELTP
                        CONTR = 99
                    End If
                Next

            Next
            ' If every step overshot, T1wb is back at TM and no wet bulb was found. The routine
            ' flags PressedKey and returns, leaving the later fields unchanged.
            If ARI.T1wb = TM Then
                ARI.PressedKey = 10 'FOR BTN4
                Exit Sub
            End If

        End If

        ARI.X = CSng(ARIAbsUmidity(ARI.T1, ARI.T1wb, ARI.Pbatter))

        ARI.EnthJ = CSng(ARIEnthalpy(ARI.T1, ARI.X))

        ARI.X1 = ARI.X * 1000

        ' With neither relative humidity nor wet bulb given, X1 is forced negative so the next
        ' block treats the air as dry.
        If ARI.UR1I = 0 And ARI.T1wb = 0 Then ARI.X1 = -1

        If ARI.X1 < 0 Then

            ARI.X = 0
            ARI.X1 = 0
            ARI.EnthJ = CSng(ARIEnthalpy(ARI.T1, ARI.X))

        End If

        ARI.H1 = ARI.EnthJ * ARI.F4

        ' Ideal-gas density with a humidity correction. PS/1013.25 gives atmospheres. For
        ' PS=1013.25, T1=20 and X1=0: 28.9645/0.08205/293.15 ≈ 1.204.
        ARI.GAMMAU = CSng(ARI.PS / 1013.25 * 28.9645 / 0.08205 / (273.15 + ARI.T1) / (1 + 1.6078 * ARI.X1 / 1000))
        If ARI.IsSpecialGas <> 0 Then
            ARI.X1 = 0
            ARI.GAMMAU = ARI.SpecGasGam
        End If

        If ARI.IsSpecialCp <> 0 Then ARI.X1 = 0

        ARI.KGARIAU = ARI.QUEF * ARI.GAMMAU

        ARI.KGARIAS = ARI.KGARIAU / (1 + ARI.X1 / 1000)

        ARI.GAMMASEC = ARI.GAMMAU / (1 + ARI.X1 / 1000)

        ' Either the volume flow QUEF or the dry mass flow WA60 is the input. A positive QUEF
        ' drives WA60, otherwise QUEF is back-computed from WA60.
        If ARI.QUEF > 0 Then ARI.WA60 = CSng(ARI.KGARIAS / 3.6) Else ARI.QUEF = CSng(ARI.WA60 / ARI.GAMMASEC * 3.6)
        ' When a wet bulb was given instead of a relative humidity, the resulting relative
        ' humidity is stored as UR and UR1.
        If ARI.UR1I = 0 And ARI.T1wb > 0 Then
            ARI.J1 = ARI.EnthJ

            ARI.UR = CSng(ARIRelHum(ARI.T1, ARI.X, ARI.Pbatter))

            ARI.UR1 = ARI.UR
        End If

        ARI.WA = ARI.WA60 / 1000

        ' QT = 0 means no duty was given. It is derived from the outlet state UDB/URH: vapour
        ' pressure, then humidity ratio 0.62198·pv/(PS−pv), then enthalpy J2.
        If ARI.QT = 0 Then

            Dim PREX As Single
            PREX = ARI.URH / 100 * ARISatVaporPress(ARI.UDB)

            ARI.X2 = CSng(0.62198 * PREX / (ARI.PS - PREX))

            If ARI.X2 < 0 Then ARI.X2 = 0
            ARI.J2 = CSng(ARIEnthalpy(ARI.UDB, ARI.X2))

            ARI.QT = (ARI.H1 - ARI.J2 * ARI.F4) * ARI.WA60
        End If

        Dim ESPO As Single
        ESPO = 1.2

        If ARI.IsSpecialGas <> 0 Then ESPO = ARI.SpecGasGam


        ' A spray coil raises the air enthalpy by the duty per unit mass flow, and any other coil
        ' lowers it.
        If ARI.IsSprayCoil <> 0 Then
            ARI.H2 = ARI.H1 + ARI.QT / ARI.WA60
        Else
            ARI.H2 = ARI.H1 - ARI.QT / ARI.WA60
        End If

        ' QA uses the fixed density ESPO, not the computed GAMMAU.
        ARI.QA = ARI.WA60 / ESPO

        ' H and L are divided by 1000000, so the face area comes out in square units of a thousand
        ' times their length unit.
        ARI.SEZFRONT = ARI.H * ARI.L / 1000000
        ARI.VA = ARI.QA / ARI.SEZFRONT / 1000

        ' Moist-air specific heat 0.24 + 0.44·x, scaled by F4. The special gas and special Cp
        ' flags override it in that order, so the special Cp wins when both are set.
        ARI.CP = CSng((0.24 + 0.44 * ARI.X1 / 1000) * ARI.F4)

        If ARI.IsSpecialGas <> 0 Then ARI.CP = ARI.SpecGasCP * ARI.F4
        If ARI.IsSpecialCp <> 0 Then ARI.CP = -AirUt2.DecP(ARI.Dati.TBU1) * ARI.F4

        ARI.CPG = ESPO * ARI.CP

    End Sub

    Public Shared Function CtoF(ByVal T As Single)

        Return (T * 1.8 + 32)
    End Function
    ''' <summary>
    ''' Moist-air enthalpy per unit dry air. For T=20 and X=0.01: 4.8 + 606.2·0.01 ≈ 10.86.
    ''' </summary>
    Public Shared Function ARIEnthalpy(ByVal T As Single, ByVal X As Single)

        Return (0.24 * T + (597 + 0.46 * T) * X)
    End Function
    Public Shared Function FtoC(ByVal TempFaren As Single)

        Return (TempFaren - 32) / 1.8
    End Function

    ''' <summary>
    ''' Derives the inner area AI, primary area AP, fin area ASUP, total AO and their ratio B. It
    ''' also derives fin radii XE/XB, their difference W and ratio RR, the wall resistance RT and
    ''' the tolerance factor TOLER. SPIR replaces several plate-fin formulas with spiral-fin ones.
    ''' </summary>
    Public Shared Sub AriGeomCalc(ByRef ARI As AriType.Aridata)
        Dim KFIN As Single
        ARI.AI = ARI.DI * ARI.RealTotNT * ARI.LT / 318344
        ARI.AF = ARI.L * ARI.H / 1000000

        If ARI.SPIR <> 0 Then
            ARI.YR = ARI.YN * ARI.DN / ARI.DiamE

            ARI.YF = ARI.YR
        End If

        ' The tube outer surface minus the part covered by the NF fin collars.
        ARI.AP = ARI.PI / 1000000 * (ARI.RealTotNT * ARI.DiamE * ARI.LT - ARI.RealTotNT * ARI.NF * ARI.YF * (ARI.DiamE - 2 * ARI.LC))

        If ARI.SPIR <> 0 Then ARI.AP = ARI.PI / 1000000 * ARI.DiamE * ARI.TotNT * (ARI.LT - ARI.NF * ARI.YR)
        If ARI.NF = 0 Then ARI.ASUP = 0 Else ARI.ASUP = ARI.NF * (2 * ARI.LF * ARI.LD - ARI.PI / 2 * ARI.NH * (ARI.DiamE + 2 * ARI.YF) ^ 2 + ARI.PI * (ARI.DiamE + 2 * ARI.YF) * (ARI.NH - ARI.RealTotNT) * ARI.LC) / 1000000

        If ARI.SPIR <> 0 Then ARI.ASUP = ARI.PI / 1000000 * ARI.NF * ARI.TotNT * (ARI.DN * (ARI.DN - ARI.DiamE) + (ARI.DF ^ 2 - ARI.DN ^ 2) / 2 + ARI.DF * ARI.YE)
        ARI.AB = ARI.PI * ARI.DiamE * ARI.TotNT * ARI.NF * ARI.YF / 1000000
        ARI.AO = ARI.AP + ARI.ASUP

        ARI.B = ARI.AO / ARI.AI
        ' Equivalent fin radius from the face area per tube. It is widened by 1.1 for half rows
        ' and replaced by DF/2 for spiral fins.
        ARI.XE = CSng(Sqrt(ARI.LF * ARI.LD / (ARI.PI * ARI.RealTotNT)))

        If ARI.HalfRow Then ARI.XE = CSng(ARI.XE * 1.1)
        If ARI.SPIR Then ARI.XE = ARI.DF / 2

        ARI.XB = (ARI.DiamE + 2 * ARI.YF) / 2
        If ARI.SPIR Then ARI.XB = ARI.DiamE / 2

        ARI.W = ARI.XE - ARI.XB

        ARI.RR = ARI.XE / ARI.XB

        ' The tube wall conduction resistance is referred to the outer area through B.
        ARI.RT = CSng(ARI.B * ARI.DI / (2000 * ARI.KT) * Log(ARI.DiamE / ARI.DI))

        ' Fins whose KF is below 30 get the smaller area weight in TOLER.
        If ARI.KF < 30 Then KFIN = 0.003 Else KFIN = 0.006

        ARI.TOLER = 1 + ARI.PowerTolerPerc / 100 * (1 + KFIN * ARI.AO / ARI.AF)
    End Sub
    ''' <summary>
    ''' Returns pressure in atmospheres times 1013.25, the same unit as PS. It uses exponential fits
    ''' above 150 and below 4, and a polynomial-exponent correlation in between.
    ''' </summary>
    Public Shared Function ARISatVaporPress(ByVal T As Single)
        ' SATURATED VAPOR PRESSURE IS COMPUTED AT DRY BULB TEMPERATURE

        Dim psp As Double
        Dim A As Single
        Dim B As Single
        Dim psipres As Single
        Dim TKK As Single
        Dim tfreez As Double
        Dim epsp As Single
        If T > 150 Then
            A = 12.7012
            B = 4717.06

            psipres = Exp(A - B / (T + 273)) * 1013.25

            Return (psipres)

        End If

        If T < 4 Then
            A = 17.35
            B = 6140

            psipres = Exp(A - B / (T + 273)) * 1013.25

            Return (psipres)
        End If

        TKK = T + 273.15
        tfreez = 647.27 - TKK
        epsp = -tfreez / TKK * (3.2437814 + 0.00586826 * tfreez + 0.0000000117024 * tfreez ^ 3) / (1 + 0.00218785 * tfreez)
        psp = Pow(10, epsp) * 218.167

        psipres = psp * 1013.25
        Return (psipres)

    End Function
    ''' <summary>
    ''' Vapour partial pressure from the humidity ratio, divided by the saturation pressure at T.
    ''' </summary>
    Public Shared Function ARIRelHum(ByVal T As Single, ByVal X As Single, ByVal Pbatter As Single)
        'RELATIVE HUMIDITY (%)

        Dim PSP As Single
        Dim PV As Single

        PSP = CSng(ARISatVaporPress(T))
        PV = CSng(Pbatter * X / (0.62198 + X))

        Return (100 * PV / PSP)

    End Function
    ''' <summary>
    ''' Starts from the saturation humidity ratio at the wet bulb, then corrects it with a heat
    ''' balance between the dry and wet bulb temperatures.
    ''' </summary>
    Public Shared Function ARIAbsUmidity(ByVal TS As Single, ByVal TBU As Single, ByVal Pbatter As Single)
        ' ABSOLUTE HUMIDITY BY DRY AND WET BULB TEMPERATURE (TEMPERATURES MUST BE IN DEGREES CELSUIS)
        Dim PSPV As Single
        Dim FX As Single
        Dim CX As Double

        PSPV = CSng(ARISatVaporPress(TBU))
        FX = CSng(0.62198 * PSPV / (Pbatter - PSPV))
        CX = (FX * (607.22 + 0.444 * TBU - TBU) - 0.24 * (TS - TBU)) / (607.22 + 0.444 * TS - TBU)

        Return (CX)

    End Function

    ''' <summary>
    ''' The conductivity arrays are reallocated with bounds 0 to 10 and indexed by the code numbers
    ''' 1 to 9 set below.
    ''' </summary>
    Public Shared Sub GetTubFinCodes(ByRef ARI As AriType.Aridata)
        ReDim ARI.FinCod.ConducFin(10)
        ReDim ARI.TubCod.ConducTub(10)

        ARI.FinCod.alumin = 1
        ARI.FinCod.Cu = 2
        ARI.FinCod.CuSn = 3
        ARI.FinCod.Aluver = 4
        ARI.FinCod.AlMg = 5
        ARI.FinCod.Fe = 6
        ARI.FinCod.FeZn = 7
        ARI.FinCod.Aisi304 = 8
        ARI.FinCod.Aisi316 = 9

        ARI.TubCod.Cu = 1
        ARI.TubCod.CuSn = 2
        ARI.TubCod.CuNi10 = 3
        ARI.TubCod.CuNi30 = 4
        ARI.TubCod.Fe = 5
        ARI.TubCod.FeZn = 6
        ARI.TubCod.Aisi304 = 7
        ARI.TubCod.Aisi316 = 8
        ARI.TubCod.alum = 9

        ARI.FinCod.ConducFin(ARI.FinCod.alumin) = 222
        ARI.FinCod.ConducFin(ARI.FinCod.Cu) = 338
        ARI.FinCod.ConducFin(ARI.FinCod.CuSn) = 338
        ARI.FinCod.ConducFin(ARI.FinCod.Aluver) = 222
        ARI.FinCod.ConducFin(ARI.FinCod.AlMg) = 222
        ARI.FinCod.ConducFin(ARI.FinCod.Fe) = 51.8
        ARI.FinCod.ConducFin(ARI.FinCod.FeZn) = 51.8
        ARI.FinCod.ConducFin(ARI.FinCod.Aisi304) = 16.2
        ARI.FinCod.ConducFin(ARI.FinCod.Aisi316) = 16.2

        ARI.TubCod.ConducTub(ARI.TubCod.Cu) = 338
        ARI.TubCod.ConducTub(ARI.TubCod.CuSn) = 338
        ARI.TubCod.ConducTub(ARI.TubCod.CuNi10) = 44.9
        ARI.TubCod.ConducTub(ARI.TubCod.CuNi30) = 29.4
        ARI.TubCod.ConducTub(ARI.TubCod.Fe) = 51.8
        ARI.TubCod.ConducTub(ARI.TubCod.FeZn) = 51.8
        ARI.TubCod.ConducTub(ARI.TubCod.Aisi304) = 16.2
        ARI.TubCod.ConducTub(ARI.TubCod.Aisi316) = 16.2
        ARI.TubCod.ConducTub(ARI.TubCod.alum) = 222

    End Sub
End Class
