' Checks a fixed-width payroll import file against a field layout kept in a database table, then
' shows each line's fields to the user one line at a time. The single function measures the first
' line's length in bytes. It picks the layout whose VerRowSize matches, or else the longest
' shorter one. It sums that layout's field widths for the chosen line-end format to get the stride
' between lines. It then reopens the file as text, seeks to each line by that stride and cuts the
' line into fields in LfdNr order, writing them to the form's message box, while a stage counter
' set along the way picks the German error text shown if anything fails.
Partial Friend Class PayrollExporter

    ''' <summary>
    ''' Returns an empty string when the database cannot be opened or no layout fits, and 0 after an
    ''' empty file or a finished walk; strImpFile is the file to check, strINITable the layout table
    ''' whose rows hold Type, Len, Contd, VerRowSize and LfdNr.
    ''' </summary>
    Public Function fktStImpTest(ByVal strImpFile As String, ByVal strINITable As String)
        Dim objMDB As New PayrollDatabase
        Dim RsTemp As New ADODB.Recordset
        Dim intImpFile As Integer
        Dim intLine As Integer
        Dim bytRead As Byte
        Dim strSQL As String
        Dim iZeilenLänge As Integer
        Dim i As Integer
        Dim j As Short
        Dim intFelderZähler As Short
        Dim intFelderGesamt As Short
        Dim intCounter As Short
        Dim strError As String
        Dim intImpFormat As Short
        Dim retval As Object
        Dim strType As String
        Dim intFeldLänge As Short
        Dim strContd As String
        Dim intActualRowSize As Integer
        Dim strImportRow As Object
        Dim strResult As Object

        ' Any runtime error jumps to ErrorHandler, which reads intCounter to choose its message,
        ' so intCounter has to be set before each step that can fail.
        On Error GoTo ErrorHandler
        ' A nonzero result from ConInit is treated as failure; the function then returns an empty
        ' string without showing any message.
        If objMDB.ConInit(strMDBFile, "<MDB_PASSWORD>") > 0 Then
            fktStImpTest = ""
            Exit Function
        End If
        ' Counts the rows of the whole layout table, across every row size, for use as the
        ' progress bar maximum in the line loop.
        intFelderGesamt = 0
        strSQL = "SELECT * FROM " & strINITable & ";"
        RsTemp.Open(strSQL, objMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Do
            intFelderGesamt = intFelderGesamt + 1
            RsTemp.MoveNext()
            If RsTemp.EOF Then Exit Do
        Loop
        RsTemp.Close()

        ' Format
        '   PC-Web   intImpFormat =0
        '   Windows  intImpFormat =2
        '   Unix     intImpFormat =1
        '
        If frmLohnEx1.ctlFormatWebOpti.Checked = True Then
            ' Each checked option overwrites intImpFormat in turn, so if more than one were
            ' checked the last one tested wins; with none checked it keeps its default of 0.
            intImpFormat = FORMAT_WEBOPTI
        End If
        If frmLohnEx1.ctlFomatWindows.Checked = True Then
            intImpFormat = FORMAT_WINDOWS
        End If
        If frmLohnEx1.ctlFormatUnix.Checked = True Then intImpFormat = FORMAT_LINUX
        ' Binary mode makes FileGet read single bytes, so carriage returns are counted like any
        ' other byte.
        intImpFile = FreeFile()
        FileOpen(intImpFile, strImpFile, OpenMode.Binary)

        ' Ermittlung der Zeilenlänge
        iZeilenLänge = 1
        ' Counts bytes up to and including the first LF, the start value of 1 covering the LF
        ' itself: a first line "ABC" plus CR LF gives four increments and then exits on the LF,
        ' length 5. A file with no LF yields its byte count plus one.
        Do While Not EOF(intImpFile)
            FileGet(intImpFile, bytRead)
            If bytRead = 10 Then Exit Do
            iZeilenLänge = iZeilenLänge + 1
        Loop
        FileClose(intImpFile)

        ' intCounter is a stage marker for the error handler, not a loop counter.
        intCounter = 2
        intActualRowSize = 0
        intFelderZähler = 0

        ' Looks up the layout rows whose declared row size equals the measured length, terminator
        ' included.
        strSQL = "SELECT * FROM " & strINITable & " WHERE VerRowSize=" & CStr(iZeilenLänge) & ";"
        RsTemp.Open(strSQL, objMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        If RsTemp.EOF Then
            retval = MsgBox("Die tatsächliche Zeilenlänge (" & CStr(iZeilenLänge) & ") stimmt mit keinem der bekannten Formate überein.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, strVersion)
            RsTemp.Close()

            ' Falls back to the longest layout shorter than the measured line; a measured 120 with
            ' layouts of 100 and 110 picks 110.
            strSQL = "SELECT MAX(VerRowSize) FROM " & strINITable & " WHERE VerRowSize<" & CStr(iZeilenLänge) & ";"
            RsTemp.Open(strSQL, objMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' MAX gives one row, Null when no layout is shorter.
            If RsTemp.EOF = True OrElse IsDBNull(RsTemp.Fields(0).Value) Then
                retval = MsgBox("Die Datei kann nicht getestet werden.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, strVersion)
                RsTemp.Close()
                objMDB.ConClose()
                fktStImpTest = ""
                Exit Function
            End If
            intActualRowSize = RsTemp.Fields(0).Value
            retval = MsgBox("Die Datei wird mit dem Format '" & CStr(intActualRowSize) & "' getestet.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, strVersion)
            RsTemp.Close()
            ' Overwritten so that the ordered field query below reads the fallback layout, whose
            ' row size is then summed from zero.
            iZeilenLänge = intActualRowSize
            strSQL = "SELECT * FROM " & strINITable & " WHERE VerRowSize=" & intActualRowSize & ";"
            RsTemp.Open(strSQL, objMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            intActualRowSize = 0
        End If

        Do
            strType = RsTemp.Fields("Type").Value
            Select Case strType
                Case "N"
                    Select Case intImpFormat
                        Case FORMAT_WEBOPTI 'PC-Web
                            intFeldLänge = LEN_DOUBLE_WEBOPTI
                        Case FORMAT_LINUX 'Unix
                            intFeldLänge = LEN_DOUBLE_LINUX
                        Case FORMAT_WINDOWS 'Windows
                            intFeldLänge = LEN_DOUBLE_WINDOWS
                    End Select

                Case "B"
                    Select Case intImpFormat
                        Case FORMAT_WEBOPTI 'PC-Web
                            intFeldLänge = LEN_BIT_WEBOPTI
                        Case FORMAT_LINUX 'Unix
                            intFeldLänge = LEN_BIT_LINUX
                        Case FORMAT_WINDOWS
                            intFeldLänge = LEN_BIT_WINDOWS
                    End Select

                Case "D"
                    Select Case intImpFormat
                        Case FORMAT_WEBOPTI
                            intFeldLänge = LEN_DATE_WEBOPTI
                        Case FORMAT_LINUX
                            intFeldLänge = LEN_DATE_LINUX
                        Case FORMAT_WINDOWS
                            intFeldLänge = LEN_DATE_WINDOWS
                    End Select

                Case "Y"
                    Select Case intImpFormat
                        Case FORMAT_WEBOPTI 'PC-Web
                            intFeldLänge = LEN_BYTE_WEBOPTI
                        Case FORMAT_LINUX 'Unix
                            intFeldLänge = LEN_BYTE_LINUX
                        Case FORMAT_WINDOWS 'Windows
                            intFeldLänge = LEN_BYTE_WINDOWS
                    End Select


                Case "I"
                    Select Case intImpFormat
                        Case FORMAT_WEBOPTI 'PC-Web
                            intFeldLänge = LEN_INTEGER_WEBOPTI
                        Case FORMAT_LINUX 'Unix
                            intFeldLänge = LEN_INTEGER_LINUX
                        Case FORMAT_WINDOWS 'Windows
                            intFeldLänge = LEN_INTEGER_WINDOWS
                    End Select

                Case "S"
                    Select Case intImpFormat
                        Case FORMAT_WEBOPTI 'PC-Web
                            intFeldLänge = LEN_SMALLINT_WEBOPTI
                        Case FORMAT_LINUX 'Unix
                            intFeldLänge = LEN_SMALLINT_LINUX
                        Case FORMAT_WINDOWS 'Windows
                            intFeldLänge = LEN_SMALLINT_WINDOWS
                    End Select

                Case Else
                    intFeldLänge = RsTemp.Fields("Len").Value
            End Select
            intActualRowSize = intActualRowSize + intFeldLänge
            intFelderZähler = intFelderZähler + 1
            RsTemp.MoveNext()
            If RsTemp.EOF = True Then Exit Do
        Loop
        ' Adds the line terminator: one byte for the Web and Unix formats, two for Windows. Fields
        ' of widths 10 and 5 in Windows format give 15 + 2 = 17 bytes per line.
        Select Case intImpFormat
            Case FORMAT_WEBOPTI
                intActualRowSize = intActualRowSize + 1
            Case FORMAT_LINUX
                intActualRowSize = intActualRowSize + 1
            Case FORMAT_WINDOWS
                intActualRowSize = intActualRowSize + 2
        End Select

        RsTemp.Close()
        ' Die Anzahl der Zeilen der Importdatei ermitteln.
        intLine = FileLen(strImpFile) / intActualRowSize
        If intLine = 0 Then
            retval = MsgBox("Die Importdatei ist leer.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, strVersion)
            objMDB.ConClose()
            ' Returns 0 here, the same value as a completed walk.
            fktStImpTest = 0
            Exit Function
        End If

        intCounter = 2
        ' Importdatei öffnen
        intImpFile = FreeFile()
        ' Reopened in Input mode so InputString returns a line's characters as a string; Seek
        ' positions still count bytes from 1.
        FileOpen(intImpFile, strImpFile, OpenMode.Input)

        intCounter = 3
        ' Fetches the layout again, now ordered by LfdNr, because fields must be cut from each
        ' line in their running order. iZeilenLänge holds the chosen layout's row size at this
        ' point, fallback included.
        strSQL = "SELECT * FROM " & strINITable & " WHERE VerRowSize=" & CStr(iZeilenLänge) & " ORDER BY LfdNr;"
        RsTemp.Open(strSQL, objMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        '                                                         Inputdatei
        '************************************************************************************
        i = 0
        Do While Not EOF(intImpFile)
            ' The bar's maximum is the row count of the whole layout table, while its value below
            ' is the field index within the current line.
            frmLohnEx1.ProgressBar1.Maximum = intFelderGesamt
            frmLohnEx1.ProgressBar1.Visible = True
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Zeile: " & CStr(i + 1) & vbCrLf
            ' DoEvents lets the form repaint the growing message text while the loop runs.
            System.Windows.Forms.Application.DoEvents()
            intCounter = 4
            ' In die betreffende Zeile in der Import-Datei springen
            Seek(intImpFile, i * intActualRowSize + 1)
            intCounter = 5
            ' Zeile aus der Importdatei auslesen, die letzte ohne Zeilenende bis zum Dateiende.
            strImportRow = InputString(intImpFile, Math.Min(intActualRowSize, FileLen(strImpFile) - i * intActualRowSize))
            intCounter = 6
            intFelderZähler = 0
            j = 1
            ' Each line is read against the layout from its first field on.
            RsTemp.MoveFirst()
            ' Walks the layout fields and cuts each from the line by its width; stops after the
            ' last row or at a row whose Type or Contd is blank.
            Do
                retval = RsTemp.Fields("Type").Value
                ' Appending an empty string turns a Null Type into an empty string, so a Null or
                ' blank Type ends this line's fields instead of raising an error.
                If retval & "" = "" Then
                    intCounter = 7
                    Exit Do
                End If

                strType = retval
                Select Case strType
                    ' Same width rules as the summing loop above; the two must stay in step, or
                    ' fields would be cut at offsets that disagree with the computed line length.
                    Case "N"
                        Select Case intImpFormat
                            Case FORMAT_WEBOPTI 'PC-Web
                                intFeldLänge = LEN_DOUBLE_WEBOPTI
                            Case FORMAT_LINUX 'Unix
                                intFeldLänge = LEN_DOUBLE_LINUX
                            Case FORMAT_WINDOWS 'Windows
                                intFeldLänge = LEN_DOUBLE_WINDOWS
                        End Select

                    Case "B"
                        Select Case intImpFormat
                            Case FORMAT_WEBOPTI
                                intFeldLänge = LEN_BIT_WEBOPTI
                            Case FORMAT_LINUX
                                intFeldLänge = LEN_BIT_LINUX
                            Case FORMAT_WINDOWS
                                intFeldLänge = LEN_BIT_WINDOWS
                        End Select

                    Case "D"
                        Select Case intImpFormat
                            Case FORMAT_WEBOPTI 'PC-Web
                                intFeldLänge = LEN_DATE_WEBOPTI
                            Case FORMAT_LINUX 'Unix
                                intFeldLänge = LEN_DATE_LINUX
                            Case FORMAT_WINDOWS 'Windows
                                intFeldLänge = LEN_DATE_WINDOWS
                        End Select

                    Case "Y"
                        Select Case intImpFormat
                            Case FORMAT_WEBOPTI 'PC-Web
                                intFeldLänge = LEN_BYTE_WEBOPTI
                            Case FORMAT_LINUX 'Unix
                                intFeldLänge = LEN_BYTE_LINUX
                            Case FORMAT_WINDOWS
                                intFeldLänge = LEN_BYTE_WINDOWS
                        End Select


                    Case "I"
                        Select Case intImpFormat
                            Case FORMAT_WEBOPTI 'PC-Web
                                intFeldLänge = LEN_INTEGER_WEBOPTI
                            Case FORMAT_LINUX 'Unix
                                intFeldLänge = LEN_INTEGER_LINUX
                            Case FORMAT_WINDOWS 'Windows
                                intFeldLänge = LEN_INTEGER_WINDOWS
                        End Select

                    Case "S"
                        Select Case intImpFormat
                            Case FORMAT_WEBOPTI 'PC-Web
                                intFeldLänge = LEN_SMALLINT_WEBOPTI
                            Case FORMAT_LINUX 'Unix
                                intFeldLänge = LEN_SMALLINT_LINUX
                            Case FORMAT_WINDOWS 'Windows
                                intFeldLänge = LEN_SMALLINT_WINDOWS
                        End Select

                    Case Else
                        intFeldLänge = RsTemp.Fields("Len").Value
                End Select
                retval = RsTemp.Fields("Contd").Value
                ' Contd is the label shown for the field; a blank one also ends this line's
                ' fields, and resetting intCounter to 6 only changes the stage marker.
                If retval & "" = "" Then
                    intCounter = 6
                    Exit Do
                Else
                    strContd = retval
                End If
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Nummer: " & CStr(intFelderZähler + 1) & " Feld: " & strContd & " Länge: " & CStr(intFeldLänge) & " Inhalt:" & vbCrLf
                intCounter = 8
                ' j is the 1-based start of the current field in the line; widths 10 then 5 cut
                ' characters 1 to 10 and then 11 to 15.
                strResult = Mid(strImportRow, j, intFeldLänge)
                ' The dash ruler drawn at the field's width sits above the value between bars, so
                ' short or space-padded content shows against its full width.
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "|" & New String("-", intFeldLänge) & "|" & vbCrLf
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "|" & strResult & "|" & vbCr & vbLf & vbCr & vbLf
                frmLohnEx1.ProgressBar1.Value = intFelderZähler
                System.Windows.Forms.Application.DoEvents()
                j = j + intFeldLänge
                intFelderZähler = intFelderZähler + 1
                RsTemp.MoveNext()
                If RsTemp.EOF = True Then Exit Do
            Loop
            frmLohnEx1.ProgressBar1.Visible = False
            ' DefaultButton2 makes Cancel the default, so pressing Enter stops the walk; only OK
            ' goes on to the next line.
            retval = MsgBox("Nächste Zeile?", MsgBoxStyle.OKCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, strVersion)
            If retval <> MsgBoxResult.Ok Then
                Exit Do
            End If
            frmLohnEx1.ctlMsg.Text = ""
            System.Windows.Forms.Application.DoEvents()
            i = i + 1
            ' Stops after the computed number of lines, even when bytes are left over at the end
            ' of the file.
            If i = intLine Then Exit Do
        Loop

        ' A normal exit closes the recordset, the file and the connection and returns 0.
        RsTemp.Close()
        FileClose(intImpFile)
        objMDB.ConClose()
        fktStImpTest = 0
        Exit Function
' The handler closes the file and the connection, picks a message by the last stage marker reached
' and shows that marker with it.
ErrorHandler:
        FileClose(intImpFile)
        objMDB.ConClose()
        Select Case intCounter
            Case 1
                strError = "Die INI-Datei " & My.Application.Info.DirectoryPath & "\tblJalleFenportStamm kann nicht gelesen werden."
            Case 2
                strError = "Die Zeilenlänge kann nicht ermittelt werden."
            Case 3
                strError = "Die INP-Datei " & strImpFile & " kann nicht geöffnet werden."
            Case 4
                strError = "Fehler beim Lesen aus der Input-Datei."
            Case 5
                strError = "Unerwartetes Ende der INI-Datei. Eintrag 'Len' nicht gefunden."
            Case 6
                strError = "Unerwartetes Ende der INI-Datei. Eintrag 'Contd' nicht gefunden."
            Case 7
                strError = "Unerwartetes Ende der INI-Datei. Eintrag 'Type' nicht gefunden."
            ' j is the 1-based position inside the current line where the failing field began.
            Case 8
                strError = "Fehler beim Lesen der INP-Datei an Position " & CStr(j) & "."
            Case Else
                ' Markers without their own text fall back to the runtime error's description.
                strError = "Unbekannter Fehler." & vbCr & Err.Description
        End Select
        retval = MsgBox(strError & vbCr & "Zeile=" & CStr(intCounter), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, strVersion)

    End Function

End Class
