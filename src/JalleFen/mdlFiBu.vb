' Imports a fixed-width bookkeeping file into the FiBu store of a PayrollDatabase, and exports
' booking rows from tblBuchungen to a semicolon-separated file. The import measures the first line
' of the file and looks up the layout rows in tblJalleFenportFiBu that match that length. From
' per-type field widths that depend on the selected line-ending format, it derives the record
' stride. It then reads each record at its fixed offset, slices it into the module-level mdbRecord
' array and calls FiBuAdd. The export writes one line per booking, filtered by the cash and
' invoice checkboxes. Both routines report to frmLohnEx1 and keep a step number that their error
' handler shows as Fehler-ID.
Imports PayrollExport
Namespace Global.JalleFen
Module mdlFiBu

    ''' <summary>
    ''' Imports the fixed-width file one FiBuAdd per record, using the rows of tblJalleFenportFiBu
    ''' whose VerRowSize equals the measured line length. Returns "" on every path.
    ''' </summary>
    Function fktFiBuImpProc(ByVal strImpFile As String)
        ' Measured length of the first line, including its terminator. The count starts at 1 and
        ' grows once per byte before the LF. For example, "ABC" followed by LF gives 4, and with
        ' CR LF it gives 5.
        Dim lngImpRowSize As Integer
        ' Line-ending format: 0, 1 or 2, set from the three radio buttons. If none is checked, the
        ' Short default of 0 is kept.
        Dim intFormat As Short
        Dim conMDB As PayrollDatabase
        Dim rs As ADODB.Recordset
        Dim strSQL, strTyp As String
        Dim varImpWert As Object
        Dim varOutput As Object
        Dim strZieltabelle As String
        Dim lngImpPos As Integer
        Dim intImpLen As Short
        Dim intImpLfdNr As Short
        Dim strVerImp As String
        Dim lngImpFile As Integer
        Dim lngImpFileLen As Integer
        Dim lngAnzDatensaetze As Integer
        Dim intImpRowCount As Short
        Dim intImpPos As Short
        Dim strImpStep As String
        Dim strImpWert As Object
        Dim bolContinue As Boolean
        Dim lngDatensatz As Integer
        ' Progress marker shown as Fehler-ID by ErrorHandler. After a failed FiBuAdd it holds that
        ' call's return code instead.
        Dim shortImpStep As Short
        Dim bytChar As Byte

        strImpWert = ""
        varImpWert = ""
        strZieltabelle = ""

        conMDB = New PayrollDatabase

        rs = New ADODB.Recordset
        bolContinue = False

        ' From here on, any runtime error jumps to ErrorHandler, which closes the file handle and
        ' the connection before showing the step number.
        On Error GoTo ErrorHandler

        'Verbindung herstellen
        shortImpStep = 1
        ' A nonzero return from ConInit is treated as failure, and the function leaves before any
        ' data is touched.
        If conMDB.ConInit(strMDBFile, "DB_PASSWORD_PLACEHOLDER") > 0 Then
            fktFiBuImpProc = ""
            Exit Function
        End If

        'FiBu-Datenbank löschen
        shortImpStep = 2
        ' The existing FiBu data is cleared before the file is checked, so every later abort
        ' leaves that store empty.
        conMDB.FiBuClear()

        'Anzeige initialisieren
        shortImpStep = 3
        frmLohnEx1.ctlDatensätzeFiBu.Text = ""
        frmLohnEx1.ctlFil.Text = ""
        frmLohnEx1.ctlMsg.Text = "Verbindung zu Datenbank " & strMDBFile & " hergestellt..." & Chr(13) & Chr(10)

        'Anzahl Perioden ermitteln
        shortImpStep = 4
        ' Counts every row of the layout table, across all VerRowSize values. After the loop the
        ' count equals the row count, and subtracting one turns it into the highest index used by
        ' ReDim below.
        intImpRowCount = 0
        strSQL = "SELECT * FROM tblJalleFenportFiBu;"
        rs.Open(strSQL, conMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Do
            intImpRowCount = intImpRowCount + 1
            rs.MoveNext()
        Loop Until rs.EOF = True
        rs.Close()
        intImpRowCount = intImpRowCount - 1

        'Import-Format festlegen
        shortImpStep = 5
        ' The checks run in order, so if several buttons were checked, the last match (Unix) would
        ' win.
        If frmLohnEx1.ctlFormatWebOpti.Checked = True Then
            intFormat = 0
        End If
        If frmLohnEx1.ctlFomatWindows.Checked = True Then
            intFormat = 2
        End If
        If frmLohnEx1.ctlFormatUnix.Checked = True Then
            intFormat = 1
        End If

        'Datensatzlänge bestimmen (eingelesene Version)
        shortImpStep = 6
        ' Reads the file byte by byte in binary mode until the first LF or end of file, so only
        ' the first line decides which layout applies.
        lngImpFile = FreeFile()
        FileOpen(lngImpFile, strImpFile, OpenMode.Binary)
        lngImpRowSize = 1
        Do Until EOF(lngImpFile) = True
            FileGet(lngImpFile, bytChar)
            If bytChar = 10 Then Exit Do
            lngImpRowSize = lngImpRowSize + 1
        Loop
        FileClose(lngImpFile)

        'Datensatzlänge bestimmen (Vorgabe)
        shortImpStep = 7
        lngImpPos = 0
        intImpLfdNr = 0

        shortImpStep = 8
        ' Only layout rows whose VerRowSize equals the measured first-line length define this
        ' file's fields.
        strSQL = "SELECT * FROM tblJalleFenportFiBu WHERE VerRowSize=" & lngImpRowSize & ";"
        rs.Open(strSQL, conMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' With no matching layout the import stops after the message; the button the user presses
        ' makes no difference.
        If rs.EOF = True Then
            varOutput = MsgBox("Die Zeilenlänge " & lngImpRowSize & " ist nicht kompatibel zu diesem Dateiformat!", vbOKCancel + vbCritical, strVersion)
            rs.Close()
            conMDB.ConClose()
            fktFiBuImpProc = ""
            Exit Function
        Else
            Do Until rs.EOF = True
                strTyp = rs.Fields("Type").Value
                Select Case strTyp
                    Case "N"
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 15
                            Case 1 'Unix
                                intImpLen = 30
                            Case 2 'Windows
                                intImpLen = 85
                        End Select
                    Case "B"
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 1
                            Case 1 'Unix
                                intImpLen = 3
                            Case 2 'Windows
                                intImpLen = 1
                        End Select
                    Case "D"
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 10
                            Case 1 'Unix
                                intImpLen = 10
                            Case 2 'Windows
                                intImpLen = 10
                        End Select
                    Case "Y"
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 3
                            Case 1 'Unix
                                intImpLen = 3
                            Case 2 'Windows
                                intImpLen = 5
                        End Select
                    Case "I"
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 10
                            Case 1 'Unix
                                intImpLen = 11
                            Case 2 'Windows
                                intImpLen = 11
                        End Select
                    Case "S"
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 5
                            Case 1 'Unix
                                intImpLen = 6
                            Case 2 'Windows
                                intImpLen = 6
                        End Select
                    Case Else
                        intImpLen = rs.Fields("Len").Value
                End Select

                lngImpPos = lngImpPos + intImpLen
                intImpLfdNr = intImpLfdNr + 1
                rs.MoveNext()
            Loop
        End If

        shortImpStep = 9
        rs.Close()

        ' Adds the line terminator to the summed widths: 1 byte for formats 0 and 1, and 2 bytes
        ' for format 2. The 99 from the example becomes a stride of 101.
        Select Case intFormat
            Case 0 'Weboptimiert
                lngImpPos = lngImpPos + 1
            Case 1 'Unix
                lngImpPos = lngImpPos + 1
            Case 2 'Windows
                lngImpPos = lngImpPos + 2
        End Select

        'Datensatzlänge bestimmen (positionieren)
        shortImpStep = 10
        ' The layout was chosen by the measured length, but records are positioned by the computed
        ' stride. On a mismatch, OK continues with the computed stride and Cancel aborts.
        If lngImpRowSize <> lngImpPos Then
            varOutput = MsgBox("ACHTUNG: Die erwartete Zeilenlänge (" & lngImpPos & ") stimmt nicht mit der tatsächlichen Zeilenlänge (" & lngImpRowSize & ") überein!" & Chr(13) &
                                    "BITTE ÜBERPRÜFEN SIE DAS DATEIFORMAT!", vbOKCancel + vbCritical, strVersion)

            If varOutput = MsgBoxResult.Cancel Then
                conMDB.ConClose()
                fktFiBuImpProc = ""
                Exit Function
            End If
        End If

        'Anzahl Sätze bestimmen
        lngImpFileLen = FileLen(strImpFile)
        ' "/" divides as Double and the assignment to Integer rounds, so 1000 / 122 = 8.2 gives 8.
        lngAnzDatensaetze = lngImpFileLen / lngImpPos

        'Datei öffnen
        shortImpStep = 11
        ' The file is opened for Input, but each record is located with Seek and read with
        ' InputString by byte count, so line breaks do not decide where a record starts.
        lngImpFile = FreeFile()
        FileOpen(lngImpFile, strImpFile, OpenMode.Input)

        shortImpStep = 12
        ' The progress maximum is the rounded record count from the file size divided by the
        ' stride.
        frmLohnEx1.ProgressBar1.Maximum = lngAnzDatensaetze
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True

        strVerImp = "Geliefertes Import-Format: " & lngImpRowSize.ToString & Chr(13) & Chr(10)
        'Array neu dimensionieren
        shortImpStep = 13
        ' Erase followed by ReDim gives an array with one slot per row of the whole layout table,
        ' holding no values from an earlier run.
        Erase mdbRecord
        ReDim mdbRecord(intImpRowCount)

        lngDatensatz = 0

        'Hauptschleife (Ein Durchlauf = ein Datensatz- Lesen, Verarbeiten und Backup)
        Do Until EOF(lngImpFile) = True
            'Position einlesen
            shortImpStep = 14
            ' Seek positions start at 1, so record k begins at k * stride + 1. With a stride of
            ' 101, record 2 starts at byte 203.
            Seek(lngImpFile, lngDatensatz * lngImpPos + 1)

            'Datensatz einlesen
            shortImpStep = 15
            ' Reads the whole stride, including the terminator. The fields cover only the leading
            ' part, so the terminator bytes are never mapped. A last record without its
            ' terminator is read up to the end of the file.
            strImpWert = InputString(lngImpFile, Math.Min(lngImpPos, FileLen(strImpFile) - lngDatensatz * lngImpPos))

            'Initialisierung
            intImpLfdNr = 0
            ' Mid counts from 1, so the first field starts at character 1 of the record string.
            intImpPos = 1

            'Verarbeitung des Satzes
            shortImpStep = 16
            ' ORDER BY LfdNr fixes the field order, and the offsets below build up in that order.
            ' The sizing query above needed no order because a sum does not depend on it.
            strSQL = "SELECT * FROM tblJalleFenportFiBu WHERE VerRowSize=" & lngImpRowSize & " ORDER BY LfdNr;"

            shortImpStep = 17
            ' The layout recordset is reopened for every record and closed again after its fields
            ' are mapped.
            rs.Open(strSQL, conMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            bolContinue = False
            'Schleife pro Importelement
            Do
                varOutput = rs.Fields("Type").Value
                ' An empty Type, Zieltabelle or Contd ends the field loop for this record, leaving
                ' the later slots unwritten in this pass.
                If varOutput & "" = "" Then
                    shortImpStep = 18
                    Exit Do
                End If
                strTyp = CStr(varOutput)
                Select Case strTyp
                    Case "N"
                        shortImpStep = 19
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 15
                            Case 1 'Unix
                                intImpLen = 30
                            Case 2 'Windows
                                intImpLen = 85
                        End Select
                    Case "B"
                        shortImpStep = 20
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 1
                            Case 1 'Unix
                                intImpLen = 3
                            Case 2 'Windows
                                intImpLen = 1
                        End Select
                    Case "D"
                        shortImpStep = 21
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 10
                            Case 1 'Unix
                                intImpLen = 10
                            Case 2 'Windows
                                intImpLen = 10
                        End Select
                    Case "Y"
                        shortImpStep = 22
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 3
                            Case 1 'Unix
                                intImpLen = 3
                            Case 2 'Windows
                                intImpLen = 5
                        End Select
                    Case "I"
                        shortImpStep = 23
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 10
                            Case 1 'Unix
                                intImpLen = 11
                            Case 2 'Windows
                                intImpLen = 11
                        End Select
                    Case "S"
                        shortImpStep = 24
                        Select Case intFormat
                            Case 0 'Weboptimiert
                                intImpLen = 5
                            Case 1 'Unix
                                intImpLen = 6
                            Case 2 'Windows
                                intImpLen = 6
                        End Select
                    Case Else
                        intImpLen = rs.Fields("Len").Value
                End Select

                shortImpStep = 25
                varOutput = rs.Fields("Zieltabelle").Value
                If varOutput & "" = "" Then
                    shortImpStep = 26
                    Exit Do
                End If
                strZieltabelle = CStr(varOutput)

                shortImpStep = 27
                varOutput = rs.Fields("Contd").Value
                If varOutput & "" = "" Then
                    shortImpStep = 28
                    Exit Do
                End If

                strImpStep = CStr(varOutput)
                shortImpStep = 29
                ' Takes intImpLen characters starting at the running offset and trims the padding.
                ' If the record is shorter than the offset, Mid returns a shorter or empty string
                ' rather than failing.
                varImpWert = Trim(Mid(strImpWert, intImpPos, intImpLen))

                shortImpStep = 31
                ' Each slot holds the target table, the target field name taken from Contd, the
                ' trimmed text and the type code. FiBuAdd is called right after the slots are
                ' filled.
                mdbRecord(intImpLfdNr).strTable = strZieltabelle
                mdbRecord(intImpLfdNr).strFeld = strImpStep
                mdbRecord(intImpLfdNr).varWert = varImpWert
                mdbRecord(intImpLfdNr).strTyp = strTyp

                shortImpStep = 32
                ' The offset moves past this field. Fields of widths 10, 85 and 5 start at 1, 11
                ' and 96.
                intImpPos = intImpPos + intImpLen
                intImpLfdNr = intImpLfdNr + 1

                shortImpStep = 33
                rs.MoveNext()
            Loop Until rs.EOF = True

            shortImpStep = 34
            rs.Close()

            'Kopfdaten drucken
            If lngDatensatz = 0 Then
                ' Prints the delivered-format line once, before the first record.
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & strVerImp & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                System.Windows.Forms.Application.DoEvents()
            End If

            shortImpStep = 35
            ' Slot 0 is the first field in LfdNr order, and its value is shown as the booking
            ' number.
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Buchungsnummer: " & mdbRecord(0).varWert.ToString & "..."

            'FiBu-Datensatz hinzufügen
            shortImpStep = 36
            ' FiBuAdd returns 0 on success. Any other value is copied into the step marker so that
            ' the error message shows that code.
            varOutput = conMDB.FiBuAdd
            If varOutput <> 0 Then
                shortImpStep = CShort(varOutput)
                GoTo ErrorHandler
            End If

            'Datensatz abschließen
            shortImpStep = 38
            ' The progress bar shows the zero-based index of the record just added.
            frmLohnEx1.ProgressBar1.Value = lngDatensatz
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK" & Chr(13) & Chr(10)
            System.Windows.Forms.Application.DoEvents()

            shortImpStep = 39
            ' Stops once the index reaches the rounded record count computed before the loop.
            If lngDatensatz >= lngAnzDatensaetze Then
                Exit Do
            End If

            lngDatensatz = lngDatensatz + 1

            shortImpStep = 40
            ' Three exits end the loop: EOF, reaching lngAnzDatensaetze, or fewer bytes left than
            ' one record without its terminator. Example: 366 bytes at stride 122 leave 244, then
            ' 122, then 0, so three records are read and lngDatensatz ends at 3.
            lngImpFileLen = lngImpFileLen - lngImpPos
            If lngImpFileLen < lngImpPos - IIf(intFormat = 2, 2, 1) Then Exit Do
        Loop

        'Datei schließen
        shortImpStep = 41
        ' The file is closed before the display update. The connection stays open because
        ' FiBuCount and FiBuFil are read from it below.
        FileClose(lngImpFile)

        'Anzeige aktualisieren
        shortImpStep = 42
        frmLohnEx1.ctlDatensätzeFiBu.Text = conMDB.FiBuCount
        frmLohnEx1.ctlFil.Text = conMDB.FiBuFil
        frmLohnEx1.ProgressBar1.Visible = False
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & lngDatensatz & " Datensätze erfolgreich importiert."
        ' Marks the import as done on the form only after every record has been added and the loop
        ' has ended normally.
        frmLohnEx1.ctlStammOK.CheckState = System.Windows.Forms.CheckState.Checked
        shortImpStep = 43
        conMDB.ConClose()

        fktFiBuImpProc = ""
        Exit Function

ErrorHandler:
        ' Shared exit for runtime errors and for a failed FiBuAdd. It closes the file handle and
        ' the connection, then reports the error text with the last step number.
        FileClose(lngImpFile)
        conMDB.ConClose()
        varOutput = MsgBox("Ein Fehler ist aufgetreten." & Chr(13) & "Fehlerbeschreibung: " & Err.Description & Chr(13) & "Fehler-ID=" & shortImpStep, MsgBoxStyle.Exclamation, strVersion)
        fktFiBuImpProc = ""

    End Function

    ''' <summary>
    ''' Writes every row of tblBuchungen that passes the checkbox filters as one semicolon-separated
    ''' line. It returns 0 on every path that reaches Exit Function; the error path does not set the
    ''' result.
    ''' </summary>
    Function fktStOutputFiBu(ByVal intVersion As Integer)
        Dim shortStep As Short
        Dim conMDB As New PayrollDatabase
        Dim objCommon As RegExp.Engine
        Dim objReg As Microsoft.Win32.RegistryKey
        Dim objOutput As Object
        Dim objRS As New ADODB.Recordset

        'Objekte dimensionieren
        objCommon = New RegExp.EngineClass

        Dim strSQL As String
        Dim lngFile As Integer
        Dim lngFiBuCount As Integer
        Dim lngCounter As Integer
        Dim lngAnzahl As Integer

        Dim strJahrPath As String
        Dim strBackupFile As String
        Dim strMsgTitle As String = ""
        Dim strTmpText As String = ""
        Dim datAktuell As Date

        On Error GoTo ErrorHandler

        ' Step numbers start at 29000 so that this routine's Fehler-ID values do not overlap those
        ' of the import.
        shortStep = 29000
        conMDB.ConInit(strMDBFile, "DB_PASSWORD_PLACEHOLDER")

        shortStep = 29001
        frmLohnEx1.ctlMsg.Text = ""

        shortStep = 29002
        lngAnzahl = conMDB.FiBuFil

        shortStep = 29003
        lngFiBuCount = conMDB.FiBuCount

        ' With no imported rows there is nothing to export, so the routine returns 0 before the
        ' file dialog is shown.
        If lngFiBuCount = 0 Then
            objOutput = MsgBox("Es sind keine Daten eingelesen worden.", vbInformation, strVersion)
            conMDB.ConClose()
            fktStOutputFiBu = 0
            Exit Function
        End If

        shortStep = 29004
        ' Opens the key read-only to get the last output folder. A missing key falls back to the
        ' root of drive C.
        objReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", False)
        If objReg Is Nothing Then
            strJahrPath = "C:\"
        Else
            strJahrPath = CStr(objReg.GetValue("LastOutputDirFiBu"))
            objReg.Close()
        End If

        shortStep = 29005
        ' The remembered folder and the default file name seed the save dialog.
        objOutput = UpgradeSupport.Pit_COM_DLL_1Dialogs_definst.FileSaveDialog(0, False, "CSV", "Buchungsexport Datev ReWe", strJahrPath, "BUCHUNGEN.CSV")
        objOutput = objCommon.Replace(objOutput, "*.", "\1")
        ' An empty dialog result ends the export with a cancel message, and no file is written.
        If objOutput & "" = "" Then
            frmLohnEx1.ctlMsg.Text = "Buchungsexport (Datev ReWe) abgebrochen."
            conMDB.ConClose()
            fktStOutputFiBu = 0
            Exit Function
        End If

        shortStep = 29006
        frmLohnEx1.ctlMsg.Text = "Buchungsexport (Datev ReWe)" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        strBackupFile = Trim(CStr(objOutput))
        ' Reopens the key for writing, creating it if it is missing. It stores what SplitPath
        ' returns for the chosen path, which becomes the starting folder of the next dialog.
        objReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", True)
        If objReg Is Nothing Then
            objReg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\\LohnEx")
        End If
        objReg.SetValue("LastOutputDirFiBu", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, strBackupFile))
        objReg.Close()

        ' Any existing file at the chosen path is deleted before it is opened for output.
        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(strBackupFile) Then
            Kill(strBackupFile)
        End If

        shortStep = 29007
        lngFile = FreeFile()
        FileOpen(lngFile, strBackupFile, OpenMode.Output)

        If intVersion = 1 Then
            strSQL = "SELECT * FROM tblBuchungen ORDER BY BuchungID;"
        Else
            strSQL = "SELECT * FROM tblBuchungen ORDER BY BuchungID;"
        End If

        lngCounter = 0

        'Backup durchführen
        shortStep = 29008
        ' The loop body runs before the first EOF check, so the first row is read as soon as the
        ' recordset opens.
        objRS.Open(strSQL, conMDB.conMDB, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Do
            ' A row counts as a cash booking when KONTO or GEGENKONTO is "1000". Appending ""
            ' turns a Null field into an empty string before the comparison.
            If CStr(objRS.Fields("KONTO").Value & "") = "1000" Or CStr(objRS.Fields("GEGENKONTO").Value & "") = "1000" Then
                shortStep = 29009
                ' The chkKasse box controls cash rows and chkRechnungen controls all others. A row
                ' whose BELEGDATUM is not a date is skipped without a message and is not counted.
                If frmLohnEx1.chkKasse.Checked = True Then
                    If IsDate(objRS.Fields("BELEGDATUM").Value) Then
                        shortStep = 29010
                        datAktuell = CDate(objRS.Fields("BELEGDATUM").Value)
                        ' The line holds Curr, S for a negative or H for a non-negative BETRAG,
                        ' the absolute amount, KONTO, BELEGNR, the day and month, GEGENKONTO and
                        ' KOSTENSTELLE. A BETRAG of -12.5 on 3 March gives S, the absolute amount
                        ' 12.5 and a date field of 03.03. without a year.
                        PrintLine(lngFile, objRS.Fields("Curr").Value.ToString() & ";" & IIf(CDbl(objRS.Fields("BETRAG").Value.ToString()) < 0, "S", "H") & ";" & System.Math.Abs(objRS.Fields("BETRAG").Value) & ";" & objRS.Fields("KONTO").Value.ToString & ";" & objRS.Fields("BELEGNR").Value.ToString & ";" & Format(datAktuell.Day, "00") & "." & Format(datAktuell.Month, "00") & "." & ";" & objRS.Fields("GEGENKONTO").Value.ToString & ";" & objRS.Fields("KOSTENSTELLE").Value.ToString)
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK (Kassenbuchung) " & Format(objRS.Fields("BETRAG").Value, "0.00") & Chr(13) & Chr(10)
                        lngCounter = lngCounter + 1
                    End If
                Else
                    ' Cash rows that are filtered out are only logged with their amount. They are
                    ' neither written nor counted.
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Kassenbuchung nicht exportiert " & Format(objRS.Fields("BETRAG").Value, "0.00") & Chr(13) & Chr(10)
                End If
            Else
                If frmLohnEx1.chkRechnungen.Checked = True Then
                    If IsDate(objRS.Fields("BELEGDATUM").Value) Then
                        shortStep = 29011
                        datAktuell = CDate(objRS.Fields("BELEGDATUM").Value)
                        ' Same layout as the cash line, but the sign test compares BETRAG directly
                        ' instead of converting it with CDbl first.
                        PrintLine(lngFile, objRS.Fields("Curr").Value.ToString() & ";" & IIf(objRS.Fields("BETRAG").Value < 0, "S", "H") & ";" & System.Math.Abs(objRS.Fields("BETRAG").Value) & ";" & objRS.Fields("KONTO").Value.ToString & ";" & objRS.Fields("BELEGNR").Value.ToString & ";" & Format(datAktuell.Day, "00") & "." & Format(datAktuell.Month, "00") & "." & ";" & objRS.Fields("GEGENKONTO").Value.ToString & ";" & objRS.Fields("KOSTENSTELLE").Value.ToString)
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK (Ausgangsrechnung) " & Format(objRS.Fields("BETRAG").Value, "0.00") & Chr(13) & Chr(10)
                        lngCounter = lngCounter + 1
                    End If
                Else
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Ausgangsrechnung nicht exportiert " & Format(objRS.Fields("BETRAG").Value, "0.00") & Chr(13) & Chr(10)
                End If
            End If

            shortStep = 29012
            objRS.MoveNext()
        Loop Until objRS.EOF = True

        objRS.Close()

        'Datei schließen
        shortStep = 29013
        FileClose(lngFile)
        conMDB.ConClose()

        'Anzeige aktualisieren
        shortStep = 29014
        frmLohnEx1.ProgressBar1.Visible = False
        ' The total counts only lines actually written, not rows that were skipped or filtered
        ' out.
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & lngCounter & " Buchungen erfolgreich exportiert."
        System.Windows.Forms.Application.DoEvents()

        fktStOutputFiBu = 0
        Exit Function

ErrorHandler:
        FileClose(lngFile)
        ' Steps 29009 to 29012 are set while the recordset is open, so only then is it closed
        ' here. Below 29013 the connection has not yet been closed by the normal path.
        If shortStep > 29008 And shortStep < 29013 Then objRS.Close()
        If shortStep < 29013 Then conMDB.ConClose()
        objOutput = MsgBox(strTmpText & Chr(13) & Err.Description & Chr(13) & "Fehler-ID=" & shortStep, MsgBoxStyle.Exclamation, strVersion)

    End Function

End Module
End Namespace
