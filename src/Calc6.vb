''' <summary>
''' Converts the coded inputs in ARI.Dati into the working fields of the same ARI record and screens
''' the coil for acceptance, all inside the one shared Converter routine. It first checks geometry
''' and material through Calc2.ConvGeoData, then decodes each Dati field with AirUt2.DecP, scaling
''' by ARI.SIUnits, and derives fluid properties, air pressure, humidity, air flow, fouling and
''' duty. Fouling grows by a fin/tube material table, steam and refrigerant fluids replace the water
''' temperatures, and bare-tube coils get Calc2.BareTubeParm. Every rejection sets ARI.PressedKey to
''' 10 with a message, and the last fin-spacing check also records its verdict in the shared
''' AriType.AllowedARIGeom.
''' </summary>
Public Class Calc6

    Public Shared Sub Converter(ByRef ARI As AriType.Aridata)

        ' ARI is passed ByRef and reused between calls, so these fields are cleared first; QADRY
        ' in particular is only set again on the volume-flow path, so a mass-flow run would
        ' otherwise keep an earlier value.
        ARI.PressedKey = 4
        ARI.QUEF = 0.0!
        ARI.QADRY = 0.0!
        ARI.X = 0.0!
        ARI.FF = 0.0!

        ' Only results 1 and 2 reject the coil; any other value lets conversion go on.
        Select Case CInt(Calc2.ConvGeoData(ARI))

            Case 1  'Wrong Geometry Data
                ARI.ErCode = "064"
                ARI.ErMesg = "NOT ALLOWED: COIL GEOMETRY"
                ARI.PressedKey = 10
                Exit Sub

            Case 2  'Wrong Tubes Material
                ARI.ErCode = "063"
                ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
                ARI.PressedKey = 10
                Exit Sub

        End Select

        ' IsSpecialCp becomes -1 only for a negative wet bulb other than -2; -2 is kept apart
        ' because it marks a spray coil further down.
        If (AirUt2.DecP(ARI.Dati.TBU1) = -2) Then
            ARI.IsSpecialCp = 0
        ElseIf (AirUt2.DecP(ARI.Dati.TBU1) < 0) Then
            ARI.IsSpecialCp = -1
        Else
            ARI.IsSpecialCp = 0
        End If

        ' Any nonzero Rc rejects the input, and ErCode is left as it was.
        If (AirUt2.DecP(ARI.Dati.RC) <> 0) Then  'Rc INPUT PRESENT
            ARI.ErMesg = "Rc fix not admitted"
            ARI.PressedKey = 10
            Exit Sub
        End If

        If (ARI.FluidoInt = 6) Then

            ' Fluid 6 takes its properties from fields already on ARI; Cp is multiplied by 4.186
            ' and conductivity divided by 0.86.
            ARI.DensGlycol = ARI.PesoSpecif
            ARI.CpGlycol = ARI.CalSpecif * 4.186
            ARI.kGlycol = ARI.LiqConductiv / 0.86
            ARI.VisGlycol = ARI.VIS  'poise
            ARI.TubeWallVisc = ARI.VIS  'poise

        ElseIf (ARI.FluidoInt = 2) Then

            ' A negative density is turned positive and divided by 1000, e.g. -1050 gives 1.05.
            ARI.DensGlycol = CSng(AirUt2.DecP(ARI.Dati.PesoSpec))  'kg/m3, <0 per m3
            If (ARI.DensGlycol < 0.0) Then
                ARI.DensGlycol = (-ARI.DensGlycol) / 1000.0F
            End If
            ARI.CpGlycol = CSng(AirUt2.DecP(ARI.Dati.calSpec))   'kcal/kg°C
            ARI.kGlycol = CSng(AirUt2.DecP(ARI.Dati.conducib))     '[W/m°C]
            ARI.VisGlycol = AirUt2.DecP(ARI.Dati.viscos)  'poise
            ARI.TubeWallVisc = ARI.VisGlycol
            ' With SI units the entered Cp and conductivity stay as they are; otherwise they get
            ' the same scaling as fluid 6.
            If (ARI.SIUnits) Then
            Else
                ARI.CpGlycol = ARI.CpGlycol * 4.186
                ARI.kGlycol = ARI.kGlycol / 0.86
            End If

        ElseIf (ARI.FluidoInt = 3 Or ARI.FluidoInt = 4 Or ARI.FluidoInt = 1 Or ARI.FluidoInt >= 5) Then
        Else
            ' Fluid 6 and 2 are handled above and 1, 3, 4 and any value of 5 or more are accepted
            ' unchanged, so only values below 1 reach this rejection.
            ARI.ErMesg = "TUBE SIDE FLUID TYPE NOT ADMITTED"
            ARI.PressedKey = 10
            Exit Sub
        End If

        'Input (SI)
        ARI.UR1I = CSng(AirUt2.DecP(ARI.Dati.UR1))
        ' A special Cp clears the inlet humidity here and the wet bulb below; the spray-coil test
        ' reads T1wb before it is cleared.
        If ARI.IsSpecialCp Then
            ARI.UR1I = 0.0!
        End If
        ARI.T1wb = CSng(AirUt2.DecP(ARI.Dati.TBU1))  '° C wet bulb temperature
        If ARI.T1wb = -2 Then
            ARI.IsSprayCoil = -1
        Else
            ARI.IsSprayCoil = 0
        End If
        If ARI.IsSpecialCp Then
            ARI.T1wb = 0.0!
        End If

        ARI.TW1 = CSng(AirUt2.DecP(ARI.Dati.TE))  '° C cooling water inlet temperature
        ' A zero inlet water temperature falls back to ARI.TE.
        If ARI.TW1 = 0.0 Then
            ARI.TW1 = ARI.TE
        End If
        ARI.TW2 = CSng(AirUt2.DecP(ARI.Dati.TU))

        ARI.PS = CSng(AirUt2.DecP(ARI.Dati.PRESSARIA))
        ARI.UDB = CSng(AirUt2.DecP(ARI.Dati.T2))  '° C dry bulb temperature
        ARI.URH = CSng(AirUt2.DecP(ARI.Dati.UR2))
        ' Values above 100 go through the exponential formula and skip the SI division; e.g. 333
        ' gives 0.96710... and, after the scaling below, about 979.9. In SI an entry of 1.01325
        ' becomes 1 and then 1013.25.
        If (ARI.PS > 100) Then
            ARI.PS = 0.9671052631578947# * System.Math.Exp(-0.000112809# * (ARI.PS - 333.0#))
        Else
            If ARI.SIUnits Then
                ARI.PS = ARI.PS / 1.01325
            End If
        End If
        ARI.PS = ARI.PS * 1013.25
        ' A zero or negative result defaults to 1013.25.
        If (ARI.PS <= 0) Then 'Pressione Ingresso Batteria
            ARI.PS = 1013.25!
        End If

        ' X is positive only when the decoded J1 is negative, e.g. -8 gives 0.008; then inlet
        ' humidity is computed from T1, X and PS and overrides UR1I, even after a special Cp
        ' cleared it.
        ARI.X = CSng(-AirUt2.DecP(ARI.Dati.J1) / 1000)
        If (ARI.X > 0.0!) Then

            'Calc ARI.UR1 Relative Humidity – Inlet

            ARI.Pbatter = ARI.PS
            ARI.UR = AirUtl.ARIRelHum(ARI.T1, ARI.X, ARI.Pbatter)
            ARI.UR1I = ARI.UR

        Else
            ARI.X = 0.0!
        End If

        ' A positive mass flow wins over the volume entry; in non-SI, 3600 becomes 1000.
        If AirUt2.DecP(ARI.Dati.kgh) > 0 Then 'kg/h mass air & UNIT=3,4 (kg/h, kg/s)
            If (ARI.SIUnits) Then 'SI
                ARI.WA60 = CSng(AirUt2.DecP(ARI.Dati.kgh) * 1000)   'gr/s
            Else
                ARI.WA60 = CSng(AirUt2.DecP(ARI.Dati.kgh) / 3.6)   'gr/s
            End If

        Else
            If (ARI.UNIT = 1) Then 'm3/h volume air @ 20°C (1.2 kg/m3)
                ' With UNIT 1, m3h 2 and KGM3 1.2 this gives QADRY 7200 and WA60 2400.
                ARI.QADRY = CSng(AirUt2.DecP(ARI.Dati.m3h) * ARI.KGM3 / 1.2 * 3600)
                ARI.WA60 = CSng(AirUt2.DecP(ARI.Dati.m3h) * ARI.KGM3 * 1000)   'gr/s
            Else 'm3/s volume air @ 0°C (1.293 kg/m3)
                ARI.QADRY = CSng(AirUt2.DecP(ARI.Dati.m3h) * ARI.KGM3 / 1.2)   'm3/s
                ARI.WA60 = CSng(AirUt2.DecP(ARI.Dati.m3h) * ARI.KGM3 / 3.6)   'gr/s
            End If
        End If

        If ARI.SIUnits Then 'SI
            ARI.FF = CSng(AirUt2.DecP(ARI.Dati.FF)) '° C / W
        Else  'IP
            ' Non-SI fouling is multiplied by 0.86 before the material allowance below is added.
            ARI.FF = CSng(AirUt2.DecP(ARI.Dati.FF) * 0.86) '° F * hr * ft^2 / BTU
        End If

        If ARI.SIUnits Then 'SI
            ARI.WWI = CSng(AirUt2.DecP(ARI.Dati.litrih)) 'liters per sec
        Else  'IP
            ' Non-SI flow is divided by 3600, e.g. 7200 becomes 2.
            ARI.WWI = CSng(AirUt2.DecP(ARI.Dati.litrih) / 3600) 'liters per sec
        End If

        If ARI.SIUnits Then 'SI
            ARI.QT = CSng(AirUt2.DecP(ARI.Dati.KCALH) * 1000) 'W
        Else  'IP
            ARI.QT = CSng(AirUt2.DecP(ARI.Dati.KCALH) / 0.86) 'BTU/h
        End If

        ' With no duty given, KCAL/0.86 is used when the water is colder than T1 and URH is zero,
        ' or when it is warmer; equal temperatures, or colder water with URH set, keep the entered
        ' value.
        If ((ARI.QT <= 0.0) And (ARI.TW1 < ARI.T1) And (ARI.URH = 0.0)) Then
            ARI.QT = CSng(ARI.KCAL / 0.86)
        End If
        If (ARI.QT <= 0.0) And (ARI.TW1 > ARI.T1) Then
            ARI.QT = CSng(ARI.KCAL / 0.86)
        End If

        ' Glycol percentage and mean temperature are taken as decoded, with no unit scaling.
        ARI.GycolPerc = CSng(AirUt2.DecP(ARI.Dati.PERC))  'Glycol % inp
        ARI.GlycolTwmInp = CSng(AirUt2.DecP(ARI.Dati.TMED))  'Glycol/Water temp med inp

        ' Bare tubes (FinSpac below 0.1) get no allowance here.
        If (ARI.FinSpac < 0.1) Then 'Bare Tubes Coil
            'Fouling factor has been already considered in computation routine
        Else

            ' Each fin/tube pair adds a fixed allowance in thousandths to the fouling already
            ' entered, e.g. Aluver fins on Cu tubes add 0.00019.
            If (ARI.FinMat = ARI.FinCod.Aluver) Then

                If (ARI.TubMat = ARI.TubCod.Aisi304) Or (ARI.TubMat = ARI.TubCod.Aisi316) Then
                    ARI.FF = 0.33 / 1000.0 + ARI.FF '⸌m²*°C/W⸍
                ElseIf (ARI.TubMat = ARI.TubCod.CuNi10) Or (ARI.TubMat = ARI.TubCod.CuNi30) Then
                    ARI.FF = 0.26 / 1000.0 + ARI.FF
                ElseIf (ARI.TubMat = ARI.TubCod.Cu) Or (ARI.TubMat = ARI.TubCod.CuSn) Or (ARI.TubMat = ARI.TubCod.alum) Then
                    ARI.FF = 0.19 / 1000.0 + ARI.FF
                ElseIf (ARI.TubMat = ARI.TubCod.Fe) Then
                    ARI.FF = 0.25 / 1000.0 + ARI.FF
                Else
                    ' These material rejections do not leave the routine; conversion goes on, and
                    ' the geometry check can later replace the code and message with 064.
                    ARI.ErCode = "063"
                    ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
                    ARI.PressedKey = 10
                End If

            ElseIf (ARI.FinMat = ARI.FinCod.Aisi304) Or (ARI.FinMat = ARI.FinCod.Aisi316) Then

                If (ARI.TubMat = ARI.TubCod.Aisi304) Or (ARI.TubMat = ARI.TubCod.Aisi316) Then
                    ARI.FF = 0.74 / 1000.0 + ARI.FF
                ElseIf (ARI.TubMat = ARI.TubCod.CuNi10) Or (ARI.TubMat = ARI.TubCod.CuNi30) Then
                    ARI.FF = 0.45 / 1000.0 + ARI.FF
                ElseIf (ARI.TubMat = ARI.TubCod.Cu) Or (ARI.TubMat = ARI.TubCod.CuSn) Or (ARI.TubMat = ARI.TubCod.alum) Then
                    ARI.FF = 0.16 / 1000.0 + ARI.FF
                Else
                    ARI.ErCode = "063"
                    ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
                    ARI.PressedKey = 10
                End If

            ElseIf (ARI.FinMat = ARI.FinCod.alumin) Or (ARI.FinMat = ARI.FinCod.Cu) Or (ARI.FinMat = ARI.FinCod.CuSn) Or (ARI.FinMat = ARI.FinCod.AlMg) Then

                If (ARI.TubMat = ARI.TubCod.Aisi304) Or (ARI.TubMat = ARI.TubCod.Aisi316) Then
                    ARI.FF = 0.16 / 1000.0 + ARI.FF
                ElseIf (ARI.TubMat = ARI.TubCod.CuNi10) Or (ARI.TubMat = ARI.TubCod.CuNi30) Then
                    ARI.FF = 0.08 / 1000.0 + ARI.FF
                ElseIf (ARI.TubMat = ARI.TubCod.Cu) Or (ARI.TubMat = ARI.TubCod.CuSn) Or (ARI.TubMat = ARI.TubCod.alum) Then
                Else
                    ' Fe is tested in this Else because aluminium, Cu, CuSn and AlMg fins on Cu,
                    ' CuSn or alum tubes take no allowance at all.
                    If ARI.TubMat = ARI.TubCod.Fe Then
                        ARI.FF = 0.06 / 1000.0 + ARI.FF
                    Else
                        ARI.ErCode = "063"
                        ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
                        ARI.PressedKey = 10
                    End If
                End If

            ElseIf (ARI.FinMat = ARI.FinCod.Fe) Then

                If (ARI.TubMat = ARI.TubCod.Fe) Then
                    ARI.FF = 0.12 / 1000.0 + ARI.FF
                Else
                    ARI.ErCode = "063"
                    ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
                    ARI.PressedKey = 10
                End If

            ElseIf (ARI.FinMat = ARI.FinCod.FeZn) Then

                ARI.ErCode = "063"
                ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
                ARI.PressedKey = 10

            Else

                ARI.ErCode = "063"
                ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
                ARI.PressedKey = 10
            End If

        End If

        ARI.IsSteamCoil = 0
        ARI.HiInput = 0.0!
        If (ARI.FluidoInt = 3) Then
            ARI.IsSteamCoil = -1
        End If

        ' For fluids 3 and 4 water flow is zeroed and the trtv temperature decides the case: above
        ' T1 it becomes TW1 with TW2 from TempCondOut, otherwise TW1 comes from TempEvapoInlet and
        ' TW2 keeps trtv.
        If (ARI.FluidoInt = 3 Or ARI.FluidoInt = 4) Then
            ARI.TW2 = CSng(AirUt2.DecP(ARI.Dati.trtv))
            ARI.WWI = 0.0!
            If (ARI.TW2 > ARI.T1) Then
                ARI.TW1 = ARI.TW2
                ARI.TW2 = ARI.TempCondOut
                ARI.HiInput = ARI.Hinternal / 0.86
            Else
                ARI.TW1 = ARI.TempEvapoInlet
                ARI.HiInput = ARI.Hinternal / 0.86
            End If
        End If
        ARI.IsSpecialGas = 0
        If (ARI.FinSpac < 0.1) Then ' Bare Tubes Coil
            ' Runs only after fouling and fluid temperatures are set, since it reads the same ARI
            ' record.
            Call Calc2.BareTubeParm(ARI)
        End If

        ' AllowedARIGeom is shared, not per record; it starts at -1 (True), and a zero NF leaves
        ' through the next line with the coil accepted and no spacing check.
        AriType.AllowedARIGeom = -1
        If (ARI.NF = 0.0!) Then Exit Sub 'Geometria non ordinaria
        If (ARI.IsTurboFin <> 0) Then
            AriType.AllowedARIGeom = 0
        End If

        ' Fin spacing must lie between 1.5 and 8.1 for geometry 1 or 10, 5.1 for 2 and 4.1 for 3;
        ' e.g. geometry 2 at 6 is rejected. A bare-tube coil passes only when NF is 0, since every
        ' range needs at least 1.5.
        If ARI.Geometria = 1 Or ARI.Geometria = 10 Then
            If (ARI.FinSpac > 8.1) Then
                AriType.AllowedARIGeom = 0
            End If
            If (ARI.FinSpac < 1.5) Then
                AriType.AllowedARIGeom = 0
            End If
        ElseIf (ARI.Geometria = 2) Then
            If (ARI.FinSpac > 5.1) Then
                AriType.AllowedARIGeom = 0
            End If
            If (ARI.FinSpac < 1.5) Then
                AriType.AllowedARIGeom = 0
            End If
        ElseIf (ARI.Geometria = 3) Then
            If (ARI.FinSpac > 4.1) Then
                AriType.AllowedARIGeom = 0
            End If
            If (ARI.FinSpac < 1.5) Then
                AriType.AllowedARIGeom = 0
            End If
        Else
            AriType.AllowedARIGeom = 0
        End If

        ' Not works bitwise on the -1/0 flag, so Not -1 is 0 and only a flag of 0 gives the 064
        ' rejection.
        If Not (AriType.AllowedARIGeom) Then
            ARI.ErCode = "064"
            ARI.ErMesg = "NOT ALLOWED: COIL GEOMETRY"
            ARI.PressedKey = 10
            Exit Sub
        End If

    End Sub

End Class
