''' <summary>
''' Enforces a license on the program's own folder using an encoded random-access file, PROG3S.TXT,
''' read and rewritten as records 31, 49 and 39 of 115 bytes each through file number 9. Protection
''' first loads the message table, then calls ReadProtFile to decode every field into ProType, then
''' either sets up a fresh installation or checks a later run against stored dates, a start counter
''' and the creation time of a BinDllPrg folder. Results are reported only through ProType.ErrProt,
''' ErrProtDesc and ErrProtCode, so callers must check them after the call. Each kriptN encoder has
''' an unkriptN decoder with the same position cycle, and a field must be read with the partner of
''' the encoder that wrote it.
''' </summary>
Public Class Protezione
    Public Shared Sub Protection()
        Dim dmax As Date

        Dim CurrDate As Date
        Dim SysDataCartBin As String = ""
        Dim SysDataCartBinCorr As String = ""

        Dim myFileInfo As System.IO.DirectoryInfo

        Dim DataCartellaBinDLL As String = ""

        ' Cleared first so a failure left over from an earlier call cannot stop this run; every
        ' later failure sets the flag and exits straight away.
        ProType.ErrProt = False

        ' Must run before any check, because every error path copies its description from the
        ' Spieg table.
        LoadSpiegaz()

        ReadProtFile()

        ' ReadProtFile sets ErrProt when PROG3S.TXT is missing, and then no ProType field has been
        ' loaded.
        If ProType.ErrProt Then Exit Sub

        If ProType.TipoPrg <> "DLL" Then
            ProType.ErrProt = True
            ProType.ErrProtDesc = ProType.Spieg(164)
            ProType.ErrProtCode = "164"
            Exit Sub
        End If

        myFileInfo = My.Computer.FileSystem.GetDirectoryInfo(My.Application.Info.DirectoryPath)

        DataCartellaBinDLL = Format$(myFileInfo.CreationTime, "yyyyMMdd") ' data di creazione della cartella Bin


        ' Equal DataRif (record 31) and DataFix (DataRif of record 49) selects the installation
        ' branch, which rewrites record 31's DataRif with today's date but leaves record 49's, so
        ' a later run normally goes to the check branch.
        If ProType.DataRif = ProType.DataFix Then ' verifica se l'installazione è valida

            Dim tgdate As Date
            tgdate = Now ' date time corrente
            CurrDate = tgdate.Date ' Date corrente senza ora

            Dim myDate = Format$(CurrDate, "yyyyMMdd")

            ' Reorders a dd/MM/yyyy string into yyyyMMdd so that Val compares dates as plain
            ' numbers, with the year weighed most.
            Dim myDataMinInst = Right(ProType.DataMinInst, 4) &
                                        Mid(ProType.DataMinInst, 4, 2) &
                                        Left(ProType.DataMinInst, 2)
            Dim myDataMaxInst = Right(ProType.DataMaxInst, 4) &
                                        Mid(ProType.DataMaxInst, 4, 2) &
                                        Left(ProType.DataMaxInst, 2)

            ' Both bounds are strict, so installing on the exact minimum or maximum date also
            ' fails with code 175.
            If Val(myDate) > Val(myDataMinInst) And Val(myDate) < Val(myDataMaxInst) Then

            Else
                ProType.ErrProt = True
                ProType.ErrProtDesc = ProType.Spieg(175)
                ProType.ErrProtCode = "175"
                Exit Sub
            End If

            ' RmDir only removes an empty directory, so a file left inside BinDllPrg makes this
            ' step raise an error instead of recreating the folder.
            If My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\BinDllPrg") Then
                RmDir(My.Application.Info.DirectoryPath & "\BinDllPrg")
            End If

            MkDir(My.Application.Info.DirectoryPath & "\BinDllPrg")

            ' The folder is recreated so that its creation time records this installation; a later
            ' run compares the date part of that time with the stored copy.
            Dim dataOraCartella As Date
            ' ddMMyyyyhhmmss
            dataOraCartella = System.IO.File.GetCreationTime(My.Application.Info.DirectoryPath & "\BinDllPrg")

            ProType.DataOraCartellaBin_ = Format(dataOraCartella, "ddMMyyyyhhmmss")
            ProType.DataRif_ = Format(CurrDate, "ddMMyyyy") & "220419500" ' data corrente con ore minuti secondi

            ' ParseExact accepts only the dd/MM/yyyy layout and throws a FormatException on
            ' anything else.
            tgdate = Date.ParseExact(ProType.DataMaxInst, "dd/MM/yyyy", Nothing)
            tgdate = tgdate.ToUniversalTime
            dmax = tgdate.Date

            ' Days from today until the maximum date, negative once that date has passed.
            Dim ggDiff As Integer = DateAndTime.DateDiff(DateInterval.Day, CurrDate, dmax, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1)

            ' Pads the count with "@" and keeps four characters: 30 becomes "30@@", 1234 stays
            ' "1234". Val later reads "30@@" as 30, so the same count also sets the allowed number
            ' of starts.
            ProType.DeltaGG_ = Mid(ggDiff & "@@@@", 1, 4)
            ProType.MaxAvv_ = Mid(ggDiff & "@@@@", 1, 4)
            ProType.DataMax_ = ProType.DataMaxInst

            ProType.CurrentData_ = Format$(CurrDate, "dd/MM/yyyy")

            ProType.Avv_ = "0001"

            If ProType.ErrProt = False Then
                FileClose(9)
                ' Each record is read before it is changed and written back, so fields this
                ' routine does not set keep their stored bytes. The 115 length must match the size
                ' of the MyRecord structure.
                FileOpen(9, My.Application.Info.DirectoryPath & "\PROG3S.TXT", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, 115)

                FileGet(9, ProType.MyRecord, 31)
                ProType.MyRecord.Avviamenti = kript4(ProType.MaxAvv_)
                ProType.MyRecord.Accessi = kript1(ProType.Avv_)
                ProType.MyRecord.DataRif = kript(ProType.DataRif_)
                ProType.MyRecord.Codcli = kript2("999")
                FilePut(9, ProType.MyRecord, 31)

                FileGet(9, ProType.MyRecord, 49)
                ProType.MyRecord.DataMax = kript(ProType.DataMax_)
                ProType.MyRecord.DeltaGG = kript(ProType.DeltaGG_)
                ProType.MyRecord.Current = kript4(ProType.CurrentData_)
                FilePut(9, ProType.MyRecord, 49)

                FileGet(9, ProType.MyRecord, 39)
                ' Record 39 reuses the DataRif field to hold the ddMMyyyyhhmmss creation time of
                ' BinDllPrg.
                ProType.MyRecord.DataRif = Protezione.kript(ProType.DataOraCartellaBin_)
                ProType.MyRecord.Codcli = Protezione.kript2("999")
                FilePut(9, ProType.MyRecord, 39)

                FileClose(9)
            Else
                Exit Sub
            End If
        Else

            Dim tgdate As Date
            tgdate = Now ' date time corrente
            CurrDate = tgdate.Date ' Date corrente senza ora

            Dim myDate = Format$(CurrDate, "yyyyMMdd")

            tgdate = Date.ParseExact(ProType.DataMaxInst, "dd/MM/yyyy", Nothing)
            tgdate = tgdate.ToUniversalTime
            dmax = tgdate.Date


            ' Outside installation the folder must already exist, because its creation date is the
            ' reference checked below.
            If My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\BinDllPrg") Then

            Else
                ProType.ErrProt = True
                ProType.ErrProtDesc = ProType.Spieg(161)
                ProType.ErrProtCode = "161"
                Exit Sub
            End If

            Dim dataOraCartella As Date
            ' ddMMyyyyhhmmss
            dataOraCartella = System.IO.File.GetCreationTime(My.Application.Info.DirectoryPath & "\BinDllPrg")

            ProType.DataOraCartellaBin_ = Format(dataOraCartella, "ddMMyyyyhhmmss")

            ' verifica la data della cartella BinDllPrg non sia variata
            SysDataCartBinCorr = Mid(ProType.DataOraCartellaBin, 1, 8)
            SysDataCartBin = Mid(ProType.DataOraCartellaBin_, 1, 8)

            ' Compares only the first eight characters, the ddMMyyyy part, so recreating the
            ' folder on another day fails with 162, while a different time on the same day passes.
            If SysDataCartBinCorr <> SysDataCartBin Then
                ProType.ErrProt = True
                ProType.ErrProtDesc = ProType.Spieg(162)
                ProType.ErrProtCode = "162"
                Exit Sub

            End If

            ' Reuses CurrentData_ to hold the stored last-run date reordered to yyyyMMdd, for the
            ' checks that follow.
            ProType.CurrentData_ = Mid(ProType.CurrentData, 7, 4) &
                                Mid(ProType.CurrentData, 4, 2) &
                                Mid(ProType.CurrentData, 1, 2)

            myDate = Format$(CurrDate, "yyyyMMdd")

            ' A stored last-run date later than today means the system clock now reads earlier
            ' than a run already recorded.
            If Val(ProType.CurrentData_) > Val(myDate) Then
                ProType.ErrProt = True
                ProType.ErrProtDesc = ProType.Spieg(158)
                ProType.ErrProtCode = "158"
                Exit Sub
            End If

            ' Runs out when the counted starts reach the allowed number; Val ignores the "@"
            ' padding, so "30@@" minus "0030" gives 0 and fails.
            If Val(ProType.MaxAvv) - Val(ProType.Avv) <= 0 Then
                ProType.ErrProt = True
                ProType.ErrProtDesc = ProType.Spieg(159)
                ProType.ErrProtCode = "159"
                Exit Sub
            End If

            myDate = Format$(CurrDate, "yyyyMMdd")

            Dim mydatadll = Mid(ProType.DataMax, 7, 4) &
                            Mid(ProType.DataMax, 4, 2) &
                            Mid(ProType.DataMax, 1, 2)

            ' Past the stored DataMax the same code 159 is used as for exhausted starts.
            If Val(myDate) > Val(mydatadll) Then
                ProType.ErrProt = True
                ProType.ErrProtDesc = ProType.Spieg(159)
                ProType.ErrProtCode = "159"
                Exit Sub
            End If

            myDate = Format$(CurrDate, "yyyyMMdd")

            ' A second start on the same day keeps every stored value, so the counter goes up at
            ' most once per calendar day.
            If ProType.CurrentData_ = myDate Then

                ProType.Avv_ = ProType.Avv
                ProType.MaxAvv_ = ProType.MaxAvv
                ProType.DeltaGG_ = ProType.DeltaGG
                ProType.DataOraCartellaBin_ = ProType.DataOraCartellaBin
                ProType.CurrentData_ = ProType.CurrentData

            Else
                myDate = Format$(CurrDate, "dd/MM/yyyy")
                ' Counts a new day, for example "0004" becomes 5 and Right pads it back to "0005".
                Dim lutente As Integer = CInt(Val(ProType.Avv) + 1)
                ProType.Avv_ = Right("0000" & lutente, 4)
                ' The remaining days are recomputed against today; MaxAvv is carried over
                ' unchanged from the file.
                Dim delta As Integer = DateAndTime.DateDiff(DateInterval.Day, CurrDate, dmax, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1)
                ProType.DeltaGG_ = Mid(delta & "@@@@", 1, 4)
                ProType.MaxAvv_ = ProType.MaxAvv
                ProType.CurrentData_ = Format$(CurrDate, "dd/MM/yyyy")

                ' Recreating the folder moves its creation date to today, so tomorrow's folder
                ' check matches the date stored below.
                If My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\BinDllPrg") Then
                    RmDir(My.Application.Info.DirectoryPath & "\BinDllPrg")
                End If

                MkDir(My.Application.Info.DirectoryPath & "\BinDllPrg")

                'ddMMyyyyhhmmss
                dataOraCartella = System.IO.File.GetCreationTime(My.Application.Info.DirectoryPath & "\BinDllPrg")

                ProType.DataOraCartellaBin_ = Format(dataOraCartella, "ddMMyyyyhhmmss")

            End If


            ' Unlike installation, this write-back changes only the counter, the remaining-days
            ' field, the last-run date and the folder time; DataMax and Codcli are left as they
            ' are.
            FileClose(9)
            FileOpen(9, My.Application.Info.DirectoryPath & "\PROG3S.TXT", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, 115)
            FileGet(9, ProType.MyRecord, 31)
            ProType.MyRecord.Avviamenti = Protezione.kript4(ProType.MaxAvv_)
            ProType.MyRecord.Accessi = Protezione.kript1(ProType.Avv_)
            FilePut(9, ProType.MyRecord, 31)

            FileGet(9, ProType.MyRecord, 49)
            ProType.MyRecord.DeltaGG = Protezione.kript(ProType.DeltaGG_)
            ProType.MyRecord.Current = Protezione.kript4(ProType.CurrentData_)
            FilePut(9, ProType.MyRecord, 49)

            FileGet(9, ProType.MyRecord, 39)
            ProType.MyRecord.DataRif = Protezione.kript(ProType.DataOraCartellaBin_)
            FilePut(9, ProType.MyRecord, 39)

            FileClose(9)

        End If

    End Sub

    ''' <summary>
    ''' Decodes PROG3S.TXT into ProType fields in the order of records 31, 49 and 39, picking for
    ''' each field the decoder that matches its encoder. DataMax read from record 31 is overwritten
    ''' by the value in record 49, and the DataRif field gives DataRif, DataFix or
    ''' DataOraCartellaBin depending on which record it came from.
    ''' </summary>
    Public Shared Sub ReadProtFile()


        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\PROG3S.TXT") Then

        Else
            ProType.ErrProt = True
            ProType.ErrProtDesc = ProType.Spieg(163)
            ProType.ErrProtCode = "163"
            Exit Sub
        End If

        ' leggi file protect
        FileClose(9)
        ' Opened ReadWrite and Shared so Protection can reopen the same file with the same record
        ' length; closing number 9 first avoids an error if it is still open.
        FileOpen(9, My.Application.Info.DirectoryPath & "\PROG3S.TXT", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, 115)

        'Cliente
        FileGet(9, ProType.MyRecord, 31) ' In Protect PELTELOR sono indicati i byte da saltare nella lettura prendendoli dal file e non dal descrittore dei vari dati senza i 12 byte iniziali
        ProType.Cliente = unkript(ProType.MyRecord.Cliente)
        ProType.User = unkript2(ProType.MyRecord.User)
        ProType.MaxAvv = unkript4(ProType.MyRecord.Avviamenti)
        ProType.DataRif = unkript(ProType.MyRecord.DataRif)
        ProType.Avv = unkript1(ProType.MyRecord.Accessi)
        ProType.DataCli = unkript(ProType.MyRecord.DataCliente)
        ProType.DataMax = unkript(ProType.MyRecord.DataMax)
        ProType.TipoPrg = unkript2(ProType.MyRecord.TipoPrg)
        ProType.DataMaxInst = unkript3(ProType.MyRecord.DMaxIns)

        FileGet(9, ProType.MyRecord, 49)
        ProType.DataMax = unkript(ProType.MyRecord.DataMax)
        ProType.DataFix = unkript(ProType.MyRecord.DataRif)
        ProType.MaxAvvPrec = unkript4(ProType.MyRecord.Avviamenti)
        ProType.DeltaGG = unkript(ProType.MyRecord.DeltaGG)
        ProType.DataMinInst = unkript2(ProType.MyRecord.DMinIns)
        ProType.CurrentData = unkript4(ProType.MyRecord.Current)
        ProType.CodCli = unkript2(ProType.MyRecord.Codcli)

        FileGet(9, ProType.MyRecord, 39)
        ProType.DataOraCartellaBin = unkript(ProType.MyRecord.DataRif)

        FileClose(9)

    End Sub
    ''' <summary>
    ''' Fills the message table indexed by error code. Only the codes set here have text, and
    ''' Protection uses 158, 159, 161, 162, 164 and 175 of them.
    ''' </summary>
    Public Shared Sub LoadSpiegaz()
        ProType.Spieg(158) = "System date not correct"
        ProType.Spieg(159) = "DLL espired"
        ProType.Spieg(160) = "Using the program is due to expire, you can request a new activation before expiration." & vbLf & vbCr
        ProType.Spieg(161) = "Folder not found"
        ProType.Spieg(162) = "System date folder not correct "
        ProType.Spieg(163) = "CONFIGURATION FILE NOT FOUND"
        ProType.Spieg(164) = "Configuration file not correct"
        ProType.Spieg(175) = "Error : installation out of date"
        ProType.Spieg(167) = "Code not correct "

    End Sub

    ''' <summary>
    ''' Adds 132 plus a position offset to characters whose code is below 124 minus that offset, and
    ''' copies the others unchanged; the offset runs 0 to 9 and starts again. For example "5" (code
    ''' 53) in first place becomes code 185. unkript reverses it using the same cycle.
    ''' </summary>
    Public Shared Function kript(ByRef krOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Nchr As Integer
        Dim myRec As String = ""
        Dim mycarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 0

        For i = 1 To Len(krOrg) Step 1
            mycarattere = Mid(krOrg, i, 1)
            Nchr = Asc(mycarattere)
            ' The threshold falls by one as the offset grows, so the shifted code stays between
            ' 132 and 255.
            If (Nchr < 124 - posiz) Then
                Nchr = Nchr + 132 + posiz
            End If
            myRec = myRec & Chr(Nchr)
            If posiz = 9 Then
                posiz = 0
            Else
                posiz = posiz + 1
            End If

        Next i

        krD = myRec


        kript = krD

        Return krD
    End Function
    ''' <summary>
    ''' Adds 16 plus an offset that runs 1, 3, 5, 7, 9, 0, 2, 4, 6, 8, 10 and then 0, 2 and so on.
    ''' "0001" becomes codes 65, 67, 69, 72; unkript1 subtracts the same amounts.
    ''' </summary>
    Public Shared Function kript1(ByRef krOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Appo As String
        Dim myRec As String = ""
        Dim myCarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 1

        For i = 1 To Len(krOrg) Step 1
            myCarattere = Mid(krOrg, i, 1)
            Appo = Chr(Asc(myCarattere) + 16 + posiz)
            myRec = myRec & Appo
            If posiz >= 9 Then
                posiz = 0
            Else
                posiz = posiz + 2
            End If

        Next i

        krD = myRec

        kript1 = krD
        Return krD
    End Function

    ''' <summary>
    ''' Subtracts 10 and adds an offset cycling 6, 9, 12, 0, 3, 6 and so on, so "999" becomes codes
    ''' 53, 56, 59; unkript2 adds 10 and subtracts the same offset.
    ''' </summary>
    Public Shared Function kript2(ByRef krOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Appo As String
        Dim myRec As String = ""
        Dim myCarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 6

        For i = 1 To Len(krOrg) Step 1
            myCarattere = Mid(krOrg, i, 1)
            Appo = Chr(Asc(myCarattere) - 10 + posiz)
            myRec = myRec & Appo
            If posiz >= 10 Then
                posiz = 0
            Else
                posiz = posiz + 3
            End If

        Next i

        krD = myRec

        kript2 = krD
        Return krD
    End Function

    ''' <summary>
    ''' Adds 16 plus an offset that starts at 3, rises by one to 9 and then wraps to 0; unkript3
    ''' undoes it with the same cycle.
    ''' </summary>
    Public Shared Function kript3(ByRef krOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Appo As String
        Dim myRec As String = ""
        Dim myCarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 3

        For i = 1 To Len(krOrg) Step 1
            myCarattere = Mid(krOrg, i, 1)
            Appo = Chr(Asc(myCarattere) + 16 + posiz)
            myRec = myRec & Appo
            If posiz = 9 Then
                posiz = 0
            Else
                posiz = posiz + 1
            End If

        Next i

        krD = myRec

        kript3 = krD
        Return krD
    End Function

    ''' <summary>
    ''' Adds 10 plus an offset cycling 8, 10, 0, 2, 4, 6, 8, 10; "01" becomes codes 66 and 69, and
    ''' unkript4 takes the same amounts back off.
    ''' </summary>
    Public Shared Function kript4(ByRef krOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Appo As String
        Dim myRec As String = ""
        Dim myCarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 8

        For i = 1 To Len(krOrg) Step 1
            myCarattere = Mid(krOrg, i, 1)
            Appo = Chr(Asc(myCarattere) + 10 + posiz)
            myRec = myRec & Appo
            If posiz >= 10 Then
                posiz = 0
            Else
                posiz = posiz + 2
            End If

        Next i

        krD = myRec

        kript4 = krD
        Return krD
    End Function
    ''' <summary>
    ''' Undoes kript by taking off 132 plus the offset wherever a code is above that sum; lower
    ''' codes are returned as they are, which matches characters kript left unchanged.
    ''' </summary>
    Public Shared Function unkript(ByRef UnkrOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Nchr As Integer
        Dim myRec As String = ""
        Dim myCarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 0

        For i = 1 To Len(UnkrOrg) Step 1
            myCarattere = Mid(UnkrOrg, i, 1)
            Nchr = Asc(myCarattere)
            If (Nchr > 132 + posiz) Then Nchr = Nchr - 132 - posiz
            myRec = myRec & Chr(Nchr)
            If posiz = 9 Then
                posiz = 0
            Else
                posiz = posiz + 1
            End If

        Next i

        krD = myRec

        Return krD
    End Function

    ''' <summary>
    ''' Undoes kript1 by taking off 16 plus the same 1, 3, 5 offset cycle, so the input must start
    ''' at the first encoded character.
    ''' </summary>
    Public Shared Function unkript1(ByRef krOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Appo As String
        Dim myRec As String = ""
        Dim myCarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 1

        For i = 1 To Len(krOrg) Step 1
            myCarattere = Mid(krOrg, i, 1)
            Appo = Chr(Asc(myCarattere) - 16 - posiz)
            myRec = myRec & Appo
            If posiz >= 9 Then
                posiz = 0
            Else
                posiz = posiz + 2
            End If

        Next i

        krD = myRec

        Return krD
    End Function

    ''' <summary>
    ''' Undoes kript2: adds 10 and subtracts the offset from the same 6, 9, 12, 0 cycle.
    ''' </summary>
    Public Shared Function unkript2(ByRef krOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Appo As String
        Dim myRec As String = ""
        Dim myCarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 6

        For i = 1 To Len(krOrg) Step 1
            myCarattere = Mid(krOrg, i, 1)
            Appo = Chr(Asc(myCarattere) + 10 - posiz)
            myRec = myRec & Appo
            If posiz >= 10 Then
                posiz = 0
            Else
                posiz = posiz + 3
            End If

        Next i

        krD = myRec

        unkript2 = krD
        Return krD
    End Function

    ''' <summary>
    ''' Undoes kript3 by subtracting 16 plus the offset that starts at 3 and wraps after 9.
    ''' </summary>
    Public Shared Function unkript3(ByRef krOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Appo As String
        Dim myRec As String = ""
        Dim myCarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 3

        For i = 1 To Len(krOrg) Step 1
            myCarattere = Mid(krOrg, i, 1)
            Appo = Chr(Asc(myCarattere) - 16 - posiz)
            myRec = myRec & Appo
            If posiz = 9 Then
                posiz = 0
            Else
                posiz = posiz + 1
            End If

        Next i

        krD = myRec

        Return krD
    End Function

    ''' <summary>
    ''' Undoes kript4 by subtracting 10 plus the offset from the 8, 10, 0, 2 cycle.
    ''' </summary>
    Public Shared Function unkript4(ByRef krOrg As String)
        Dim krD As String
        Dim i As Integer
        Dim Appo As String
        Dim myRec As String = ""
        Dim myCarattere As String
        Dim posiz As Integer

        krD = ""

        posiz = 8

        For i = 1 To Len(krOrg) Step 1
            myCarattere = Mid(krOrg, i, 1)
            Appo = Chr(Asc(myCarattere) - 10 - posiz)
            myRec = myRec & Appo
            If posiz >= 10 Then
                posiz = 0
            Else
                posiz = posiz + 2
            End If

        Next i

        krD = myRec

        unkript4 = krD
        Return krD
    End Function

End Class
