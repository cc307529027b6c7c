' Reads a fixed-width import file record by record and adds each record to the SAbr table through
' PayrollDatabase, with the field layout taken from the tblJalleFenportSAbr rows whose VerRowSize
' matches the line length. It first measures the first line in bytes and picks the matching layout
' rows. It then adds up their widths: typed fields take a width that depends on the format chosen
' on the form, and other fields use the Len column. The line terminator is added, and the user is
' warned if the total differs from the measured length. Each record is read at that stride, split
' in LfdNr order into the shared mdbRecord array and stored with one SAbrAdd call, while the
' form's message box and progress bar are updated. The local intPosMDB is set before each stage so
' the one error handler can pick its message.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class PayrollExporter


    ''' <summary>
    ''' Imports the fixed-width file into the SAbr table and returns 0. It returns "" if the
    ''' database cannot be opened, the line length has no matching definition or an error is
    ''' reported. The layout comes
    ''' from tblJalleFenportSAbr, and the rows whose VerRowSize equals the measured line length are
    ''' used.
    ''' </summary>
    Public Function fktSAbrImpProc(ByVal strImpFile As String) As Object
        Dim objMDB As PayrollDatabase 'Klasse mit Datenbankfunktionen
        Dim rsTemp As Recordset
        Dim intMsgBox As Object
        Dim bytByte As Byte 'Einzulesendes Byte
        Dim intLen As Integer 'Länge der ersten Zeile in Bytes
        Dim intLenOfValue As Short 'Länge des einzulesenden Wertes
        Dim intFldLen As Integer 'Länge des ganzen Datensatzes
        Dim intAnzDef As Short 'Anzahl Einträge der Tabellendefinition
        Dim intFelder As Short 'Anzahl Felder des Datensatzes
        Dim intFormat As Short
        Dim intnFile As Integer 'Number of the Import File
        Dim intRows As Integer 'Anzahl zu verarbeitender Zeilen
        ' Stage marker read by the error handler: whatever value is set before a step fails
        ' decides the message and the "Fehler-ID" shown. SAbrAdd's nonzero return codes are stored
        ' here too.
        Dim intPosMDB As Short
        Dim intPosInp As Short
        Dim strMDBTyp As String
        Dim strFeldName As String
        Dim strTemp As String
        Dim strTmpInfo As String
        Dim varTemp As Object
        Dim varTmp As Object
        Dim varWerteZeile As Object
        Dim intCounter As Integer

        objMDB = New PayrollDatabase 'Objekt erstellen:
        rsTemp = New ADODB.Recordset

        ' The handler is armed only after both objects exist, so a failure while creating them is
        ' not caught here.
        On Error GoTo PROC_ERR


        intPosMDB = 1
        ' A positive ConInit result is treated as failure, and the function returns "" without a
        ' message box.
        If objMDB.ConInit(LohnExHelpers.strMDBFile, "<DATABASE_PASSWORD>") > 0 Then
            fktSAbrImpProc = ""
            Exit Function
        End If

        'Tabelle löschen:
        intPosMDB = 2


        ' The table is emptied before anything is read, so a failed or cancelled import leaves it
        ' empty or partly filled.
        objMDB.SAbrClear()
        frmLohnEx1.ctlDatensätzeSAbr.Text = "" 'Textfeld löschen
        frmLohnEx1.ctlSAbrFil.Text = ""
        frmLohnEx1.ctlMsg.Text = "Verbindung zu Datenbank " & LohnExHelpers.strMDBFile & " hergestellt..." & Chr(13)

        'Felder in Tabellendefinition zählen:
        intAnzDef = 0
        strTemp = "SELECT * FROM tblJalleFenportSAbr;"
        rsTemp.Open(strTemp, objMDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' The counter is incremented before the EOF test, so with n definition rows it ends at n.
        Do
            intAnzDef = intAnzDef + 1
            rsTemp.MoveNext()
        Loop Until rsTemp.EOF
        rsTemp.Close()
        ' n - 1 is used as the upper bound for ReDim, which gives mdbRecord exactly n slots (0 to
        ' n-1), one per definition row across all row sizes.
        intAnzDef = intAnzDef - 1

        ' The three checks run in sequence, so if more than one option is checked the last one
        ' tested wins.
        If frmLohnEx1.ctlFormatWebOpti.Checked Then intFormat = FORMAT_WEBOPTI
        If frmLohnEx1.ctlFomatWindows.Checked Then intFormat = FORMAT_WINDOWS
        If frmLohnEx1.ctlFormatUnix.Checked Then intFormat = FORMAT_LINUX

        'Länge einer Datenzeile in Bytes ermitteln:
        intPosMDB = 3
        intnFile = FreeFile()
        FileOpen(intnFile, strImpFile, OpenMode.Binary)
        ' Starting at 1 makes intLen count the terminating LF as well. For "ABCD" followed by CR
        ' LF, the five bytes before LF raise it to 6. For "ABCD" with a lone LF it ends at 5. A
        ' file with no LF gives its length plus 1.
        intLen = 1
        Do Until EOF(intnFile)
            FileGet(intnFile, bytByte)
            'ZeilenendeZeichen?
            If bytByte = 10 Then Exit Do
            intLen = intLen + 1
        Loop
        FileClose(intnFile)
        ' The scan ran under stage 3 so that an open failure reports the import file. Stage 2 is
        ' restored for the layout queries that follow.
        intPosMDB = 2

        intFldLen = 0
        intFelder = 0

        'Typenzeile suchen:
        strTemp = "SELECT * FROM tblJalleFenportSAbr WHERE VerRowSize=" & CStr(intLen) & ";"
        ' This query needs no ORDER BY because only the sum of the widths is used here. The
        ' per-record query below adds the ordering.
        rsTemp.Open(strTemp, objMDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If rsTemp.EOF Then
            ' The OK/Cancel answer is not checked here: either button ends the import with "".
            intMsgBox = MsgBox("Die Zeilenlänge " & CStr(intLen) & " ist nicht kompatibel zu diesem Dateiformat!", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, strVersion)
            rsTemp.Close()
            objMDB.ConClose()
            fktSAbrImpProc = ""
            Exit Function
        End If

        Do
            'Mögliche Typen: T, D, B, N, I, K, S
            strMDBTyp = CStr(rsTemp.Fields("Type").Value)
            Select Case strMDBTyp
                Case "N"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenOfValue = LEN_DOUBLE_WEBOPTI
                        Case FORMAT_LINUX
                            intLenOfValue = LEN_DOUBLE_LINUX
                        Case FORMAT_WINDOWS
                            intLenOfValue = LEN_DOUBLE_WINDOWS
                    End Select
                Case "B"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenOfValue = LEN_BIT_WEBOPTI
                        Case FORMAT_LINUX
                            intLenOfValue = LEN_BIT_LINUX
                        Case FORMAT_WINDOWS
                            intLenOfValue = LEN_BIT_WINDOWS
                    End Select
                Case "D"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenOfValue = LEN_DATE_WEBOPTI
                        Case FORMAT_LINUX
                            intLenOfValue = LEN_DATE_LINUX
                        Case FORMAT_WINDOWS
                            intLenOfValue = LEN_DATE_WINDOWS
                    End Select
                Case "Y"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenOfValue = LEN_BYTE_WEBOPTI
                        Case FORMAT_LINUX
                            intLenOfValue = LEN_BYTE_LINUX
                        Case FORMAT_WINDOWS
                            intLenOfValue = LEN_BYTE_WINDOWS
                    End Select
                Case "I"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenOfValue = LEN_INTEGER_WEBOPTI
                        Case FORMAT_LINUX
                            intLenOfValue = LEN_INTEGER_LINUX
                        Case FORMAT_WINDOWS
                            intLenOfValue = LEN_INTEGER_WINDOWS
                    End Select
                Case "S" 'Variable Länge!
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenOfValue = LEN_SMALLINT_WEBOPTI
                        Case FORMAT_LINUX
                            intLenOfValue = LEN_SMALLINT_LINUX
                        Case FORMAT_WINDOWS
                            intLenOfValue = LEN_SMALLINT_WINDOWS
                    End Select
                Case Else
                    ' Types without a per-format width (for example T or K) take their width from
                    ' the Len column of the definition row.
                    intLenOfValue = CShort(rsTemp.Fields("Len").Value)
            End Select

            ' intFldLen becomes the stride between records, and intFelder counts the matched
            ' definition rows.
            intFldLen = intFldLen + intLenOfValue 'Gesamtlänge des aktuellen Datensatzes
            intFelder = intFelder + 1 'Anzahl Felder erhöhen
            rsTemp.MoveNext()
        Loop Until rsTemp.EOF
        ' The terminator bytes added next match what the length scan counted. For example, widths
        ' 10 + 8 + 4 = 22 plus 2 for Windows give 24, which equals intLen for a 22-byte line
        ' ending in CR LF.
        rsTemp.Close()

        'letztes Zeichenende noch addieren, Byteabstand beachten!
        Select Case intFormat
            Case FORMAT_WEBOPTI
                intFldLen = intFldLen + 1
            Case FORMAT_LINUX
                intFldLen = intFldLen + 1
            Case FORMAT_WINDOWS
                intFldLen = intFldLen + 2 'Windows, 2 CR's
        End Select

        ' CInt rounds to the nearest whole number, so a trailing partial record may count as a
        ' row.
        intRows = CInt(FileLen(strImpFile) / intFldLen) 'Anzahl zu verarbeitender Zeilen ermitteln

        'FehlerCheck:
        If intLen <= 2 Then
            ' intLen of 2 or less means the first line holds at most one byte before its LF: an
            ' empty file gives 1 and a lone CR LF gives 2.
            intMsgBox = MsgBox("ACHTUNG: Die Importdatei ist leer.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, strVersion)
            If intMsgBox = MsgBoxResult.Cancel Then
                objMDB.ConClose()
                ' Both warning dialogs return 0 on Cancel, the same value as a successful import,
                ' but they leave ctlSAbrOK unchecked. Choosing OK continues the import.
                fktSAbrImpProc = 0
                Exit Function
            End If
        ElseIf intLen <> intFldLen Then
            ' If the user continues past this warning, the computed intFldLen is still used as the
            ' stride, so records are read at offsets that may not match the real lines.
            intMsgBox = MsgBox("ACHTUNG: Die erwartete Zeilenlänge (" & CStr(intFldLen) & _
            ") stimmt nicht mit der tatsächlichen Zeilenlänge (" & CStr(intLen) & ") überein!" & Chr(13) & _
            "BITTE ÜBERPRÜFEN SIE DAS DATEIFORMAT!", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, strVersion)
            If intMsgBox = MsgBoxResult.Cancel Then
                objMDB.ConClose()
                fktSAbrImpProc = 0
                Exit Function
            End If
        End If

        intPosMDB = 3

        'MDB-Records einlesen:
        intnFile = FreeFile()
        ' The file is opened in Input mode but read with Seek and InputString, so line breaks are
        ' not used to split records: only the stride places them.
        FileOpen(intnFile, strImpFile, OpenMode.Input)

        intPosMDB = 4

        ' intRows is both the progress maximum and the limit on how many records are imported.
        frmLohnEx1.ProgressBar1.Maximum = intRows
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True
        strTmpInfo = "Geliefertes Input-Format:" & vbCrLf

        LohnExHelpers.mdbRecord = Nothing 'Löschen eventuell übriggebliebener Einträge
        ' Every slot is reset before the first record. Slots beyond the fields of the matched
        ' layout are never written and keep their default values.
        ReDim mdbRecord(intAnzDef)

        'Zeilen durchlaufen:
        intCounter = 0
        ' The loop ends either at end of file or when intCounter reaches intRows, whichever comes
        ' first.
        While Not EOF(intnFile)
            If mdbRecord(0).varWert = 47 Then intPosMDB = intPosMDB

            intPosMDB = 5

            ' Seek is 1-based, so record k starts at k * intFldLen + 1. With a stride of 24, the
            ' third record (intCounter 2) starts at byte 49.
            Seek(intnFile, intCounter * intFldLen + 1)
            ' The slice includes the terminator bytes at its end. Field offsets never reach them,
            ' because intFldLen counts them after all the field widths. A last line without its
            ' terminator is read up to the end of the file.
            varWerteZeile = InputString(intnFile, Math.Min(intFldLen, FileLen(strImpFile) - intCounter * intFldLen))

            intFelder = 0
            intPosInp = 1

            'Typeset einlesen:
            strTemp = "SELECT * FROM tblJalleFenportSAbr WHERE VerRowSize=" & CStr(intLen) & " ORDER BY LfdNr;"
            ' The layout is queried again for each record. ORDER BY LfdNr matters here because
            ' each field's offset is the sum of the widths before it.
            rsTemp.Open(strTemp, objMDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            Do
                '***Mögliche Typen: T, D, B, N, I, K, S

                'Typ bestimmen, Länge ermitteln:
                varTemp = rsTemp.Fields("Type").Value
                ' An empty Type or Contd stops the import with its message.
                If varTemp & "" = "" Then intPosMDB = 8 : GoTo PROC_ERR
                strMDBTyp = CStr(varTemp)
                ' This width mapping must match the one used to compute intFldLen; otherwise the
                ' field offsets would drift from the record stride.
                Select Case strMDBTyp
                    Case "N"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenOfValue = LEN_DOUBLE_WEBOPTI
                            Case FORMAT_LINUX
                                intLenOfValue = LEN_DOUBLE_LINUX
                            Case FORMAT_WINDOWS
                                intLenOfValue = LEN_DOUBLE_WINDOWS
                        End Select
                    Case "B"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenOfValue = LEN_BIT_WEBOPTI
                            Case FORMAT_LINUX
                                intLenOfValue = LEN_BIT_LINUX
                            Case FORMAT_WINDOWS
                                intLenOfValue = LEN_BIT_WINDOWS
                        End Select
                    Case "D"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenOfValue = LEN_DATE_WEBOPTI
                            Case FORMAT_LINUX
                                intLenOfValue = LEN_DATE_LINUX
                            Case FORMAT_WINDOWS
                                intLenOfValue = LEN_DATE_WINDOWS
                        End Select
                    Case "Y"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenOfValue = LEN_BYTE_WEBOPTI
                            Case FORMAT_LINUX
                                intLenOfValue = LEN_BYTE_LINUX
                            Case FORMAT_WINDOWS
                                intLenOfValue = LEN_BYTE_WINDOWS
                        End Select
                    Case "I"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenOfValue = LEN_INTEGER_WEBOPTI
                            Case FORMAT_LINUX
                                intLenOfValue = LEN_INTEGER_LINUX
                            Case FORMAT_WINDOWS
                                intLenOfValue = LEN_INTEGER_WINDOWS
                        End Select
                    Case "S" 'Variable Länge!
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenOfValue = LEN_SMALLINT_WEBOPTI
                            Case FORMAT_LINUX
                                intLenOfValue = LEN_SMALLINT_LINUX
                            Case FORMAT_WINDOWS
                                intLenOfValue = LEN_SMALLINT_WINDOWS
                        End Select
                    Case Else
                        intLenOfValue = CShort(rsTemp.Fields("Len").Value)
                End Select

                'Zeile auslesen:
                varTemp = rsTemp.Fields("Contd").Value
                If varTemp & "" = "" Then intPosMDB = 7 : GoTo PROC_ERR
                strFeldName = CStr(varTemp)
                'Values:
                intPosMDB = 9
                ' Fields are cut out one after another. With widths 6 and 10, the first is
                ' Mid(line, 1, 6), intPosInp moves to 7, the second is Mid(line, 7, 10), and
                ' intPosInp ends at 17. Values are kept as trimmed strings.
                varTmp = Trim(Mid(CStr(varWerteZeile), intPosInp, intLenOfValue))
                ' The header information is collected from the first record only and shown once
                ' after its fields are read.
                If intCounter = 0 Then
                    Select Case strFeldName
                        Case "Dokument1" : strTmpInfo = strTmpInfo & "webOpti.PM Datenbankversion: " & CStr(varTmp) & vbCrLf
                        Case "Dokument2" : strTmpInfo = strTmpInfo & "webOpti.PM Build: " & CStr(varTmp) & vbCrLf
                    End Select
                End If
                ' Each slot holds the field name from Contd, the trimmed text and the type code,
                ' in the same LfdNr order as the layout.
                mdbRecord(intFelder).strFeld = strFeldName
                mdbRecord(intFelder).varWert = varTmp
                mdbRecord(intFelder).strTyp = strMDBTyp
                intPosInp = intPosInp + intLenOfValue
                intFelder = intFelder + 1 'Anzahl Felder erhöhen
                rsTemp.MoveNext()
            Loop Until rsTemp.EOF
            rsTemp.Close()
            If intCounter = 0 Then
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & strTmpInfo & vbCrLf & vbCrLf
                System.Windows.Forms.Application.DoEvents()
            End If
            ' The first field in LfdNr order is shown as the personnel number in the progress
            ' text.
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Personalnummer: " & mdbRecord(0).varWert & "..."
            intPosMDB = 10
            ' SAbrAdd is called without arguments once mdbRecord holds the current record. A
            ' nonzero return becomes the stage code, so the handler shows the matching 1000-1005
            ' text or, for unlisted codes, the generic message.
            varTemp = objMDB.SAbrAdd()
            If varTemp <> 0 Then
                intPosMDB = varTemp
                GoTo PROC_ERR
            Else
                intCounter = intCounter + 1
                frmLohnEx1.ProgressBar1.Value = intCounter
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK" & Chr(13) & Chr(10)
                System.Windows.Forms.Application.DoEvents()
                ' This caps the import at intRows records. For example, with a stride of 24, a
                ' 110-byte file gives CInt(4.58) = 5 rows, so the 14-byte remainder is imported as
                ' a fifth record. A 108-byte file gives CInt(4.5) = 4 because of banker's
                ' rounding, so the 12-byte remainder is skipped.
                If intCounter >= intRows Then Exit While
            End If
        End While
        FileClose(intnFile)
        ' The summary fields are read back from the database after all inserts, not taken from the
        ' import file.
        frmLohnEx1.ctlDatensätzeSAbr.Text = CStr(objMDB.SAbrCount())
        frmLohnEx1.ctlSAbrFil.Text = CStr(objMDB.SAbrFil())
        frmLohnEx1.ctlSAbrJahr.Text = CStr(objMDB.SAbrJahr())
        frmLohnEx1.ctlSAbrMonat.Text = CStr(objMDB.SAbrMonat())
        frmLohnEx1.ProgressBar1.Visible = False
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & CStr(intCounter) & " Datensätze erfolgreich importiert."
        ' Only this completed path marks the SAbr import as done on the form.
        frmLohnEx1.ctlSAbrOK.CheckState = System.Windows.Forms.CheckState.Checked
        objMDB.ConClose()
        fktSAbrImpProc = 0
        Exit Function
' Any error ends here with a message box naming the error ID, and the function returns "".
PROC_ERR:
        ' Reached both through runtime errors and through explicit GoTo jumps. For the jumps Err
        ' is not set, so only the stage code chooses the text.
        FileClose(intnFile)
        objMDB.ConClose()
        Select Case intPosMDB
            Case 1
                strTemp = "Die MDB-Datei " & LohnExHelpers.strMDBFile & " kann nicht geöffnet werden."
            Case 2
                strTemp = "Die Stammdatentabelle kann nicht geleert werden."
            Case 3
                strTemp = "Die INP-Datei " & strImpFile & " kann nicht geöffnet werden."
            Case 4
                strTemp = "Die INI-Datei " & My.Application.Info.DirectoryPath & "\tblJalleFenportSAbr kann nicht gelesen werden."
            Case 5
                strTemp = "Fehler beim Einlesen einer Zeile."
            Case 6
                strTemp = "Unerwartetes Ende der INI-Datei. Eintrag 'Len' nicht gefunden."
            Case 7
                strTemp = "Unerwartetes Ende der INI-Datei. Eintrag 'Contd' nicht gefunden."
            Case 8
                strTemp = "Unerwartetes Ende der INI-Datei. Eintrag 'Type' nicht gefunden."
            Case 9
                strTemp = "Fehler beim Lesen der INP-Datei an Position " & CStr(intPosInp) & "."
            Case 1000
                strTemp = "Fehler beim Öffnen des Recordsets 'SELECT * FROM tblPTemp;'."
            Case 1001
                strTemp = "Fehler beim Hinzufügen einer Zeile in tblPTemp."
            Case 1002
                strTemp = "Fehler beim Eintragen eines Datenwertes vom Typ 'D'."
            Case 1003
                strTemp = "Fehler beim Eintragen eines Datenwertes vom Typ 'T' oder 'I'."
            Case 1004
                strTemp = "Fehler beim Speichern einer Zeile in tblPTemp."
            Case 1005
                strTemp = "Fehler beim Schliessen des Recordsets 'SELECT * FROM tblPTemp;'."
            ' Any stage value without its own text, including unlisted SAbrAdd codes, falls back
            ' to the runtime error description, which may be empty after an explicit jump.
            Case Else
                strTemp = "Unbekannter Fehler (" & Err.Description & ")."
        End Select
        intMsgBox = MsgBox(strTemp & Chr(13) & "Fehler-ID=" & CStr(intPosMDB), MsgBoxStyle.Exclamation, strVersion)
        ' "" rather than 0 lets callers tell a failure apart from success or a cancelled warning.
        fktSAbrImpProc = "" 'Funktion beenden
    End Function

End Class
