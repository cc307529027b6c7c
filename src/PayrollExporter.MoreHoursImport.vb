Option Strict Off
Option Explicit On

Partial Friend Class PayrollExporter

    ''' <summary>
    ''' Reads a fixed-width hours file into the database, using the rows of tblJalleFenportStd2
    ''' whose VerRowSize equals the measured line length as the column layout. Returns "" when the
    ''' connection fails, no layout exists for that length or after an error message, and 0 in
    ''' every other case.
    ''' </summary>
    Function fktStd2ImpProc(ByVal strImpFile As String) As Object
        Dim fld As Object
        Dim varLine As Object
        Dim i, w As Short
        Dim k, x, y As Short
        Dim z As Integer
        Dim intFiles As Integer
        Dim db As New PayrollDatabase
        Dim rec As New ADODB.Recordset
        Dim bytInChar As Byte
        Dim intRowSize, intRecs As Integer
        Dim intRows As Integer
        Dim errPos As Short
        Dim strSql As String
        Dim intFieldCount As Short
        Dim strType As String
        Dim strFeld As String
        Dim strTmp As String
        Dim intFormat As Short

        On Error GoTo Std2Err

        errPos = 1

        'Verbindung zur Datenbank herstellen
        If db.ConInit(strMDBFile, "<DB_PASSWORD>") > 0 Then
            fktStd2ImpProc = ""
            Exit Function
        End If

        errPos = 2
        db.Std2Clear()
        My.Forms.frmLohnEx1.ctlDatensätzeStd.Text = ""
        My.Forms.frmLohnEx1.ctlMsg.Text = "Verbindung zu Datenbank " & strMDBFile & " hergestellt..." & vbCr

        'Anzahl Zeilen in tblJalleFenportStd2 ermitteln
        intFieldCount = 0
        strSql = "SELECT * FROM tblJalleFenportStd2;"
        rec.Open(strSql, db.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' MoveNext runs before the EOF test, so an empty table raises an error here, which reaches
        ' Std2Err with errPos 2.
        Do
            intFieldCount = intFieldCount + 1
            rec.MoveNext()
        Loop While Not rec.EOF
        rec.Close()
        ' intFieldCount ends at the row count minus 1, so ReDim mdbRecord(intFieldCount) gives one
        ' slot per table row, counted across all layouts. Any single layout has no more fields.
        intFieldCount = intFieldCount - 1

        'Dateiformat festlegen
        If My.Forms.frmLohnEx1.ctlFormatWebOpti.Checked = True Then intFormat = FORMAT_WEBOPTI
        If My.Forms.frmLohnEx1.ctlFomatWindows.Checked = True Then intFormat = FORMAT_WINDOWS
        If My.Forms.frmLohnEx1.ctlFormatUnix.Checked = True Then intFormat = FORMAT_LINUX

        'Zeilenlänge des Imports ermitteln (Ende per Linefeed)
        errPos = 3
        intFiles = FreeFile()
        FileOpen(intFiles, strImpFile, OpenMode.Binary)
        ' Starting at 1 makes the count include the terminating LF. For example, "ABC" + CR + LF
        ' counts A, B, C and CR up to 5, then stops at LF, giving the full line length of 5.
        intRowSize = 1
        Do While Not EOF(intFiles)
            FileGet(intFiles, bytInChar)
            If bytInChar = 10 Then Exit Do
            intRowSize = intRowSize + 1
        Loop
        FileClose(intFiles)
        If intRowSize <= 2 Then
            fld = MsgBox("ACHTUNG: Die Importdatei ist leer.", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, strVersion)
            If fld = MsgBoxResult.Cancel Then
                db.ConClose()
                fktStd2ImpProc = 0
                Exit Function
            End If
        End If

        errPos = 2

        'Berechnen der Länge einer Zeile im Importfile
        z = 0
        i = 0
        ' The measured line length selects the layout version. Without a matching row there is
        ' nothing to parse with.
        strSql = "SELECT * FROM tblJalleFenportStd2 WHERE VerRowSize=" & intRowSize & ";"
        rec.Open(strSql, db.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        If rec.EOF Then
            fld = MsgBox("Die Zeilenlänge " & intRowSize & " ist nicht kompatibel zu diesem Dateiformat!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, strVersion)
            rec.Close()
            db.ConClose()
            fktStd2ImpProc = ""
            Exit Function
        End If
        Do
            strFeld = rec.Fields("Type").Value
            Select Case strFeld
                Case "N" 'Numeric
                    Select Case intFormat
                        Case FORMAT_WEBOPTI '-> WebOpti: 15 Zeichen pro Numerisches Feld
                            x = LEN_DOUBLE_WEBOPTI
                        Case FORMAT_LINUX '-> Unix: 30 Zeichen pro Numerisches Feld
                            x = LEN_DOUBLE_LINUX
                        Case FORMAT_WINDOWS '-> Windows: 85 Zeichen pro Numerisches Feld
                            x = LEN_DOUBLE_WINDOWS
                    End Select
                Case "B" 'Bool
                    Select Case intFormat
                        Case FORMAT_WEBOPTI '-> WebOpti: 1 Zeichen pro Bool Feld
                            x = LEN_BIT_WEBOPTI
                        Case FORMAT_LINUX '-> Unix: 3 Zeichen pro Bool Feld
                            x = LEN_BIT_LINUX
                        Case FORMAT_WINDOWS '-> Windows: 1 Zeichen pro Bool Feld
                            x = LEN_BIT_WINDOWS
                    End Select
                Case "D" 'Datum
                    Select Case intFormat
                        Case FORMAT_WEBOPTI '-> WebOpti: 10 Zeichen pro Datumsfeld
                            x = LEN_DATE_WEBOPTI
                        Case FORMAT_LINUX '-> Unix: 10 Zeichen pro Datumsfeld
                            x = LEN_DATE_LINUX
                        Case FORMAT_WINDOWS '-> Windows: 10 Zeichen pro Datumsfeld
                            x = LEN_DATE_WINDOWS
                    End Select
                Case "Y" 'Year
                    Select Case intFormat
                        Case FORMAT_WEBOPTI '-> WebOpti: 3 Zeichen pro Year
                            x = LEN_BYTE_WEBOPTI
                        Case FORMAT_LINUX '-> Unix: 3 Zeichen pro Year
                            x = LEN_BYTE_LINUX
                        Case FORMAT_WINDOWS '-> Windows: 5 Zeichen pro Year
                            x = LEN_BYTE_WINDOWS
                    End Select
                Case "I" 'Integer
                    Select Case intFormat
                        Case FORMAT_WEBOPTI '-> WebOpti: 10 Zeichen pro Integer
                            x = LEN_INTEGER_WEBOPTI
                        Case FORMAT_LINUX '-> Unix: 11 Zeichen pro Integer
                            x = LEN_INTEGER_LINUX
                        Case FORMAT_WINDOWS '-> Windows: 11 Zeichen pro Integer
                            x = LEN_INTEGER_WINDOWS
                    End Select
                Case "S" 'String
                    Select Case intFormat
                        Case FORMAT_WEBOPTI '-> WebOpti: 5 Zeichen pro String
                            x = LEN_SMALLINT_WEBOPTI
                        Case FORMAT_LINUX '->  Unix: 6 Zeichen pro String
                            x = LEN_SMALLINT_LINUX
                        Case FORMAT_WINDOWS '-> Windows: 6 Zeichen pro String
                            x = LEN_SMALLINT_WINDOWS
                    End Select
                Case Else
                    x = rec.Fields("Len").Value
            End Select
            z = z + x
            i = i + 1
            rec.MoveNext()
            If rec.EOF Then Exit Do
        Loop
        rec.Close()
        ' The line terminator is part of the fixed row size. In the WebOpti example above, 33 + 1
        ' = 34.
        Select Case intFormat
            Case FORMAT_WEBOPTI '-> WebOpti: 1 newline pro Zeile
                z = z + 1
            Case FORMAT_LINUX '-> Unix: 1 newline pro Zeile
                z = z + 1
            Case FORMAT_WINDOWS '-> Windows: CR+LF pro Zeile
                z = z + 2
        End Select
        ' Converting to Integer rounds to the nearest whole number. For example, a 3400-byte file
        ' with z = 34 gives 100 rows, and a trailing partial line longer than half a row still
        ' counts as one.
        intRows = FileLen(strImpFile) / z

        'Test auf Zeilenlänge
        If intRowSize <= 2 Then
            fld = MsgBox("ACHTUNG: Die Importdatei ist leer.", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, strVersion)
            If fld = MsgBoxResult.Cancel Then
                db.ConClose()
                fktStd2ImpProc = 0
                Exit Function
            End If
        ElseIf intRowSize = z Then
            '--> Zeilenlaenge ok, weiter gehen
        Else
            fld = MsgBox("ACHTUNG: Die erwartete Zeilenlänge (" & z & ") stimmt nicht mit der tatsächlichen Zeilenlänge (" & intRowSize & ") überein!" & vbCr & "BITTE ÜBERPRÜFEN SIE DAS DATEIFORMAT!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, strVersion)
            If fld = MsgBoxResult.Cancel Then
                db.ConClose()
                fktStd2ImpProc = 0
                Exit Function
            End If
        End If

        errPos = 3
        intFiles = FreeFile()
        FileOpen(intFiles, strImpFile, OpenMode.Input)

        errPos = 4

        'Wenn keine Datensätze vorhanden sind...
        If intRows = 0 Then
            FileClose()
            db.ConClose()
            fktStd2ImpProc = 0
            Exit Function
        End If

        'Progress-Daten vorbereiten
        My.Forms.frmLohnEx1.ProgressBar1.Maximum = intRows
        My.Forms.frmLohnEx1.ProgressBar1.Value = 0
        My.Forms.frmLohnEx1.ProgressBar1.Visible = True

        strTmp = "Geliefertes Import-Format:" & vbCrLf
        mdbRecord = Nothing
        ReDim mdbRecord(intFieldCount)

        'Daten in MDB schreiben
        intRecs = 0
        Do While Not EOF(intFiles)
            errPos = 5
            ' File positions start at 1, so record n begins at n * z + 1. For example, with z = 34
            ' the second record starts at byte 35. A last record without its line end is read up
            ' to the end of the file.
            Seek(intFiles, intRecs * z + 1)
            varLine = InputString(intFiles, Math.Min(z, FileLen(strImpFile) - intRecs * z))

            'Tabelle tblJalleFenportStd2 auslesen
            w = 0
            k = 1
            ' The layout is read again for every record. ORDER BY LfdNr sets the column order,
            ' because k moves forward cumulatively by each field's width.
            strSql = "SELECT * FROM tblJalleFenportStd2 WHERE VerRowSize=" & intRowSize & " ORDER BY LfdNr;"
            rec.Open(strSql, db.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Do
                fld = rec.Fields("Type").Value
                ' An empty Type stops the import with its message.
                If fld & "" = "" Then
                    errPos = 8
                    GoTo Std2Err
                End If

                strType = fld
                Select Case strType
                    Case "N" 'Numeric
                        Select Case intFormat
                            Case FORMAT_WEBOPTI '-> WebOpti: 15 Zeichen pro Numerisches Feld
                                y = LEN_DOUBLE_WEBOPTI
                            Case FORMAT_LINUX '-> Unix: 30 Zeichen pro Numerisches Feld
                                y = LEN_DOUBLE_LINUX
                            Case FORMAT_WINDOWS '-> Windows: 85 Zeichen pro Numerisches Feld
                                y = LEN_DOUBLE_WINDOWS
                        End Select
                    Case "B" 'Bool
                        Select Case intFormat
                            Case FORMAT_WEBOPTI '-> WebOpti: 1 Zeichen pro Bool Feld
                                y = LEN_BIT_WEBOPTI
                            Case FORMAT_LINUX '-> Unix: 3 Zeichen pro Bool Feld
                                y = LEN_BIT_LINUX
                            Case FORMAT_WINDOWS '-> Windows: 1 Zeichen pro Bool Feld
                                y = LEN_BIT_WINDOWS
                        End Select
                    Case "D" 'Datum
                        Select Case intFormat
                            Case FORMAT_WEBOPTI '-> WebOpti: 10 Zeichen pro Datumsfeld
                                y = LEN_DATE_WEBOPTI
                            Case FORMAT_LINUX '-> Unix: 10 Zeichen pro Datumsfeld
                                y = LEN_DATE_LINUX
                            Case FORMAT_WINDOWS '-> Windows: 10 Zeichen pro Datumsfeld
                                y = LEN_DATE_WINDOWS
                        End Select
                    Case "Y" 'Year
                        Select Case intFormat
                            Case FORMAT_WEBOPTI '-> WebOpti: 3 Zeichen pro Year
                                y = LEN_BYTE_WEBOPTI
                            Case FORMAT_LINUX '-> Unix: 3 Zeichen pro Year
                                y = LEN_BYTE_LINUX
                            Case FORMAT_WINDOWS '-> Windows: 5 Zeichen pro Year
                                y = LEN_BYTE_WINDOWS
                        End Select
                    Case "I" 'Integer
                        Select Case intFormat
                            Case FORMAT_WEBOPTI '-> WebOpti: 10 Zeichen pro Integer
                                y = LEN_INTEGER_WEBOPTI
                            Case FORMAT_LINUX '-> Unix: 11 Zeichen pro Integer
                                y = LEN_INTEGER_LINUX
                            Case FORMAT_WINDOWS '-> Windows: 11 Zeichen pro Integer
                                y = LEN_INTEGER_WINDOWS
                        End Select
                    Case "S" 'String
                        Select Case intFormat
                            Case FORMAT_WEBOPTI '-> WebOpti: 5 Zeichen pro String
                                y = LEN_SMALLINT_WEBOPTI
                            Case FORMAT_LINUX '->  Unix: 6 Zeichen pro String
                                y = LEN_SMALLINT_LINUX
                            Case FORMAT_WINDOWS '-> Windows: 6 Zeichen pro String
                                y = LEN_SMALLINT_WINDOWS
                        End Select
                    Case Else
                        y = rec.Fields("Len").Value
                End Select

                fld = rec.Fields("Contd").Value
                If fld & "" = "" Then
                    errPos = 7
                    GoTo Std2Err
                End If

                strFeld = fld
                errPos = 9
                fld = Trim(Mid(varLine, k, y))

                ' Version details are taken only from the first record, from the fields named
                ' Dokument1 and Dokument2.
                If intRecs = 0 Then
                    Select Case strFeld
                        Case "Dokument1" '-> webOpti.PM Datenbankversion
                            strTmp = strTmp & "webOpti.PM Datenbankversion: " & fld & vbCrLf
                        Case "Dokument2" '-> webOpti.PM Build
                            strTmp = strTmp & "webOpti.PM Build: " & fld & vbCrLf
                    End Select
                End If

                ' w indexes mdbRecord from 0 in LfdNr order. It stays within the bounds set by
                ' ReDim because the filtered layout is a subset of the whole table.
                mdbRecord(w).strFeld = strFeld
                mdbRecord(w).varWert = fld
                mdbRecord(w).strTyp = strType

                k = k + y
                w = w + 1
                rec.MoveNext()
                If rec.EOF Then Exit Do
            Loop
            rec.Close()

            If intRecs = 0 Then
                My.Forms.frmLohnEx1.ctlMsg.Text = My.Forms.frmLohnEx1.ctlMsg.Text & strTmp & vbCrLf & vbCrLf
                ' DoEvents lets the form repaint during the import, and also lets other form
                ' events run in the middle of it.
                System.Windows.Forms.Application.DoEvents()
            End If

            ' This message treats the field with the lowest LfdNr as the personnel number.
            My.Forms.frmLohnEx1.ctlMsg.Text = My.Forms.frmLohnEx1.ctlMsg.Text & "Personalnummer: " & mdbRecord(0).varWert & "..."

            errPos = 10

            'Datensatz in Datenbank übertragen
            fld = db.Std2Add()
            ' Std2Add returns 0 on success. Any other value becomes errPos and selects one of the
            ' 1000–1005 messages in Std2Err.
            If fld <> 0 Then
                errPos = fld
                GoTo Std2Err
            Else
                intRecs = intRecs + 1
                My.Forms.frmLohnEx1.ProgressBar1.Value = intRecs
                My.Forms.frmLohnEx1.ctlMsg.Text = My.Forms.frmLohnEx1.ctlMsg.Text & "OK" & vbCrLf
                System.Windows.Forms.Application.DoEvents()
            End If
            ' Stops after intRows records, so bytes beyond intRows * z are never imported.
            If intRecs >= intRows Then Exit Do

        Loop

        FileClose(intFiles)

        My.Forms.frmLohnEx1.ctlDatensätzeStd.Text = db.Std2Count()
        My.Forms.frmLohnEx1.ctlStdFil.Text = db.Std2Fil()
        My.Forms.frmLohnEx1.ctlStdInJahr.Text = db.Std2Jahr()
        My.Forms.frmLohnEx1.ctlStdInMonat.Text = db.Std2Monat()

        My.Forms.frmLohnEx1.ProgressBar1.Visible = False
        My.Forms.frmLohnEx1.ctlMsg.Text = My.Forms.frmLohnEx1.ctlMsg.Text & CStr(intRecs) & " Datensätze erfolgreich importiert."
        My.Forms.frmLohnEx1.ctlStundenWeitereOK.CheckState = System.Windows.Forms.CheckState.Checked

        db.ConClose()

        fktStd2ImpProc = 0
        Exit Function

' Each errPos value names the stage that failed. errPos 2 stays in force from clearing the table
' through the row-length checks, except while the first line is measured (3), so a failure
' anywhere else in that span shows the table-clearing message.
Std2Err:
        FileClose(intFiles)
        db.ConClose()

        If errPos = 1 Then
            strTmp = "Die MDB-Datei " & strMDBFile & " kann nicht geöffnet werden."
        ElseIf errPos = 2 Then
            strTmp = "Die Stammdatentabelle kann nicht geleert werden."
        ElseIf errPos = 3 Then
            strTmp = "Die INP-Datei " & strImpFile & " kann nicht geöffnet werden."
        ElseIf errPos = 4 Then
            strTmp = "Die INI-Datei " & My.Application.Info.DirectoryPath & "\tblJalleFenportStamm kann nicht gelesen werden."
        ElseIf errPos = 5 Then
            strTmp = "Fehler beim Einlesen einer Zeile."
        ElseIf errPos = 6 Then
            strTmp = "Unerwartetes Ende der INI-Datei. Eintrag 'Len' nicht gefunden."
        ElseIf errPos = 7 Then
            strTmp = "Unerwartetes Ende der INI-Datei. Eintrag 'Contd' nicht gefunden."
        ElseIf errPos = 8 Then
            strTmp = "Unerwartetes Ende der INI-Datei. Eintrag 'Type' nicht gefunden."
        ElseIf errPos = 9 Then
            strTmp = "Fehler beim Lesen der INP-Datei an Position " & CStr(k) & "."
        ElseIf errPos = 1000 Then
            strTmp = "Fehler beim Öffnen des Recordsets 'SELECT * FROM tblPTemp;'."
        ElseIf errPos = 1001 Then
            strTmp = "Fehler beim Hinzufügen einer Zeile in tblPTemp."
        ElseIf errPos = 1002 Then
            strTmp = "Fehler beim Eintragen eines Datenwertes vom Typ 'D'."
        ElseIf errPos = 1003 Then
            strTmp = "Fehler beim Eintragen eines Datenwertes vom Typ 'T' oder 'I'."
        ElseIf errPos = 1004 Then
            strTmp = "Fehler beim Speichern einer Zeile in tblPTemp."
        ElseIf errPos = 1005 Then
            strTmp = "Fehler beim Schliessen des Recordsets 'SELECT * FROM tblPTemp;'."
        Else
            strTmp = "Unbekannter Fehler (" & Err.Description & ")."
        End If

        ' When Std2Err is reached by GoTo after Std2Add fails, no runtime error is active, so
        ' Err.Description is empty and only the mapped text and ID are shown.
        fld = MsgBox(strTmp & vbCr & "Fehler-ID=" & CStr(errPos) & vbCr & Err.Description, MsgBoxStyle.Exclamation, strVersion)
        fktStd2ImpProc = ""

    End Function

End Class
