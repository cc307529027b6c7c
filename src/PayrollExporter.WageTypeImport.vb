' Reads a fixed-width wage-type import file into the payroll database, one record per line, using
' a field layout stored in an Access table. It first measures the line length from the raw bytes
' up to the first line feed. It then sums the layout rows for that length, per field type and
' output format, to check the length. Each line is sliced field by field into the shared mdbRecord
' array, and MDB.LAAdd stores it while the form shows progress. The step counter lngRSeq is
' updated as the work advances, so the single error handler can pick a matching message.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class PayrollExporter
	
    ''' <summary>
    ''' Imports one fixed-width wage-type file. The field layout is taken from the rows of
    ''' tblJalleFenportLohnarten whose VerRowSize equals the file's first line length. Each record
    ''' is passed on through mdbRecord and MDB.LAAdd.
    ''' </summary>
    Function fktLAImpProc(ByVal strImpFile As String)

        'Verteilen der Tabellenwerte auf einem Array
        'Abarbeitung der einzelnen Tabeleinträge in 'mdbRecord'
        'Ergebnisanzeige
        Dim rs As ADODB.Recordset
        Dim strMsg As String
        Dim MDB As New PayrollDatabase
        ' lngRSeq holds the current step number; on any runtime error the handler at Error1 turns
        ' it into a message, and codes of 1000 and up come from the result of LAAdd.
        Dim lngRSeq As Integer
        Dim strLAText As String
        Dim strFormat As String
        Dim strValue As String
        Dim strValue2 As String
        Dim strSQL As String

        ' Lohnarten-Text einholen
        strLAText = ""

        rs = New Recordset

        ' From here every runtime error jumps to Error1, which closes the file and the connection
        ' and reports the step held in lngRSeq.
        On Error GoTo Error1

        lngRSeq = 1
        ' ConInit returning a value above zero is treated as failure; the function then returns an
        ' empty string without touching the form.
        If MDB.ConInit(strMDBFile, "YOUR_DB_PASSWORD") > 0 Then
            fktLAImpProc = ""
            Exit Function
        End If

        '*************************************************
        lngRSeq = 2

        ' Existing wage types are cleared before anything is read, so a later abort leaves the
        ' table emptied or partly filled; an error here reports step 2.
        MDB.LAClear()
        frmLohnEx1.ctlDatensätzeLA.Text = ""
        frmLohnEx1.ctlMsg.Text = "Verbindung zu Datenbank " & strMDBFile & " hergestellt..." & Chr(13)

        ' MaxCount in mdbRecord übergeben
        Dim intMaxCount As Short
        intMaxCount = 0

        strSQL = "SELECT * FROM tblJalleFenportLohnarten;"
        ' Counts every layout row, whatever its row size, to size mdbRecord further down.
        rs.Open(strSQL, MDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        ' With N rows the loop increments N times before EOF, and the decrement after it makes
        ' intMaxCount N-1, the upper bound for ReDim, which gives exactly N slots.
        Do
            intMaxCount = intMaxCount + 1
            rs.MoveNext()
        Loop Until rs.EOF
        rs.Close()
        intMaxCount = intMaxCount - 1


        Dim shtFormat As Short
        Dim shtLen As Short
        Dim shtCount As Short
        ' Länge einer "Verstümmelungs-Zeile"
        Dim lngZeilenlaenge As Integer
        Dim lngSummeLen As Integer
        Dim lngAnzDatensaetze As Integer
        Dim lngFile As Integer
        Dim lngCountLA As Integer
        Dim lngPos As Integer
        Dim lngResult As Integer

        Dim retVal As Object
        Dim bytZeichen As Byte

        '25.08.2005 Win-Format wird anders behandelt als Unix-Format.
        '              Die Win-Line-Feed wird mitberücksichtigt.
        '              Ist zur Zeit nur für Export-Format gültig.
        ' 18.10.2005 Hinzugefügt: Behandlung von NUM-Format.

        'Datum, Boolean und Integer neu definiert
        '   intFormat of Integer ==> Str-Format
        '   Datum unterscheidet zwischen  WEB-opti und Lohnbüro
        '   Boolean Lohnbüro: "1" oder "0"

        'Neue Felder Format und Write_Head beachten!
        '   byte var  wird convertiert in char

        ' Format festlegen. Evntl. über cbo Format oder über Options).
        If frmLohnEx1.ctlFormatWebOpti.Checked Then
            shtFormat = FORMAT_WEBOPTI
        End If
        ' Later checks override earlier ones, so when several boxes are checked Unix wins over
        ' Windows and Windows wins over WebOpti.
        If frmLohnEx1.ctlFomatWindows.Checked Then
            shtFormat = FORMAT_WINDOWS
        End If
        If frmLohnEx1.ctlFormatUnix.Checked Then
            shtFormat = FORMAT_LINUX
        End If


        ' Zeilenlänge der Datei ermitteln
        lngRSeq = 3
        ' The length is counted in bytes and includes the terminating line feed: the counter
        ' starts at 1, grows for each non-LF byte and stops at the first LF without counting it.
        ' Example: "ABC" plus CR LF gives 1 + 4 = 5, while "ABC" plus LF gives 4.
        lngFile = FreeFile()
        FileOpen(lngFile, strImpFile, OpenMode.Binary)
        lngZeilenlaenge = 1
        Do While Not EOF(lngFile)

            FileGet(lngFile, bytZeichen)
            If bytZeichen = 10 Then
                Exit Do
            End If

            lngZeilenlaenge = lngZeilenlaenge + 1

        Loop
        FileClose(lngFile)

        ' Resetting to step 2 makes a failure of the layout query below report as a database error
        ' rather than a file error.
        lngRSeq = 2
        '*************************************************

        lngSummeLen = 0

        ' Länge der Zeile errechnen
        shtCount = 0
        ' Only layout rows whose VerRowSize equals the measured length are used, so the file's
        ' line length selects which layout applies.
        strSQL = "SELECT * FROM tblJalleFenportLohnarten WHERE VerRowSize=" & lngZeilenlaenge & ";"
        rs.Open(strSQL, MDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        ' No matching layout aborts with an empty return; the answer to the message box is not
        ' used.
        If rs.EOF Then
            retVal = MsgBox("Die Zeilenlänge " & lngZeilenlaenge & " ist nicht kompatibel zu diesem Dateiformat!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, strVersion)
            rs.Close()
            MDB.ConClose()
            fktLAImpProc = ""
            Exit Function
        End If


        Do
            strFormat = rs.Fields("Type").Value

            Select Case strFormat

                Case "N"
                    Select Case shtFormat
                        ' CSV-Format
                        Case FORMAT_WEBOPTI
                            shtLen = LEN_DOUBLE_WEBOPTI
                        Case FORMAT_LINUX
                            shtLen = LEN_DOUBLE_LINUX
                        Case FORMAT_WINDOWS
                            shtLen = LEN_DOUBLE_WINDOWS
                    End Select

                Case "B"
                    Select Case shtFormat
                        ' CSV-Format
                        Case FORMAT_WEBOPTI
                            shtLen = LEN_BIT_WEBOPTI
                        Case FORMAT_LINUX
                            shtLen = LEN_BIT_LINUX
                        Case FORMAT_WINDOWS
                            shtLen = LEN_BIT_WINDOWS
                    End Select

                Case "D"
                    ' Datum
                    Select Case shtFormat
                        ' CSV-Format
                        Case FORMAT_WEBOPTI
                            shtLen = LEN_DATE_WEBOPTI
                        Case FORMAT_LINUX
                            ' TT.MM.JJJJ
                            shtLen = LEN_DATE_LINUX
                        Case FORMAT_WINDOWS
                            ' TTMMJJJJ
                            shtLen = LEN_DATE_WINDOWS
                    End Select

                Case "Y"
                    Select Case shtFormat
                        ' CSV-Format
                        Case FORMAT_WEBOPTI
                            shtLen = LEN_BYTE_WEBOPTI
                        Case FORMAT_LINUX
                            shtLen = LEN_BYTE_LINUX
                        Case FORMAT_WINDOWS
                            shtLen = LEN_BYTE_WINDOWS
                    End Select

                Case "I"
                    ' Es wird etwas Platz
                    Select Case shtFormat
                        ' CSV-Format
                        Case FORMAT_WEBOPTI
                            shtLen = LEN_INTEGER_WEBOPTI
                        Case FORMAT_LINUX
                            shtLen = LEN_INTEGER_LINUX
                        Case FORMAT_WINDOWS
                            shtLen = LEN_INTEGER_WINDOWS
                    End Select

                Case "S"
                    ' Es wird etwas Platz
                    ' ausgenützt
                    ' Es wird etwas Platz
                    Select Case shtFormat
                        ' CSV-Format
                        Case FORMAT_WEBOPTI
                            shtLen = LEN_SMALLINT_WEBOPTI
                        Case FORMAT_LINUX
                            shtLen = LEN_SMALLINT_LINUX
                        Case FORMAT_WINDOWS
                            ' Absicht, weil TT.MM= 5 + 1 = 6
                            shtLen = LEN_SMALLINT_WINDOWS
                    End Select
                Case Else
                    shtLen = rs.Fields("Len").Value
            End Select

            ' lngSummeLen ends as the sum of all field widths, that is, one line without its line
            ' ending.
            lngSummeLen = lngSummeLen + shtLen
            shtCount = shtCount + 1
            rs.MoveNext()

        Loop Until rs.EOF

        rs.Close()

        ' Zusätzliche Länge von Feldern stopfen
        Select Case shtFormat
            ' Adds the line ending: one byte for LF in WebOpti and Unix, two for CR LF in Windows,
            ' so the total can be compared with the measured length. Example: fields summing to 98
            ' in Windows format expect a measured length of 100.
            Case FORMAT_WEBOPTI
                lngSummeLen = lngSummeLen + 1
            Case FORMAT_LINUX
                lngSummeLen = lngSummeLen + 1
            Case FORMAT_WINDOWS
                lngSummeLen = lngSummeLen + 2
        End Select

        ' On a mismatch, OK continues with the computed length, while Cancel closes the connection
        ' and returns 0.
        If lngZeilenlaenge <> lngSummeLen Then
            retVal = MsgBox("ACHTUNG: " & "Die erwartete Zeilenlänge (" & lngSummeLen & ") stimmt nicht mit der tatsächlichen Zeilenlänge (" & lngZeilenlaenge & ") überein!" & Chr(13) & "BITTE ÜBERPRÜFEN SIE DAS DATEIFORMAT!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, strVersion)
            If retVal = MsgBoxResult.Cancel Then
                MDB.ConClose()
                fktLAImpProc = 0
                Exit Function
            End If
        End If

        ' Anzahl Lohn-Datensätze errechnen
        lngAnzDatensaetze = FileLen(strImpFile) / lngSummeLen

        '*************************************************
        lngRSeq = 3

        ' The record count above is the file size divided by the full line length, and with Option
        ' Strict Off the quotient is rounded to an Integer. A final line without its ending
        ' therefore still counts: 999 bytes with 100-byte lines gives 9.99, rounded to 10.
        lngFile = FreeFile()
        ' The file is opened again, now in Input mode, and each record below is positioned
        ' explicitly; a failure to open reports step 3.
        FileOpen(lngFile, strImpFile, OpenMode.Input)

        '*************************************************
        lngRSeq = 4

        ' The bar's maximum is the computed record count, and it advances by one for each stored
        ' record.
        frmLohnEx1.ProgressBar1.Maximum = lngAnzDatensaetze
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True

        lngCountLA = 0
        strMsg = "Geliefertes Input-Format:" & vbCrLf
        Dim z As String


        ' Array
        Erase mdbRecord
        ' mdbRecord is recreated empty with one slot per layout row in the whole table; each
        ' record fills only the first slots, one per field of the matching layout.
        ReDim mdbRecord(intMaxCount)
        Do While Not EOF(lngFile)
            If mdbRecord(0).varWert = 47 Then
                ' Lohnschreiber



                lngRSeq = lngRSeq


            End If

            ' Step 5 covers seeking and reading the line. Records are found by 1-based byte
            ' offset: record k starts at k * lngSummeLen + 1, so with 100-byte lines the third
            ' record (k = 2) starts at byte 201. The read length is capped at the bytes left, so a
            ' shorter last line is read to the end of the file.
            lngRSeq = 5

            ' zeiger auf altuellen datensatz
            Seek(lngFile, (lngCountLA * lngSummeLen) + 1)
            ' Zeile einlesen, die letzte ohne Zeilenende bis zum Dateiende
            z = InputString(lngFile, Math.Min(lngSummeLen, FileLen(strImpFile) - lngCountLA * lngSummeLen))

            '*************************************************

            shtCount = 0
            ' Field positions are 1-based for Mid and advance by each field's width.
            lngPos = 1
            ' The layout is queried again for every record, this time ordered by LfdNr, which
            ' fixes the left-to-right order of the fields in the line.
            strSQL = "SELECT * FROM tblJalleFenportLohnarten WHERE VerRowSize=" & lngZeilenlaenge & " ORDER BY LfdNr;"

            rs.Open(strSQL, MDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            Do
                retVal = rs.Fields("Type").Value
                ' Concatenating with "" turns a database null into an empty string, so a null or
                ' empty Type aborts through the handler with step 8.
                If retVal & "" = "" Then
                    lngRSeq = 8
                    ' Abbruch, wenn kein Feldtyp existiert
                    GoTo Error1
                End If

                ' The same width rules as in the length check are applied, so the widths used here
                ' add up to lngSummeLen.
                strFormat = retVal
                Select Case strFormat

                    Case "N"
                        Select Case shtFormat
                            ' CSV-Format
                            Case FORMAT_WEBOPTI
                                shtLen = LEN_DOUBLE_WEBOPTI
                            Case FORMAT_LINUX
                                shtLen = LEN_DOUBLE_LINUX
                            Case FORMAT_WINDOWS
                                shtLen = LEN_DOUBLE_WINDOWS
                        End Select

                    Case "B"
                        Select Case shtFormat
                            ' CSV-Format
                            Case FORMAT_WEBOPTI
                                shtLen = LEN_BIT_WEBOPTI
                            Case FORMAT_LINUX
                                shtLen = LEN_BIT_LINUX
                            Case FORMAT_WINDOWS
                                shtLen = LEN_BIT_WINDOWS
                        End Select

                    Case "D"
                        ' Datum
                        Select Case shtFormat
                            ' CSV-Format
                            Case FORMAT_WEBOPTI
                                shtLen = LEN_DATE_WEBOPTI
                            Case FORMAT_LINUX
                                ' TT.MM.JJJJ
                                shtLen = LEN_DATE_LINUX
                            Case FORMAT_WINDOWS
                                ' TTMMJJJJ
                                shtLen = LEN_DATE_WINDOWS
                        End Select

                    Case "Y"
                        Select Case shtFormat
                            ' CSV-Format
                            Case FORMAT_WEBOPTI
                                shtLen = LEN_BYTE_WEBOPTI
                            Case FORMAT_LINUX
                                shtLen = LEN_BYTE_LINUX
                            Case FORMAT_WINDOWS
                                shtLen = LEN_BYTE_WINDOWS
                        End Select

                    Case "I"
                        ' Es wird etwas Platz
                        ' ausgenützt
                        Select Case shtFormat
                            ' CSV-Format
                            Case FORMAT_WEBOPTI
                                shtLen = LEN_INTEGER_WEBOPTI
                            Case FORMAT_LINUX
                                shtLen = LEN_INTEGER_LINUX
                            Case FORMAT_WINDOWS
                                shtLen = LEN_INTEGER_WINDOWS
                        End Select

                    Case "S"
                        ' Es wird etwas Platz
                        ' ausgenützt
                        ' Es wird etwas Platz
                        Select Case shtFormat
                            ' CSV-Format
                            Case FORMAT_WEBOPTI
                                shtLen = LEN_SMALLINT_WEBOPTI
                            Case FORMAT_LINUX
                                shtLen = LEN_SMALLINT_LINUX
                            Case FORMAT_WINDOWS
                                ' Absicht, weil TT.MM= 5 + 1 = 6
                                shtLen = LEN_SMALLINT_WINDOWS
                        End Select
                    Case Else
                        shtLen = rs.Fields("Len").Value
                End Select

                ' Contd supplies the field name stored in mdbRecord; a null or empty name aborts
                ' with step 7.
                retVal = rs.Fields("Contd").Value
                If retVal & "" = "" Then
                    lngRSeq = 7
                    ' Abbruch, wenn kein Feldname existiert
                    GoTo Error1
                End If

                strValue = retVal
                lngRSeq = 9

                ' Value auslesen
                strValue2 = Trim(Mid(z, lngPos, shtLen))

                ' Im ersten RowDurchgang
                If lngCountLA = 0 Then
                    ' Only on the first record, the values of the fields named Dokument1 and
                    ' Dokument2 are collected into header text that is shown once on the form.
                    Select Case strValue

                        Case "Dokument1"
                            strMsg = strMsg & "melvaTix.PM Datenbankversion: " & strValue2 & vbCrLf
                        Case "Dokument2"
                            strMsg = strMsg & "melvaTix.PM Build: " & strValue2 & vbCrLf

                    End Select
                End If

                ' Im Array Record den Eintrag speichern
                mdbRecord(shtCount).strFeld = strValue

                ' LohnArt
                If strValue = "Algorithmus" Then
                    ' The value of the field named Algorithmus becomes the label shown for this
                    ' record in the progress text. The label is reset only when that field occurs,
                    ' so without it the label carries over from an earlier record.
                    strLAText = ""
                    If strValue2 Is Nothing Then
                        strLAText = ""
                    Else
                        strLAText = strValue2.ToString
                    End If
                    ' LohnArtText ermitteln
                End If

                ' Each slot gets the trimmed text of the field and its type letter, and values
                ' stay strings here. Example: with widths 4 and 10, the second field is Mid(z, 5,
                ' 10), because lngPos moves from 1 to 5.
                mdbRecord(shtCount).varWert = strValue2
                mdbRecord(shtCount).strTyp = strFormat

                lngPos = lngPos + shtLen
                shtCount = shtCount + 1

                rs.MoveNext()
            Loop Until rs.EOF

            rs.Close()

            '*************************************************

            ' In erster Iteration alle Infos speichern

            If lngCountLA = 0 Then
                ' The header collected from the first record is appended once, and DoEvents lets
                ' the form repaint before the slower storing begins.
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & strMsg & _
                vbCrLf & vbCrLf
                System.Windows.Forms.Application.DoEvents()
            End If

            ' Message Lohnart

            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Lohnart: " & strLAText & "..."


            lngRSeq = 10

            ' Das neu EInlesene im SQL-Prog verarbeiten.
            lngResult = MDB.LAAdd()

            ' A nonzero result from LAAdd is used as the step code, and the handler then picks the
            ' message for that code, for example 1001 for a failed row insert.
            If lngResult <> 0 Then
                lngRSeq = lngResult
                GoTo Error1
            End If

            lngCountLA = lngCountLA + 1

            frmLohnEx1.ProgressBar1.Value = lngCountLA
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK" & Chr(13) & Chr(10)
            System.Windows.Forms.Application.DoEvents()

            ' The loop stops after the computed number of records even if the end of file is not
            ' yet reached; the loop condition also ends it at end of file.
            If lngCountLA >= lngAnzDatensaetze Then
                Exit Do
            End If

        Loop

        ' The record count shown on the form comes from MDB.LACount, while the closing message
        ' reports the loop counter lngCountLA.
        FileClose(lngFile)
        ' Anzahl Lohnarten OK
        frmLohnEx1.ctlDatensätzeLA.Text = MDB.LACount()
        frmLohnEx1.ProgressBar1.Visible = False
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & lngCountLA & " Datensätze erfolgreich importiert."

        frmLohnEx1.ctlLohnartenOK.CheckState = System.Windows.Forms.CheckState.Checked


        MDB.ConClose()

        ' Success returns 0; failure paths return an empty string, except a cancel at the length
        ' check, which also returns 0.
        fktLAImpProc = 0
        Exit Function


' Reached both by runtime errors and by explicit jumps; the file and the connection are closed
' before the message is built.
Error1:
        FileClose(lngFile)
        MDB.ConClose()
        ' Maps the step code to its message text, and the code itself is appended to the message
        ' as the error ID.
        Select Case lngRSeq
            Case 1
                strMsg = "Die MDB-Datei " & strMDBFile & " kann nicht geöffnet werden."


            Case 2
                strMsg = "Die Stammdatentabelle kann nicht geleert werden."

            Case 3
                strMsg = "Die INP-Datei " & strImpFile & " kann nicht geöffnet werden."
            Case 4
                strMsg = "Die INI-Datei " & My.Application.Info.DirectoryPath & "\tblJalleFenportStamm kann nicht gelesen werden."
            Case 5
                strMsg = "Fehler beim Einlesen einer Zeile."
            Case 6
                strMsg = "Unerwartetes Ende der INI-Datei. Eintrag 'Len' nicht gefunden."
            Case 7
                strMsg = "Unerwartetes Ende der INI-Datei. Eintrag 'Contd' nicht gefunden."
            Case 8
                strMsg = "Unerwartetes Ende der INI-Datei. Eintrag 'Type' nicht gefunden."
            Case 9
                strMsg = "Fehler beim Lesen der INP-Datei an Position " & lngPos & "."
            Case 1000
                strMsg = "Fehler beim Öffnen des Recordsets 'SELECT * FROM tblPTemp;'."
            Case 1001
                strMsg = "Fehler beim Hinzufügen einer Zeile in tblPTemp."
            Case 1002
                strMsg = "Fehler beim Eintragen eines Datenwertes vom Typ 'D'."
            Case 1003
                strMsg = "Fehler beim Eintragen eines Datenwertes vom Typ 'T' oder 'I'."
            Case 1004
                strMsg = "Fehler beim Speichern einer Zeile in tblPTemp."
            Case 1005
                strMsg = "Fehler beim Schliessen des Recordsets 'SELECT * FROM tblPTemp;'."
            Case Else
                strMsg = "Unbekannter Fehler."
        End Select

        retVal = MsgBox(strMsg & Chr(13) & "Fehler-ID=" & lngRSeq, MsgBoxStyle.Exclamation, strVersion)

        ' After the message, the function returns an empty string, like the other failure paths.
        fktLAImpProc = ""
        Exit Function

    End Function
End Class
