Option Strict Off
Imports System
Imports System.Math

Partial Public Class Calc3

    '<=        Terms of independent variable         =>
    '<= First the liquid glycol properties are      =>
    '<= computed as a function of temperature as    =>
    '<= POLYNOMIAL APPROX. OF 2ND DEGREE IN (tx-t1) =>
    '<= OR POLYNOM.1ST DEGREE IN -LOG(P-Pc),        =>
    '<= then, this value is used as an independent =>
    '<= variable term to obtain concentration       =>
    '<= dependent properties with a polynomial of   =>
    '<= 2ND degree in ( x - x1).                    =>

    '<=       tx, Temperature in C,                =>
    '<=       P, Pressure in Pa,                   =>
    '<=       Pc, Pressure in Pa at(critical)      =>
    '<=           Temperature                      =>
    '<= for Type-3 fluid(like NH3, X=P-Pc)         =>

    '<=       X, Centesimal concentration          =>

    '<=      x1, Indipendent variable term         =>
    '<=          (percentage concentration)        =>

    '<=      t1, Indipendent variable term         =>
    '<=          as a temperature value            =>
    '<=   such as temperature, pressure,-log(P-Pc)=>


    ' ' '================================================================
    ' ' '=  LIQUID PROPERTIES  OF HEAT TRANSFER AND REFRIGERATING FLUIDS = 
    ' ' '================================================================

    Public Shared Sub FluidProps(ByRef Gly As AriType.GlycolData)
        Dim X, Y, Z, XA, XB, XC As Single
        Dim T1, T2, T3, X1, X2, X3 As Single
        Dim TABLE(6), cl(6), TFREEZ(6), SCAMBIO(6) As Single
        Dim PESOSP(3, 3), CALLIQ(3, 3), CONDUT(3, 3), VISCOS(3, 3) As Single
        Dim TABMAX, TABMAT, INT_, ITMED, IPCL, IPERCL, I, J, JJ, KK As Integer
        Dim BLOB6, BLOB7, BLOB8, BLOB9, BLOB10 As Single

        ' FluidProps fills VIS, PesoSpecif, LiqConductiv and CalSpecif at TMED from fluids.dat.
        ' ErMesg is cleared first, so an empty message on return means success. On any error the
        ' property fields keep their earlier values.
        Gly.ErMesg = ""

        'reading the liquid type
        OpenFluids()

        ' Record 1 holds the fluid count, so fluid n's index entry is record n + 1.
        If Gly.FluidoInt < 1 Or Gly.FluidoInt > AriType.NumOfFluids Then
            Gly.ErMesg = "liquid type"
            Exit Sub
        End If

        FileGet(112, AriType.fl, Gly.FluidoInt + 1)

        ' V6 of the index entry is the first record of the fluid's data, and zero marks a fluid
        ' without data.
        AriType.FluidStart = CInt(Val(AriType.fl.V6)) 'starting record of the considered fluid

        Gly.FluidNam = AriType.fl.V1 + AriType.fl.F4 + AriType.fl.V2 + AriType.fl.F5 + AriType.fl.V3

        If AriType.FluidStart = 0 Then
            Gly.ErMesg = "liquid type"
            Exit Sub
        End If

        ' The start record is read only to position the file. FileGet with -1 reads the next
        ' record, so the next two reads take the table type and then INT_ from C1.
        FileGet(112, AriType.fl, AriType.FluidStart)

        FileGet(112, AriType.fl, -1)

        TABMAX = CInt(Val(AriType.fl.C1))

        'tabmax indica modalita di calcolo delle proprietà
        Gly.TABLETYPE = TABMAX

        FileGet(112, AriType.fl, -1)

        INT_ = CInt(Val(AriType.fl.C1))

        'if     tabmax=1 property concentr dependent og glycols
        'if     tabmax=2 property temperature dependent (cfr. Russian formulas)
        'if     tabmax=3 property temperature dependent (NH3, SO2, CO2)
        'if     tabmax=4 property temperature dependent REFRIGERATING FLUIDS

        '((((((((((((((((((((((((((((((((((((((((((((((((((((((((((((
        If TABMAX = 1 Then
            'polynomial approx. of 2nd degree in (tx-t1) of the pure fluid

            FileGet(112, AriType.fl, -1)

            ' C2 gives how many of V1 to V6 are filled. It must be 3 to 6, because three points
            ' are needed and TABLE holds six.
            TABMAT = CInt(Val(AriType.fl.C2))

            TABLE(1) = Val(AriType.fl.V1) : TABLE(2) = Val(AriType.fl.V2)
            TABLE(3) = Val(AriType.fl.V3)
            TABLE(4) = CSng(Val(AriType.fl.V4))
            TABLE(5) = CSng(Val(AriType.fl.V5))
            TABLE(6) = CSng(Val(AriType.fl.V6))

            ' Temperatures must ascend. Outside the first and last listed value the routine stops
            ' with "Liquid Temp.".
            If Gly.TMED < TABLE(1) Or Gly.TMED > TABLE(TABMAT) Then
                Gly.ErMesg = "Liquid Temp."
                Exit Sub
            End If

            ' The window of three points starts one below the interval holding TMED, clamped to
            ' the table ends. For example, with -20, -10, 0, 10, 20, 30 and TMED 5, ITMED is 2 and
            ' the window is -10, 0, 10.
            ITMED = 1
            'jvalori della temperatura entro i limiti
            If TABMAT >= 4 Then If Gly.TMED > TABLE(3) Then ITMED = 2
            If TABMAT >= 5 Then If Gly.TMED > TABLE(4) Then ITMED = 3
            If TABMAT >= 6 Then If Gly.TMED > TABLE(5) Then ITMED = 4

            T1 = TABLE(ITMED)
            T2 = TABLE(ITMED + 1)
            T3 = TABLE(ITMED + 2)


            'The values of the liquid temp must be within the limits
            'loc_jvalori della temperatura
            FileGet(112, AriType.fl, -1)

            IPCL = CInt(Val(AriType.fl.C2))

            cl(1) = Val(AriType.fl.V1)
            cl(2) = Val(AriType.fl.V2)
            cl(3) = Val(AriType.fl.V3)
            cl(4) = CSng(Val(AriType.fl.V4))
            cl(5) = CSng(Val(AriType.fl.V5))
            cl(6) = CSng(Val(AriType.fl.V6))

            ' The concentration grid gets the same range check and window choice as the
            ' temperature grid, over its IPCL points.
            If Gly.PERC < cl(1) Or Gly.PERC > cl(IPCL) Then
                Gly.ErMesg = "Liquid Concentr."
                Exit Sub
            End If

            'values of the concentration (the pure fluid)
            'loc_2pvalori della concentrazione
            IPERCL = 1
            If IPCL >= 4 Then If Gly.PERC > cl(3) Then IPERCL = 2
            If IPCL >= 5 Then If Gly.PERC > cl(4) Then IPERCL = 3
            If IPCL >= 6 Then If Gly.PERC > cl(5) Then IPERCL = 4

            X1 = cl(IPERCL)
            X2 = cl(IPERCL + 1)
            X3 = cl(IPERCL + 2)

            'temperatura di congelamento per ogni concentrazione
            FileGet(112, AriType.fl, -1)

            ' This row holds one freezing temperature per tabulated concentration.
            TFREEZ(1) = CSng(Val(AriType.fl.V1))
            TFREEZ(2) = CSng(Val(AriType.fl.V2))
            TFREEZ(3) = CSng(Val(AriType.fl.V3))
            TFREEZ(4) = CSng(Val(AriType.fl.V4))
            TFREEZ(5) = CSng(Val(AriType.fl.V5))
            TFREEZ(6) = CSng(Val(AriType.fl.V6))

            X = TFREEZ(IPERCL)
            Y = TFREEZ(IPERCL + 1)
            Z = TFREEZ(IPERCL + 2)

            XA = X1
            XB = X2
            XC = X3

            ' This fits a quadratic through the three points in Newton form about the middle one.
            ' BLOB9 is the second divided difference and BLOB7 the slope at XB. For example,
            ' concentrations 10, 20, 30 with freezing temperatures -5, -10, -16 give -12.875 at
            ' PERC 25. Equal grid values divide by zero.
            BLOB10 = Gly.PERC - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10

            ' Both TU and TE are checked against the freezing temperature at PERC; only table type
            ' 1 has this check.
            If Gly.TU < BLOB6 Or Gly.TE < BLOB6 Then

                'The values of the liquid temp must be within the limits

                Gly.ErMesg = "FREEZING"
                Exit Sub
            End If

            'valori per ogni concentrazione ed ogni temperatura
            Seek(112, Loc(112) + 4)

            ' Loc is the last record read, so the Seek above skips three records before the data.
            ' The data block holds IPCL × TABMAT records, concentration outer and temperature
            ' inner. Every record is read to stay in step, but only the 3 × 3 block around the two
            ' windows is kept.
            For I = 1 To IPCL
                JJ = I - IPERCL + 1 ' coeff. of concentr. polun .

                For J = 1 To TABMAT
                    FileGet(112, AriType.fl, -1)
                    KK = J - ITMED + 1
                    If JJ >= 1 And JJ <= 3 And KK >= 1 And KK <= 3 Then
                        ' V1 to V4 feed PesoSpecif, CalSpecif, LiqConductiv and VIS respectively.
                        PESOSP(JJ, KK) = Val(AriType.fl.V1)
                        CALLIQ(JJ, KK) = Val(AriType.fl.V2)
                        CONDUT(JJ, KK) = Val(AriType.fl.V3)
                        VISCOS(JJ, KK) = Val(AriType.fl.V4)
                    End If
                Next J
            Next I

            'polynomial approx. of 2nd degree in (X-X1) of the pure fluid
            'polu di 2 ø grado in (x-x1) del fluido puro 

            'calcolo della viscosita'
            For KK = 1 To 3
                ' Viscosity is interpolated in its logarithm and exponentiated at the end, so
                ' every tabulated value must be positive.
                X = CSng(Math.Log(VISCOS(1, KK)))
                Y = CSng(Math.Log(VISCOS(2, KK)))
                Z = CSng(Math.Log(VISCOS(3, KK)))

                XA = X1
                XB = X2
                XC = X3

                BLOB10 = Gly.PERC - XB
                BLOB8 = Y
                BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
                BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
                BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
                SCAMBIO(KK) = BLOB6
            Next KK

            ' In this second stage, the three values at PERC, one per window temperature, are
            ' interpolated in temperature at TMED.
            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10

            Gly.VIS = Exp(BLOB6)

            'cALCOLO DEL PESO SPECIFICO DEL FLUIDO

            For KK = 1 To 3
                X = PESOSP(1, KK)
                Y = PESOSP(2, KK)
                Z = PESOSP(3, KK)

                XA = X1
                XB = X2
                XC = X3

                BLOB10 = Gly.PERC - XB
                BLOB8 = Y
                BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
                BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
                BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
                SCAMBIO(KK) = BLOB6
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10

            Gly.PesoSpecif = BLOB6

            'calcolo della conducibilita termica
            For KK = 1 To 3
                X = CONDUT(1, KK)
                Y = CONDUT(2, KK)
                Z = CONDUT(3, KK)

                XA = X1
                XB = X2
                XC = X3

                BLOB10 = Gly.PERC - XB
                BLOB8 = Y
                BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
                BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
                BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
                SCAMBIO(KK) = BLOB6
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10

            Gly.LiqConductiv = BLOB6

            'calcolo del calore specifico
            For KK = 1 To 3
                X = CALLIQ(1, KK)
                Y = CALLIQ(2, KK)
                Z = CALLIQ(3, KK)

                XA = X1
                XB = X2
                XC = X3

                BLOB10 = Gly.PERC - XB
                BLOB8 = Y
                BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
                BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
                BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
                SCAMBIO(KK) = BLOB6
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10

            Gly.CalSpecif = BLOB6

        End If
        '((((((((((((((((((((((((((((((((((((((((((((((((((((((((((((

        ' ' '1=%          ='concentration' dependent fluids,
        ' ' '3=t,Pc,X     ='temperature and solubility'di
        ' ' '                pendent fluids (NH3,SO2,CO2),
        ' ' '4=p,X        ='temperature and concentaration'
        ' ' '                dependent REFRIG. FLUIDS

        'polynomial approximation of 2nd degree in (tx-t1)
        'of the pure fluid

        If TABMAX = 2 Then

            ' Type 2 reads like type 1 with a single concentration: there is no concentration row
            ' and no freezing check.
            FileGet(112, AriType.fl, -1)

            TABMAT = CInt(Val(AriType.fl.C2))

            TABLE(1) = Val(AriType.fl.V1)
            TABLE(2) = Val(AriType.fl.V2)
            TABLE(3) = Val(AriType.fl.V3)
            TABLE(4) = CSng(Val(AriType.fl.V4))
            TABLE(5) = CSng(Val(AriType.fl.V5))
            TABLE(6) = CSng(Val(AriType.fl.V6))

            If Gly.TMED < TABLE(1) Or Gly.TMED > TABLE(TABMAT) Then
                Gly.ErMesg = "Liquid Temp."
                Exit Sub
            End If

            ITMED = 1

            If TABMAT >= 4 Then If Gly.TMED > TABLE(3) Then ITMED = 2
            If TABMAT >= 5 Then If Gly.TMED > TABLE(4) Then ITMED = 3
            If TABMAT >= 6 Then If Gly.TMED > TABLE(5) Then ITMED = 4

            T1 = TABLE(ITMED)
            T2 = TABLE(ITMED + 1)
            T3 = TABLE(ITMED + 2)

            ' This skips three records after the temperature row, before the TABMAT data records.
            Seek(112, Loc(112) + 4)

            For J = 1 To TABMAT

                FileGet(112, AriType.fl, -1)

                KK = J - ITMED + 1

                If KK >= 1 And KK <= 3 Then
                    PESOSP(1, KK) = Val(AriType.fl.V1) : CALLIQ(1, KK) = Val(AriType.fl.V2)
                    CONDUT(1, KK) = Val(AriType.fl.V3) : VISCOS(1, KK) = Val(AriType.fl.V4)
                End If
            Next J

            'POLYNOMIAL APPROX. OF 2ND DEGREE IN (tx-t1)
            ' POLUN APPROX DI 2ø GRADO IN (tx-t1)

            'calcolo della viscosita'
            For KK = 1 To 3
                SCAMBIO(KK) = CSng(Math.Log(VISCOS(1, KK)))
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
            Gly.VIS = Exp(BLOB6)

            'CALCOLO DEL PESO SPECIFICO
            For KK = 1 To 3
                SCAMBIO(KK) = PESOSP(1, KK)
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10

            Gly.PesoSpecif = BLOB6

            'calcolo della conducibilita termica
            For KK = 1 To 3
                SCAMBIO(KK) = CONDUT(1, KK)
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
            Gly.LiqConductiv = BLOB6

            'calcolo del calore specifico
            For KK = 1 To 3
                SCAMBIO(KK) = CALLIQ(1, KK)
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10

            Gly.CalSpecif = BLOB6

        End If
        '((((((((((((((((((((((((((((((((((((((((((((((((((((((((((((

        '((((((((((((((((((((((((((((((((((((((((((((((((((((((((((((
        ' ' '3=t,Pc,X     ='temperature and solubility'di
        ' ' '                pendent fluids (NH3,SO2,CO2),

        If TABMAX = 3 Then
            '(T min- X min in BETwEEN     X    and    t  acceptabili))
            'POLYNOM OF 1ST DEGREE IN -LOG(P-Pc)

            FileGet(112, AriType.fl, -1)

            ' Type 3 gives only a valid range, with V1 the lowest and V3 the highest temperature.
            BLOB10 = CSng(Val(AriType.fl.V1))
            BLOB8 = CSng(Val(AriType.fl.V3))

            If Gly.TMED < BLOB10 Or Gly.TMED > BLOB8 Then
                Gly.ErMesg = "Liquid Temp."
                Exit Sub
            End If

            'CALCOLO DEL PESO SPECIFICO DEL FLUIDO
            FileGet(112, AriType.fl, Loc(112) + 3)

            ' Each type 3 property is linear in TMED about the reference V3. The first record is
            ' reached by skipping two records after the range row, and each later one by skipping
            ' one.
            Gly.PesoSpecif = CSng(Val(AriType.fl.V1) - Val(AriType.fl.V2) * (Gly.TMED - Val(AriType.fl.V3)))

            'calcolo del calore specifico
            FileGet(112, AriType.fl, Loc(112) + 2)

            Gly.CalSpecif = CSng(Val(AriType.fl.V1) + Val(AriType.fl.V2) * (Gly.TMED - Val(AriType.fl.V3)))

            'calcolo della conducibilita termica
            FileGet(112, AriType.fl, Loc(112) + 2)

            Gly.LiqConductiv = CSng(Val(AriType.fl.V1) - Val(AriType.fl.V2) * (Gly.TMED - Val(AriType.fl.V3)))

            'calcolo della viscosita'
            FileGet(112, AriType.fl, Loc(112) + 2)
            ' Viscosity uses the density computed above, so it must stay after PesoSpecif.
            Gly.VIS = Gly.PesoSpecif / Val(AriType.fl.V1) * Exp(Exp(-Val(AriType.fl.V2) + Val(AriType.fl.V3) / (Gly.TMED + 273)))
        End If

        ' Type 4 reads like type 2 except that its density is scaled by 0.001 at the end.
        ' glycolARI sets IsRF only for this type.
        If TABMAX = 4 Then

            '(T min- X min in BETwEEN     X    and    t  acceptability))
            'POLUN APPROX DI 2ø GRADO IN (tx-t1)

            'FLUIDO BINARIO  calcolo del peso specifico,della conduc-
            ' termica e del calore specifico con polun di 2ø grado in(X-X1)
            ' del fluido puro

            FileGet(112, AriType.fl, -1)

            TABMAT = CInt(Val(AriType.fl.C2))

            TABLE(1) = Val(AriType.fl.V1)
            TABLE(2) = Val(AriType.fl.V2)
            TABLE(3) = Val(AriType.fl.V3)
            TABLE(4) = CSng(Val(AriType.fl.V4))
            TABLE(5) = CSng(Val(AriType.fl.V5))
            TABLE(6) = CSng(Val(AriType.fl.V6))

            If Gly.TMED < TABLE(1) Or Gly.TMED > TABLE(TABMAT) Then
                Gly.ErMesg = "Liquid Temp."
                Exit Sub
            End If

            ITMED = 1
            If TABMAT >= 4 Then If Gly.TMED > TABLE(3) Then ITMED = 2
            If TABMAT >= 5 Then If Gly.TMED > TABLE(4) Then ITMED = 3
            If TABMAT >= 6 Then If Gly.TMED > TABLE(5) Then ITMED = 4

            T1 = TABLE(ITMED)
            T2 = TABLE(ITMED + 1)
            T3 = TABLE(ITMED + 2)

            Seek(112, Loc(112) + 4)

            For J = 1 To TABMAT

                FileGet(112, AriType.fl, -1)

                KK = J - ITMED + 1

                If KK >= 1 And KK <= 3 Then
                    PESOSP(1, KK) = Val(AriType.fl.V1)
                    CALLIQ(1, KK) = Val(AriType.fl.V2)
                    CONDUT(1, KK) = Val(AriType.fl.V3)
                    VISCOS(1, KK) = Val(AriType.fl.V4)
                End If
            Next J

            'calcolo della viscosita'
            For KK = 1 To 3
                SCAMBIO(KK) = CSng(Math.Log(VISCOS(1, KK)))
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
            Gly.VIS = Exp(BLOB6)

            'calcolo del peso specifico
            For KK = 1 To 3
                SCAMBIO(KK) = PESOSP(1, KK)
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
            Gly.PesoSpecif = BLOB6

            'calcolo della conducibilita termica
            For KK = 1 To 3
                SCAMBIO(KK) = CONDUT(1, KK)
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
            Gly.LiqConductiv = BLOB6

            'calcolo del calore specifico
            For KK = 1 To 3
                SCAMBIO(KK) = CALLIQ(1, KK)
            Next KK

            X = SCAMBIO(1)
            Y = SCAMBIO(2)
            Z = SCAMBIO(3)
            XA = T1
            XB = T2
            XC = T3
            BLOB10 = Gly.TMED - XB
            BLOB8 = Y
            BLOB9 = ((X - Y) / (XA - XB) - (Z - Y) / (XC - XB)) / (XA - XC)
            BLOB7 = (Z - Y) / (XC - XB) - BLOB9 * (XC - XB)
            BLOB6 = BLOB8 + BLOB7 * BLOB10 + BLOB9 * BLOB10 * BLOB10
            Gly.CalSpecif = BLOB6
            Gly.PesoSpecif = Gly.PesoSpecif * 0.001

        End If

        ' For INT_ 1, 0.86 turns W/m K into kcal/h m K, and 0.86/3.6 (about 0.239) turns kJ/kg K
        ' into kcal/kg K.
        If INT_ = 1 Then
            Gly.LiqConductiv = Gly.LiqConductiv * 0.86
            Gly.CalSpecif = Gly.CalSpecif * (0.86 / 3.6)
        End If
    End Sub

    Public Shared Sub OpenFluids()

        ' The value 1234 marks the file as open, so after the first call channel 112 is never
        ' reopened.
        If AriType.IsOpen = 1234 Then Return

        FileClose(112)

        ' fluids.dat is found relative to the working directory and read as 58-byte records,
        ' read-only and shared. A file with another record length is misread.
        FileOpen(112, "fluids.dat", OpenMode.Random, _
                  OpenAccess.Read, OpenShare.Shared, 58)

        AriType.IsOpen = 1234


        ']
        'Solo sui vecchi fluidi dat. Da 17 a 18     
        'fluids.dat 20_12 con 28 records x 58 bytes 
        'Cambiati da versione 5 11 02
        'fluids.dat 05_11 con 22 records x 56 bytes
        ']

        FileGet(112, AriType.fl, 1)

        ' Every index lookup is checked against this count.
        AriType.NumOfFluids = CInt(Val(AriType.fl.C1))    'questo non e nella routine del legno

    End Sub

    Public Shared Sub GiveFluidNam(ByRef ARI As AriType.Aridata)

        OpenFluids()

        ' An out-of-range index gives an empty ErMesg. Otherwise ErMesg carries the fluid name,
        ' not an error.
        If ARI.I > AriType.NumOfFluids Or ARI.I < 1 Then
            ARI.ErMesg = "" : Exit Sub
        Else
            FileGet(112, AriType.fl, ARI.I + 1)
            ARI.ErMesg = AriType.fl.V1 + AriType.fl.F4 + AriType.fl.V2 + AriType.fl.F5 + AriType.fl.V3
        End If
    End Sub

    Public Shared Sub FillData(ByRef ARI As AriType.Aridata)

        Dim ERMESG, SLIQ As String
        Dim RECORD, NFL, INT_, IPCL As Integer
        ' After reading Fluids.dat  
        ' descriptive information is gathered 
        'relating to the glycolic ARI.FluidoInt
        OpenFluids()

        ARI.I = ARI.I + 1

        If ARI.I > AriType.NumOfFluids Then ARI.I = 0 : Exit Sub

        RECORD = CInt(ARI.I)

        FileGet(112, AriType.fl, RECORD + 1)
        ERMESG = AriType.fl.V1 + AriType.fl.F4 + AriType.fl.V2 + AriType.fl.F5 + AriType.fl.V3

        NFL = CInt(Val(AriType.fl.V6)) 'aggiunto per poter rasterizzare 16/10/2006
        ' As in FluidProps, a zero start record marks a fluid without data: only its name is given.
        If NFL = 0 Then ARI.ErMesg = ERMESG : Exit Sub

        'the temp min or already a concentration
        FileGet(112, AriType.fl, NFL)


        'reads the minimum liquid temp
        ' or the concentration of tematic 
        ' used for the choice of the fluid
        FileGet(112, AriType.fl, -1)       '' happens in both cases
        ' This INT_ is the value FluidProps stores as TABMAX, so the branches below follow the
        ' table type. The next read skips the record FluidProps takes its own INT_ from.
        INT_ = CInt(Val(AriType.fl.C1))
        FileGet(112, AriType.fl, -1)    'fluids par' 20 bytes


        If INT_ = 1 Then         'Data with Percentage Concentrations 
            ' The temperature row comes first, as FluidProps reads it; the concentrations follow.
            FileGet(112, AriType.fl, -1)
            FileGet(112, AriType.fl, -1)
            IPCL = CInt(Val(AriType.fl.C2))
            ERMESG = ERMESG + " " + vbTab + RTrim(LTrim(AriType.fl.V1)) + "%" + " - "
            ' The upper bound is the last filled column, chosen by the count in C2. A count
            ' outside 2 to 6 leaves SLIQ unset.
            If IPCL = 2 Then SLIQ = AriType.fl.V2
            If IPCL = 3 Then SLIQ = AriType.fl.V3
            If IPCL = 4 Then SLIQ = AriType.fl.V4
            If IPCL = 5 Then SLIQ = AriType.fl.V5
            If IPCL = 6 Then SLIQ = AriType.fl.V6
            ERMESG = ERMESG + RTrim(LTrim(SLIQ)) + "%"
        End If

        If INT_ = 2 Then        ' Liq Temp Only
            FileGet(112, AriType.fl, -1)
            IPCL = CInt(Val(AriType.fl.C2))

            ERMESG = ERMESG + " " + vbTab + RTrim(LTrim(AriType.fl.V1)) + "°C" + " / "

            If IPCL = 2 Then SLIQ = AriType.fl.V2
            If IPCL = 3 Then SLIQ = AriType.fl.V3
            If IPCL = 4 Then SLIQ = AriType.fl.V4
            If IPCL = 5 Then SLIQ = AriType.fl.V5
            If IPCL = 6 Then SLIQ = AriType.fl.V6
            ERMESG = ERMESG + RTrim(LTrim(SLIQ)) + "°C"

        End If

        ' This keeps only V1 and V3, the same range FluidProps checks for type 3.
        If INT_ = 3 Then            'Only Min and Max Temp
            FileGet(112, AriType.fl, -1)

            ERMESG = ERMESG + " " + vbTab + RTrim(LTrim(AriType.fl.V1)) + "°C" +
                     " / "
            ERMESG = ERMESG + RTrim(LTrim(AriType.fl.V3)) + "°C"
        End If

        If INT_ = 4 Then            'Percentage Concentrations + Liq Temp
            FileGet(112, AriType.fl, -1)
            IPCL = CInt(Val(AriType.fl.C2))

            ERMESG = ERMESG + " " + vbTab + RTrim(LTrim(AriType.fl.V1)) + "°C" + " / "

            If IPCL = 2 Then SLIQ = AriType.fl.V2
            If IPCL = 3 Then SLIQ = AriType.fl.V3
            If IPCL = 4 Then SLIQ = AriType.fl.V4
            If IPCL = 5 Then SLIQ = AriType.fl.V5
            If IPCL = 6 Then SLIQ = AriType.fl.V6
            ERMESG = ERMESG + RTrim(LTrim(SLIQ)) + "°C"
        End If

        ARI.ErMesg = ERMESG


    End Sub

    Public Shared Sub glycolARI(ByRef ARI As AriType.Aridata)
        'Got fluid properties from ARI.TubeSide for water and glycolic
        '(to improve code). Fluid with thermal transfer and refrigerant fluids are set in routine freon

        If Left(ARI.glycEr, 3) = "AIR" Then
            ' Air is always fluid 21 in the file, evaluated at the mean of glycTE and glycTU.
            ARI.AirSide.FluidoInt = 21 : ARI.AirSide.TMED = (ARI.glycTE + ARI.glycTU) / 2
            FluidProps(ARI.AirSide)
            ARI.glycEr = RTrim(ARI.AirSide.ErMesg) : ARI.glycVIS = ARI.AirSide.VIS
            ' Dividing by 0.86 and multiplying by 4.186 (3.6/0.86) reverses the conversion
            ' FluidProps applies for INT_ 1.
            ARI.glycPS = ARI.AirSide.PesoSpecif : ARI.glycCON = ARI.AirSide.LiqConductiv / 0.86
            ARI.glycCS = ARI.AirSide.CalSpecif * 4.186
        Else
            ' Only FluidoInt 5 and above 6 are handled, mapping 5 to file fluid 1 and n to n − 5
            ' (7 gives 2). Values 1 to 4 and 6 leave every glyc output unchanged.
            If (ARI.FluidoInt = 5) Or (ARI.FluidoInt > 6) Then

                ARI.TubeSide.TMED = (ARI.glycTE + ARI.glycTU) / 2
                ' TE and TU are both set to the mean, so the freezing check sees only the mean
                ' temperature.
                ARI.TubeSide.TE = ARI.TubeSide.TMED : ARI.TubeSide.TU = ARI.TubeSide.TMED
                ARI.TubeSide.PERC = ARI.glycPERC
                If ARI.FluidoInt = 5 Then ARI.TubeSide.FluidoInt = 1 _
                                Else ARI.TubeSide.FluidoInt = ARI.FluidoInt - 5

                FluidProps(ARI.TubeSide)
                ARI.glycEr = RTrim(ARI.TubeSide.ErMesg) : ARI.glycVIS = ARI.TubeSide.VIS
                ARI.glycPS = ARI.TubeSide.PesoSpecif : ARI.glycCON = ARI.TubeSide.LiqConductiv / 0.86
                ARI.glycCS = ARI.TubeSide.CalSpecif * 4.186
                If ARI.TubeSide.TABLETYPE = 4 Then ARI.IsRF = True Else ARI.IsRF = False 'added 01112016
            End If

        End If

    End Sub

End Class
