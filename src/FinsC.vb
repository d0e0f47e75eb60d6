''' <summary>
''' Picks fin and tube thicknesses for a coil record passed by reference. It works from hard-coded
''' tables keyed on the pitch code in PASSO, the fin material and the tube material code.
''' MaxFinPitch is the core lookup: for the current FinCod.MATER and FinCod.Thickn it writes the
''' largest allowed pitch with the standard collar, with the alternative collar and, for stainless
''' fins, in the first row. AvailFinMat, StdFinThik and GiveAllFinThick write trial thicknesses into
''' FinCod.Thickn, call the lookup and compare its output with FinCod.Pitch, so they overwrite
''' shared fields of the record as they go. CalcSpessAleStd and GiveAllTubThick are separate rule
''' tables that do not call the lookup.
''' </summary>
Public Class FinsC


    ''' <summary>
    ''' Returns -1 when the material in ARI.FinMat has a positive standard pitch limit at any of
    ''' seven trial thicknesses for the current pitch code, otherwise 0. MATER and Thickn are
    ''' restored afterwards, but the MaxPitch fields keep the result of the last thickness tried.
    ''' </summary>
    Public Shared Function AvailFinMat(ByRef ARI As AriType.Aridata) As Object

        Dim C, I As Integer
        Dim F As Double
        Dim MatB(7) As Double
        AvailFinMat = 0
        ' Trial thicknesses, thinnest first; the lookup compares with =, so a trial only scores
        ' when it equals a table literal exactly.
        MatB(1) = 0.1
        MatB(2) = 0.12
        If Trim(ARI.REGISTRATION.User) = "EUROVENT" Then MatB(2) = 0.12
        MatB(3) = 0.2
        MatB(4) = 0.23
        MatB(5) = 0.34
        MatB(6) = 0.4
        MatB(7) = 0.48

        ' MaxFinPitch reads material and thickness from FinCod, so the caller's values are saved
        ' here, replaced for the loop and put back after it.
        I = ARI.FinCod.MATER
        F = ARI.FinCod.Thickn
        ARI.FinCod.MATER = ARI.FinMat
        For C = 1 To 7
            ARI.FinCod.Thickn = MatB(C)
            MaxFinPitch(ARI)
            ' Only the standard limit counts, and an unknown pitch code gives -1, which is not
            ' above zero. Example: P30-12 with AlMg lists only 0.15 and 0.25, neither of which is
            ' a trial value, so the result is 0.
            If ARI.FinCod.MaxPitchSTD > 0 Then
                AvailFinMat = -1
                Exit For
            End If
        Next C
        ARI.FinCod.MATER = I
        ARI.FinCod.Thickn = F

    End Function


    ''' <summary>
    ''' Stores in StdThickn the thinnest listed thickness whose limit reaches FinCod.Pitch, with
    ''' CollarType 0 for the standard collar or 1 or 2 for the alternative one. The whole list is
    ''' tried against the standard limit before any is tried against the alternative, so a standard
    ''' fit wins over a thinner alternative one. FinCod.Thickn is left at the last trial, and
    ''' StdThickn stays 0 when nothing fits.
    ''' </summary>
    Public Shared Sub StdFinThik(ByRef ARI As AriType.Aridata)
        Dim G, J As Integer
        ARI.FinCod.StdThickn = 0

        ARI.FinCod.CollarType = 0

        ' These three codes get a fixed thickness without a table lookup, and CollarType stays 0.
        If Trim(ARI.PASSO) = "P38-3/8" Or Trim(ARI.PASSO) = "P45-1/2" Or Trim(ARI.PASSO) = "P50-1/2" Then
            If ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                ARI.FinCod.Thickn = 0.48
            Else
                ARI.FinCod.Thickn = 0.4
            End If
            ARI.FinCod.StdThickn = ARI.FinCod.Thickn
        Else
            For G = 1 To 2
                For J = 1 To 5
                    If J = 1 Then ARI.FinCod.Thickn = 0.1
                    If J = 2 Then ARI.FinCod.Thickn = 0.12
                    If RTrim(ARI.REGISTRATION.User) = "EUROVENT" Then
                        If J = 2 Then ARI.FinCod.Thickn = 0.12
                    End If
                    If J = 3 Then ARI.FinCod.Thickn = 0.18
                    If J = 4 Then ARI.FinCod.Thickn = 0.23
                    If J = 5 Then ARI.FinCod.Thickn = 0.4
                    ' For FeZn this overrides every trial, so all five steps test 0.34.
                    If ARI.FinCod.MATER = ARI.FinCod.FeZn Then ARI.FinCod.Thickn = 0.34

                    ' Example: P40-16, aluminium, tube code outside 5 to 8, Pitch 5: 0.1 has no
                    ' entry, 0.12 gives 4, 0.18 gives 5, which meets 5, so StdThickn becomes 0.18
                    ' with CollarType 0.
                    MaxFinPitch(ARI)
                    If G = 1 Then
                        If ARI.FinCod.MaxPitchSTD >= ARI.FinCod.Pitch Then ARI.FinCod.StdThickn = ARI.FinCod.Thickn
                    Else
                        ' Reached only when the first pass found no thickness; P30-16 marks the
                        ' alternative collar as type 2, other codes as 1.
                        If ARI.FinCod.MaxPitchALT >= ARI.FinCod.Pitch Then
                            ARI.FinCod.StdThickn = ARI.FinCod.Thickn
                            If Trim(ARI.PASSO) = "P30-16" Then
                                ARI.FinCod.CollarType = 2
                            Else
                                ARI.FinCod.CollarType = 1
                            End If
                        End If

                    End If
                    If ARI.FinCod.StdThickn > 0 Then Exit For
                Next J
                ' Leaving both loops at the first fit keeps the thinnest thickness.
                If ARI.FinCod.StdThickn > 0 Then Exit For
            Next G
        End If

    End Sub

    ''' <summary>
    ''' Fills MaxPitchSTD, MaxPitchALT and MaxPitchROW1 from the table for PASSO, FinCod.MATER and
    ''' the exact FinCod.Thickn. A combination missing from the tables leaves all three at 0, and an
    ''' unknown pitch code sets MaxPitchSTD to -1. All three are cleared first, so no value from an
    ''' earlier call survives a missing entry.
    ''' </summary>
    Public Shared Sub MaxFinPitch(ByRef ARI As AriType.Aridata)
        Dim F As Integer
        ' F is -1 for tube codes 5 to 8, else 0. And-ing it with the Boolean Thickn < 0.19 (True
        ' is -1) is non-zero only when both hold, which zeroes limits of thin aluminium-type fins
        ' for those tubes in the P60-16 and P40-16 tables.
        If ARI.TubMat > 4 And ARI.TubMat < 9 Then
            F = -1
        Else
            F = 0
        End If
        ARI.FinCod.MaxPitchSTD = 0
        ARI.FinCod.MaxPitchALT = 0
        ARI.FinCod.MaxPitchROW1 = 0

        If Trim(ARI.PASSO) = "P60-16" Then

            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.18 Then
                    ARI.FinCod.MaxPitchSTD = 5
                    ARI.FinCod.MaxPitchALT = 5
                End If
                If ARI.FinCod.Thickn = 0.23 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 7
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 7
                End If

                ' Only STD is cleared, so at 0.18 with such tubes the alternative limit of 5 stays
                ' and only the alternative collar qualifies.
                If (F And ARI.FinCod.Thickn < 0.19) Then ARI.FinCod.MaxPitchSTD = 0
            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.23 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 7
                End If
                If (F And ARI.FinCod.Thickn < 0.19) Then
                    ARI.FinCod.MaxPitchSTD = 0
                    ARI.FinCod.MaxPitchALT = 0
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.23 Then
                    ARI.FinCod.MaxPitchSTD = 6
                    ARI.FinCod.MaxPitchALT = 6
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 6
                    ARI.FinCod.MaxPitchALT = 6
                End If
                If (F And ARI.FinCod.Thickn < 0.19) Then
                    ARI.FinCod.MaxPitchSTD = 0
                    ARI.FinCod.MaxPitchALT = 0
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.1 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 6
                    ARI.FinCod.MaxPitchALT = 6
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aisi304 Then
                ' Stainless fins are listed only at 0.15 and are the only ones given a first-row
                ' limit.
                If ARI.FinCod.Thickn = 0.15 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 4
                    ARI.FinCod.MaxPitchROW1 = 6
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aisi316 Then
                If ARI.FinCod.Thickn = 0.15 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 4
                    ARI.FinCod.MaxPitchROW1 = 6
                End If
            End If

        ElseIf Trim(ARI.PASSO) = "P40-16" Then

            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.18 Then ARI.FinCod.MaxPitchSTD = 5
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 7
                End If
                If ARI.FinCod.Thickn = 0.23 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 7
                End If
                If (F And ARI.FinCod.Thickn < 0.19) Then ARI.FinCod.MaxPitchSTD = 0
            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.23 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 7
                End If
                If (F And ARI.FinCod.Thickn < 0.19) Then
                    ARI.FinCod.MaxPitchSTD = 0
                    ARI.FinCod.MaxPitchALT = 0
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 6
                    ARI.FinCod.MaxPitchALT = 6
                End If
                If ARI.FinCod.Thickn = 0.23 Then
                    ARI.FinCod.MaxPitchSTD = 6
                    ARI.FinCod.MaxPitchALT = 6
                End If
                If (F And ARI.FinCod.Thickn < 0.19) Then
                    ARI.FinCod.MaxPitchSTD = 0
                    ARI.FinCod.MaxPitchALT = 0
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.1 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 6
                    ARI.FinCod.MaxPitchALT = 6
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aisi304 Then
                If ARI.FinCod.Thickn = 0.15 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 4
                    ARI.FinCod.MaxPitchROW1 = 6
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aisi316 Then
                If ARI.FinCod.Thickn = 0.15 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 4
                    ARI.FinCod.MaxPitchROW1 = 6
                End If
            End If

        ElseIf Trim(ARI.PASSO) = "P30-16" Then

            ' P30-16 sets no alternative limits and has no tube-material rule, so MaxPitchALT
            ' stays 0 for every material.
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 4
            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 4
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 4
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.1 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
            End If


        ElseIf Trim(ARI.PASSO) = "P30-12" Then

            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 3
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 5
                If ARI.FinCod.Thickn = 0.2 Then ARI.FinCod.MaxPitchSTD = 5
                If ARI.FinCod.Thickn = 0.18 Then ARI.FinCod.MaxPitchSTD = 5
                If ARI.FinCod.Thickn = 0.25 Then ARI.FinCod.MaxPitchSTD = 5
                If ARI.FinCod.Thickn = 0.23 Then ARI.FinCod.MaxPitchSTD = 5
            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.15 Then ARI.FinCod.MaxPitchSTD = 3
                If ARI.FinCod.Thickn = 0.25 Then ARI.FinCod.MaxPitchSTD = 3
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 4
                If ARI.FinCod.Thickn = 0.23 Then ARI.FinCod.MaxPitchSTD = 5
                If ARI.FinCod.Thickn = 0.25 Then ARI.FinCod.MaxPitchSTD = 5
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.12 Then ARI.FinCod.MaxPitchSTD = 3
                If ARI.FinCod.Thickn = 0.2 Then ARI.FinCod.MaxPitchSTD = 5
            End If

        ElseIf Trim(ARI.PASSO) = "P60-21" Then

            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 10
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Fe Then
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 13
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                If ARI.FinCod.Thickn = 0.34 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 13
                End If
            End If


        Else   ' pitch non contemplati
            ' The -1 marks a code with no table; callers testing > 0 treat it as no fit.
            ARI.FinCod.MaxPitchSTD = -1
        End If


    End Sub

    ''' <summary>
    ''' Fills AvailFin from index 1 with each listed thickness usable at FinCod.Pitch, one entry per
    ''' thickness, trying the standard collar (type 0) before the alternative one (1, or 2 for
    ''' P30-16). NumOf counts the entries; slots beyond it are not cleared. FinCod.Thickn and the
    ''' MaxPitch fields are left at the last trial.
    ''' </summary>
    Public Shared Sub GiveAllFinThick(ByRef ARI As AriType.Aridata)
        Dim K, J As Integer

        ARI.AvailFin.NumOf = 0

        ' Single fixed entry for these codes; its CollarType slot is not written.
        If Trim(ARI.PASSO) = "P38-3/8" Or Trim(ARI.PASSO) = "P45-1/2" Or Trim(ARI.PASSO) = "P50-1/2" Then
            ARI.AvailFin.NumOf = 1
            If ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                ARI.AvailFin.Thickn(ARI.AvailFin.NumOf) = 0.48
            Else
                ARI.AvailFin.Thickn(ARI.AvailFin.NumOf) = 0.4
            End If
        Else
        ' Trials are 0.1, 0.12, 0.2, 0.23 and 0.4, unlike the 0.18 step in StdFinThik; FeZn
        ' switches to 0.34 only on the last step.
        For K = 1 To 5
            For J = 1 To 2
                If K = 1 Then ARI.FinCod.Thickn = 0.1
                If K = 2 Then ARI.FinCod.Thickn = 0.12
                If K = 3 Then ARI.FinCod.Thickn = 0.2
                If K = 4 Then ARI.FinCod.Thickn = 0.23
                If K = 5 Then
                    ARI.FinCod.Thickn = 0.4
                    If ARI.FinCod.MATER = ARI.FinCod.FeZn Then ARI.FinCod.Thickn = 0.34
                End If

                MaxFinPitch(ARI)
                If J = 1 Then
                    ' Exit For leaves the J loop, so a thickness that fits the standard collar is
                    ' not added again with the alternative one. Example: P60-16, aluminium, Pitch
                    ' 6: 0.12 gives 4, 0.23 gives 7 and is added with collar 0, and 0.1, 0.2 and
                    ' 0.4 have no entry, so NumOf ends at 1.
                    If ARI.FinCod.MaxPitchSTD >= ARI.FinCod.Pitch Then
                        ARI.AvailFin.NumOf = ARI.AvailFin.NumOf + 1
                        ARI.AvailFin.Thickn(ARI.AvailFin.NumOf) = ARI.FinCod.Thickn
                        ARI.AvailFin.CollarType(ARI.AvailFin.NumOf) = 0
                        Exit For
                    End If
                Else
                    If ARI.FinCod.MaxPitchALT >= ARI.FinCod.Pitch Then
                        ARI.AvailFin.NumOf = ARI.AvailFin.NumOf + 1
                        ARI.AvailFin.Thickn(ARI.AvailFin.NumOf) = ARI.FinCod.Thickn
                        If Trim(ARI.PASSO) = "P30-16" Then
                            ARI.AvailFin.CollarType(ARI.AvailFin.NumOf) = 2
                        Else
                            ARI.AvailFin.CollarType(ARI.AvailFin.NumOf) = 1
                        End If

                    End If

                End If
            Next J
        Next K
        End If
    End Sub

    ''' <summary>
    ''' Returns a default fin thickness, as the number Val reads from a short string code. Later
    ''' blocks overwrite earlier ones, so their order decides the result; when none matches, Val
    ''' reads the blank default as 0. In the EUROVENT case it also rewrites ARI.Dati.SpessAle.
    ''' </summary>
    Public Shared Function CalcSpessAleStd(ByRef ARI As AriType.Aridata) As Object ' calcola spessore con logica standard

        Dim SpessAle As Single
        Dim SsAleStr As String
        ' SpessAle is used only by the aluminium test for the three 16 codes below.
        SpessAle = DecP(ARI.Dati.PA) : SsAleStr = "   "

        If Trim(ARI.PASSO) = "P60-16" Or Trim(ARI.PASSO) = "P40-16" Then
            If ARI.FinCod.MATER = ARI.FinCod.Aisi304 Or ARI.FinCod.MATER = ARI.FinCod.Aisi316 Then SsAleStr = ".15"
        End If

        If Trim(ARI.PASSO) = "P60-16" Or Trim(ARI.PASSO) = "P40-16" Or Trim(ARI.PASSO) = "P30-16" Then
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If (ARI.TubMat = ARI.TubCod.Fe) Or (ARI.TubMat = ARI.TubCod.Aisi304) Or (ARI.TubMat = ARI.TubCod.Aisi316) Then
                    SsAleStr = ".12"
                Else
                    SsAleStr = ".12"
                End If
                ' Example: P40-16 aluminium with SpessAle 5.5, or exactly 1, gets .23 and returns
                ' 0.23; with 3 it keeps .12.
                If (SpessAle > 4.99 Or (SpessAle = 1)) Then SsAleStr = ".23"
            End If
        End If

        If Trim(ARI.PASSO) = "P60-16" Or Trim(ARI.PASSO) = "P40-16" Or Trim(ARI.PASSO) = "P30-16" Or Trim(ARI.PASSO) = "P30-12" Then
            If ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then SsAleStr = ".10"
            If ARI.FinCod.MATER = ARI.FinCod.Aluver Or ARI.FinCod.MATER = ARI.FinCod.AlMg Then SsAleStr = ".12"
        End If

        If Trim(ARI.PASSO) = "P30-12" Then
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then SsAleStr = ".12"
        End If

        If Trim(ARI.PASSO) = "P60-21" Then
            If ARI.FinCod.MATER = ARI.FinCod.FeZn Then SsAleStr = ".34"
            If ARI.FinCod.MATER = ARI.FinCod.alumin Or ARI.FinCod.MATER = ARI.FinCod.Fe Then SsAleStr = ".25"
        End If

        If Trim(ARI.PASSO) = "P38-3/8" Or Trim(ARI.PASSO) = "P45-1/2" Or Trim(ARI.PASSO) = "P50-1/2" Then
            If ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                SsAleStr = ".48"
            Else
                SsAleStr = ".40"
            End If
        End If

        ' Runs last, so it overrides every table above: a stored .13 is rewritten to .12 in the
        ' record as well as returned, while other stored values leave the table result as it is.
        If Trim(ARI.REGISTRATION.User) = "EUROVENT" Then
            If ARI.Dati.SpessAle = ".13" Then
                ARI.Dati.SpessAle = ".12"
                SsAleStr = ".12"
            End If
        End If

        Return Val(SsAleStr)


    End Function


    ''' <summary>
    ''' Lists the tube wall thicknesses for the tube code TubMat and the geometry code Geometria in
    ''' AvailTub.Thickn from index 1, with NumOf as the count. A pair that is not listed leaves
    ''' NumOf at 0, and slots beyond NumOf keep older values. Entries are not sorted: code 7 with
    ''' geometry 1 or 10 lists 1 before 0.6.
    ''' </summary>
    Public Shared Sub GiveAllTubThick(ByRef ARI As AriType.Aridata)

        ARI.AvailTub.NumOf = 0

        ' Geometria at or below 2, or 10, gets five values, 3 gets two, and any other geometry
        ' gets none.
        If ARI.TubMat = 1 Or ARI.TubMat = 2 Then
            If ARI.Geometria = 3 Then 'VPTE
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 0.35
                ARI.AvailTub.Thickn(2) = 0.5
            ElseIf ARI.Geometria <= 2 Or ARI.Geometria = 10 Then ' std 
                ARI.AvailTub.NumOf = 5
                ARI.AvailTub.Thickn(1) = 0.4
                ARI.AvailTub.Thickn(2) = 0.5
                ARI.AvailTub.Thickn(3) = 0.7
                ARI.AvailTub.Thickn(4) = 1
                ARI.AvailTub.Thickn(5) = 1.25
            End If
        ElseIf ARI.TubMat = 5 Then ' Fe-nudo
            If ARI.Geometria = 1 Or ARI.Geometria = 10 Then 'fe 15 di solo fasciame (no bulbo)
                ARI.AvailTub.NumOf = 1
                ARI.AvailTub.Thickn(1) = 1.5
            ElseIf ARI.Geometria = 4 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1.5
                ARI.AvailTub.Thickn(2) = 2
            End If
        ElseIf ARI.TubMat = 6 Then
            If ARI.Geometria = 4 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1.5
                ARI.AvailTub.Thickn(2) = 2
            End If
        ElseIf ARI.TubMat = 7 Then ' cu
            If ARI.Geometria = 1 Or ARI.Geometria = 10 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1
                ARI.AvailTub.Thickn(2) = 0.6
            ElseIf ARI.Geometria = 4 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1
                ARI.AvailTub.Thickn(2) = 1.5
            End If
        ElseIf ARI.TubMat = 8 Then ' Cu-nudi
            If ARI.Geometria = 1 Or ARI.Geometria = 10 Then
                ARI.AvailTub.NumOf = 1
                ARI.AvailTub.Thickn(1) = 1
            ElseIf ARI.Geometria = 4 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1
                ARI.AvailTub.Thickn(2) = 1.5
            End If
        ElseIf ARI.TubMat = 9 Then ' Cu solo fasciame
            If ARI.Geometria = 1 Or ARI.Geometria = 4 Or ARI.Geometria = 10 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1
                ARI.AvailTub.Thickn(2) = 1.5
            End If
        ElseIf ARI.TubMat = 3 Or ARI.TubMat = 4 Then
            If ARI.Geometria = 1 Or ARI.Geometria = 10 Then
                ARI.AvailTub.NumOf = 1
                ARI.AvailTub.Thickn(1) = 1
            End If
        End If


    End Sub


End Class
