' Imports a fixed-width master data file into the database's master table, shows table status on
' the main form and sets up startup state. The import picks a layout from tblJalleFenportStd by
' the length of the file's first line and sums that layout's field widths for the selected line
' format. It then reads each record at a computed offset, splits it into the shared mdbRecord
' array and hands it to StdAdd. fktInit sets strVersion and strMDBFile, which the other two
' functions use for message titles and the database path, so it must run before them. Each
' function opens its own PayrollDatabase connection and closes it when done.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Data

Partial Friend Class PayrollExporter

    ''' <summary>
    ''' Imports a fixed-width master data file into the master data table. Returns 0 on success and
    ''' on cancel, and "" when the database cannot be opened, no layout matches the line length or
    ''' after a reported error.
    ''' </summary>
    Function fktStdImpProc(ByVal strImpFile As String)

        Dim rdoStdTab As New ADODB.Recordset
        Dim strMsg As String
        Dim strSQL As String
        ' i records the current step. It is set before each stage so that ErrHandler's Select can
        ' pick the matching message, and a runtime error keeps whatever value was set last.
        Dim i As Short
        Dim p As Short
        Dim d As Short
        Dim z As Integer
        Dim intRecord As Integer
        Dim intFieldCount As Short
        Dim strContd As String
        Dim strTyp As String
        Dim intLenData As Short
        Dim strData As Object
        Dim strLine As Object
        Dim retVal As Object
        Dim intFormat As Short
        Dim intLen As Integer
        Dim intLenRecord As Integer
        Dim hin As Integer
        Dim b As Byte
        Dim mdlLohnEx As New PayrollDatabase

        On Error GoTo ErrHandler

        i = 1
        ' A positive ConInit result means the connection could not be opened; the function then
        ' returns an empty string without showing a message.
        If mdlLohnEx.ConInit(strMDBFile, "YOUR_DATABASE_PASSWORD") > 0 Then
            fktStdImpProc = ""
            Exit Function
        End If

        i = 2
        'Löschen der Stammdatentabelle
        mdlLohnEx.StdClear()
        frmLohnEx1.ctlDatensätzeStd.Text = ""
        frmLohnEx1.ctlMsg.Text = "Verbindung zu Datenbank " & strMDBFile & " hergestellt..." & Chr(13)

        'Ermitteln der Anzahl Leerzeilen im INI-File
        intFieldCount = 0
        ' Counts the rows of the whole layout table, across every row size. The loop adds one
        ' before each MoveNext, so N rows give N here.
        strSQL = "SELECT * FROM tblJalleFenportStd;"
        rdoStdTab.Open(strSQL, mdlLohnEx.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Do
            intFieldCount = intFieldCount + 1
            rdoStdTab.MoveNext()
            If rdoStdTab.EOF Then
                Exit Do
            End If
        Loop
        rdoStdTab.Close()
        ' Subtracting one turns the row count into the top index for ReDim. For example, 12 layout
        ' rows give mdbRecord(0 To 11), one slot per row of the table.
        intFieldCount = intFieldCount - 1

        'Ermitteln der Formatierung
        If frmLohnEx1.ctlFormatWebOpti.Checked Then intFormat = FORMAT_WEBOPTI
        ' When several format options are checked, the later assignments override the earlier
        ' ones.
        If frmLohnEx1.ctlFomatWindows.Checked Then intFormat = FORMAT_WINDOWS
        If frmLohnEx1.ctlFormatUnix.Checked Then intFormat = FORMAT_LINUX

        i = 3
        ' Counts bytes up to the first LF (byte 10). z starts at 1 and the LF itself does not
        ' increment it, so z equals the line length including its line end. A Windows line of 98
        ' data bytes plus CR and LF gives z = 100. A file with no LF gives its length plus one.
        hin = FreeFile()
        FileOpen(hin, strImpFile, OpenMode.Binary)
        'Ermitteln Zeilenlänge
        z = 1
        Do While Not (EOF(hin))
            FileGet(hin, b)
            If b = 10 Then Exit Do
            z = z + 1
        Loop
        FileClose(hin)

        i = 2
        intLenRecord = 0
        p = 0
        ' The measured line length selects the layout: only rows whose VerRowSize equals z
        ' describe this file.
        strSQL = "SELECT * FROM tblJalleFenportStd WHERE VerRowSize=" & z & ";"
        rdoStdTab.Open(strSQL, mdlLohnEx.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        If (rdoStdTab.EOF) Then
            retVal = MsgBox("Die Zeilenlänge " & z & " ist nicht kompatibel zu diesem Dateiformat!", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, strVersion)
            rdoStdTab.Close()
            mdlLohnEx.ConClose()
            fktStdImpProc = ""
            Exit Function
        End If

        Do
            strTyp = rdoStdTab.Fields("Type").Value
            Select Case strTyp
                Case "N"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenData = LEN_DOUBLE_WEBOPTI
                        Case FORMAT_LINUX
                            intLenData = LEN_DOUBLE_LINUX
                        Case FORMAT_WINDOWS
                            intLenData = LEN_DOUBLE_WINDOWS
                    End Select
                Case "B"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenData = LEN_BIT_WEBOPTI
                        Case FORMAT_LINUX
                            intLenData = LEN_BIT_LINUX
                        Case FORMAT_WINDOWS
                            intLenData = LEN_BIT_WINDOWS
                    End Select
                Case "D"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenData = LEN_DATE_WEBOPTI
                        Case FORMAT_LINUX
                            intLenData = LEN_DATE_LINUX
                        Case FORMAT_WINDOWS
                            intLenData = LEN_DATE_WINDOWS
                    End Select
                Case "Y"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenData = LEN_BYTE_WEBOPTI
                        Case FORMAT_LINUX
                            intLenData = LEN_BYTE_LINUX
                        Case FORMAT_WINDOWS
                            intLenData = LEN_BYTE_WINDOWS
                    End Select
                Case "I"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenData = LEN_INTEGER_WEBOPTI
                        Case FORMAT_LINUX
                            intLenData = LEN_INTEGER_LINUX
                        Case FORMAT_WINDOWS
                            intLenData = LEN_INTEGER_WINDOWS
                    End Select
                Case "S"
                    Select Case intFormat
                        Case FORMAT_WEBOPTI
                            intLenData = LEN_SMALLINT_WEBOPTI
                        Case FORMAT_LINUX
                            intLenData = LEN_SMALLINT_LINUX
                        Case FORMAT_WINDOWS
                            intLenData = LEN_SMALLINT_WINDOWS
                    End Select
                Case Else
                    intLenData = rdoStdTab.Fields("Len").Value
            End Select
            intLenRecord = intLenRecord + intLenData
            p = p + 1
            rdoStdTab.MoveNext()
            If rdoStdTab.EOF Then
                Exit Do
            End If
        Loop
        rdoStdTab.Close()

        ' Adds the line end to the record length: one byte for the LF-terminated formats and two
        ' for Windows CR LF.
        Select Case intFormat
            Case FORMAT_WEBOPTI
                intLenRecord = intLenRecord + 1
            Case FORMAT_LINUX
                intLenRecord = intLenRecord + 1
            Case FORMAT_WINDOWS
                intLenRecord = intLenRecord + 2
        End Select

        'Richtige Zeilenlänge erwartet?
        If z <> intLenRecord Then
            retVal = MsgBox("ACHTUNG: Die erwartete Zeilenlänge (" & intLenRecord & ") stimmt nicht mit der tatsächlichen Zeilenlänge (" & z & ") überein!" & Chr(13) & "BITTE ÜBERPRÜFEN SIE DAS DATEIFORMAT!", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, strVersion)
            ' OK continues with the computed record length. Only Cancel aborts, and it returns 0,
            ' the same value as a successful import.
            If retVal = MsgBoxResult.Cancel Then
                mdlLohnEx.ConClose()
                fktStdImpProc = 0
                Exit Function
            End If
        End If

        ' The Double quotient is rounded into an Integer, so a 999-byte file of 100-byte lines
        ' still counts 10 records.
        intLen = FileLen(strImpFile) / intLenRecord 'Anzahl Datensätze im File

        i = 3
        'Eröffnen Textdatei
        hin = FreeFile()
        FileOpen(hin, strImpFile, OpenMode.Input)

        i = 4
        ' The progress bar runs up to the computed record count, and the loop below stops at that
        ' same count.
        frmLohnEx1.ProgressBar1.Maximum = intLen 'Maximalen Wert setzen
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True

        strMsg = "Geliefertes Import-Format:" & Chr(13) & Chr(10)

        'Treiben durch Zeilen
        'Initialisierung des Feldarrays
        Erase mdbRecord
        ' Erase followed by ReDim gives a fresh array for each import, with one slot per layout
        ' row counted above.
        ReDim mdbRecord(intFieldCount)

        intRecord = 0
        ' Each pass reads one record, fills mdbRecord field by field and then calls StdAdd.
        Do While Not (EOF(hin))

            i = 5

            ' Each record is read from its own computed offset, so every line must have exactly
            ' intLenRecord bytes. File positions start at 1, so with 100-byte lines record 0
            ' starts at byte 1 and record 3 at byte 301. A last record without its line end is
            ' read up to the end of the file.
            Seek(hin, intRecord * intLenRecord + 1)

            'Lesen eine Zeile
            strLine = InputString(hin, Math.Min(intLenRecord, FileLen(strImpFile) - intRecord * intLenRecord))

            'Treiben durch Datenfelder
            p = 0
            d = 1
            ' The layout is reopened for every record. Ordering by LfdNr fixes the order of the
            ' fields within the line, and d is the 1-based character position where the next field
            ' starts.
            strSQL = "SELECT * FROM tblJalleFenportStd WHERE VerRowSize=" & z & " ORDER BY LfdNr;"
            rdoStdTab.Open(strSQL, mdlLohnEx.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Do
                'Query Typenfeld, Länge und Schlüssel
                retVal = rdoStdTab.Fields("Type").Value
                ' An empty Type stops the import with its message.
                If retVal & "" = "" Then
                    i = 8
                    GoTo ErrHandler
                End If
                strTyp = retVal
                Select Case strTyp
                    Case "N"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenData = LEN_DOUBLE_WEBOPTI
                            Case FORMAT_LINUX
                                intLenData = LEN_DOUBLE_LINUX
                            Case FORMAT_WINDOWS
                                intLenData = LEN_DOUBLE_WINDOWS
                        End Select
                    Case "B"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenData = LEN_BIT_WEBOPTI
                            Case FORMAT_LINUX
                                intLenData = LEN_BIT_LINUX
                            Case FORMAT_WINDOWS
                                intLenData = LEN_BIT_WINDOWS
                        End Select
                    Case "D"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenData = LEN_DATE_WEBOPTI
                            Case FORMAT_LINUX
                                intLenData = LEN_DATE_LINUX
                            Case FORMAT_WINDOWS
                                intLenData = LEN_DATE_WINDOWS
                        End Select
                    Case "Y"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenData = LEN_BYTE_WEBOPTI
                            Case FORMAT_LINUX
                                intLenData = LEN_BYTE_LINUX
                            Case FORMAT_WINDOWS
                                intLenData = LEN_BYTE_WINDOWS
                        End Select
                    Case "I"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenData = LEN_INTEGER_WEBOPTI
                            Case FORMAT_LINUX
                                intLenData = LEN_INTEGER_LINUX
                            Case FORMAT_WINDOWS
                                intLenData = LEN_INTEGER_WINDOWS
                        End Select
                    Case "S"
                        Select Case intFormat
                            Case FORMAT_WEBOPTI
                                intLenData = LEN_SMALLINT_WEBOPTI
                            Case FORMAT_LINUX
                                intLenData = LEN_SMALLINT_LINUX
                            Case FORMAT_WINDOWS
                                intLenData = LEN_SMALLINT_WINDOWS
                        End Select
                    Case Else
                        intLenData = rdoStdTab.Fields("Len").Value
                End Select

                'Query Contd
                retVal = rdoStdTab.Fields("Contd").Value
                If retVal & "" = "" Then
                    i = 7
                    GoTo ErrHandler
                End If
                strContd = retVal

                ' Mid takes intLenData characters starting at d, and Trim removes the padding.
                ' With widths 8 and 10, the first field is characters 1 to 8 and the second is 9
                ' to 18. A start beyond the line's end yields an empty string.
                i = 9
                'Daten
                'Check auf Text
                strData = Trim(Mid(strLine, d, intLenData))

                'Ausgabe Format
                If intRecord = 0 Then
                    ' Only the first record's Dokument1 and Dokument2 fields are collected, and
                    ' they are reported as the database version and build of the delivered format.
                    Select Case strContd
                        Case "Dokument1"
                            strMsg = strMsg & "webOpti.PM Datenbankversion: " & strData & Chr(13) & Chr(10)
                        Case "Dokument2"
                            strMsg = strMsg & "webOpti.PM Build: " & strData & Chr(13) & Chr(10)
                    End Select
                End If


                'eintragen in tblPTemp
                mdbRecord(p).strFeld = strContd
                ' Slot p receives the field name from Contd, the trimmed text and the type letter.
                ' Slots beyond the current layout's field count keep their earlier contents.
                mdbRecord(p).varWert = strData
                mdbRecord(p).strTyp = strTyp

                ' Moving d by the field width puts it at the first character of the next field.
                d = d + intLenData
                p = p + 1

                rdoStdTab.MoveNext()
                If rdoStdTab.EOF Then Exit Do
            Loop
            rdoStdTab.Close()

            ' The format summary is appended to the log once, after the first record has been
            ' split.
            If intRecord = 0 Then
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & strMsg & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                System.Windows.Forms.Application.DoEvents()
            End If

            ' The first field in LfdNr order is shown as the personnel number.
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Personalnummer: " & mdbRecord(0).varWert & "..."

            'Hinzufügen in Stammdatentabelle
            i = 10
            ' A nonzero result from StdAdd becomes the error step. The codes 1000 to 1005 have
            ' their own messages in ErrHandler.
            retVal = mdlLohnEx.StdAdd()
            If retVal <> 0 Then
                i = retVal
                GoTo ErrHandler
            End If

            intRecord = intRecord + 1

            frmLohnEx1.ProgressBar1.Value = intRecord
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK" & Chr(13) & Chr(10)
            System.Windows.Forms.Application.DoEvents()

            ' Stops after the computed number of records even if the file still has bytes left, so
            ' trailing data shorter than a record is not read.
            If intRecord >= intLen Then Exit Do
        Loop

        FileClose(hin)

        ' Refreshes the master data counters on the form from the table that was just filled.
        frmLohnEx1.ctlDatensätzeStd.Text = mdlLohnEx.StdCount
        frmLohnEx1.ctlStdFil.Text = mdlLohnEx.StdFil
        frmLohnEx1.ctlStdInJahr.Text = mdlLohnEx.StdJahr
        frmLohnEx1.ctlStdInMonat.Text = mdlLohnEx.StdMonat

        frmLohnEx1.ProgressBar1.Visible = False
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & Chr(13) & Chr(10) & intRecord & " Datensätze erfolgreich importiert."

        'Flags
        frmLohnEx1.ctlVerarbOK.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' After a successful import, the processing check box is cleared and the master data check
        ' box is set. No failure path changes either of them.
        frmLohnEx1.ctlStdBasisOK.CheckState = System.Windows.Forms.CheckState.Checked

        mdlLohnEx.ConClose()

        fktStdImpProc = 0

        Exit Function
ErrHandler:
        ' Closes the input file number and the connection before the message box appears,
        ' whichever step failed.
        FileClose(hin)
        mdlLohnEx.ConClose()

        ' Codes 1 to 9 are steps set in this function, 1000 to 1005 come from StdAdd, and any
        ' other value shows the runtime error's description.
        Select Case i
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
                strMsg = "Fehler beim Lesen der INP-Datei an Position " & d & "."
            Case 1000
                strMsg = "Fehler beim Öffnen des Recordsets 'SELECT * FROM tblPTemp;'."
            Case 1001
                strMsg = "Fehler beim Hinzufügen einer Zeile in tblPTemp."
            Case 1002
                strMsg = "Fehler beim Eintragen eines Datenwertes vom Typ 'D'."
            Case 1003
                strMsg = "Fehler beim Eintragen eines Datenwertes vom Typ 'T' oder 'I'." & Chr(13) & "Line:" & Chr(13) & strLine
            Case 1004
                strMsg = "Fehler beim Speichern einer Zeile in tblPTemp."
            Case 1005
                strMsg = "Fehler beim Schliessen des Recordsets 'SELECT * FROM tblPTemp;'."
            Case Else
                strMsg = "Unbekannter Fehler (" & Err.Description & ")."
        End Select

        retVal = MsgBox(strMsg & Chr(13) & "Fehler-ID=" & i, MsgBoxStyle.Exclamation, strVersion)
        ' Every error path ends here and returns an empty string, unlike the 0 returned on success
        ' and on cancel.
        fktStdImpProc = ""
        Exit Function

    End Function

    ' Ergebnisse von AutoUpdate
    Public Enum AutoUpdateResult
        ''' <summary>
        ''' Results returned by AutoUpdate and tested in fktInit: nothing to install, an update has
        ''' been started, or no connection was available to check.
        ''' </summary>
        NoUpdate = 0
        UpdateStarted = 1
        NoRemote = 2
    End Enum

    Function fktStatus()

        ' Copies the row counts and the Fil, year and month values of the master, hours, VWL, SAbr
        ' and LA tables to the form. It returns an empty string when the connection fails and 0
        ' otherwise.
        Dim retval As Integer
        Dim mdlLohnEx As New PayrollDatabase

        retval = mdlLohnEx.ConInit(strMDBFile, "YOUR_DATABASE_PASSWORD")

        If retval > 0 Then
            fktStatus = ""
            Exit Function
        End If

        ' Each value is read through its own PayrollDatabase property while the connection from
        ' ConInit is open.
        frmLohnEx1.ctlDatensätze.Text = mdlLohnEx.StammCount
        frmLohnEx1.ctlFil.Text = mdlLohnEx.StammFil
        frmLohnEx1.ctlDatensätzeLA.Text = mdlLohnEx.LACount
        frmLohnEx1.ctlDatensätzeStd.Text = mdlLohnEx.StdCount
        frmLohnEx1.ctlStdFil.Text = mdlLohnEx.StdFil
        frmLohnEx1.ctlStdInJahr.Text = mdlLohnEx.StdJahr
        frmLohnEx1.ctlStdInMonat.Text = mdlLohnEx.StdMonat
        frmLohnEx1.ctlDatensätzeVWL.Text = mdlLohnEx.VWLCount
        frmLohnEx1.ctlVWLFil.Text = mdlLohnEx.VWLFil
        frmLohnEx1.ctlDatensätzeSAbr.Text = mdlLohnEx.SAbrCount
        frmLohnEx1.ctlSAbrFil.Text = mdlLohnEx.SAbrFil
        frmLohnEx1.ctlSAbrJahr.Text = mdlLohnEx.SAbrJahr
        frmLohnEx1.ctlSAbrMonat.Text = mdlLohnEx.SAbrMonat

        mdlLohnEx.ConClose()
        fktStatus = 0

    End Function

    ''' <summary>
    ''' Returns True only when the database file exists next to the executable; the form fields are
    ''' filled from the registry only in that case.
    ''' </summary>
    Function fktInit() As Boolean

        Dim strHelp As String
        Dim regPMKey As RegistryKey
        Dim retVal As Object
        Dim k As String
        Dim lngAutoUpdateResult As Integer

        Dim Assy As AssemblyName = System.Reflection.Assembly.GetExecutingAssembly.GetName
        Dim AssyVer As Version = Assy.Version
        strVersion = "webOpti.PM LohnEx Version " & AssyVer.Major.ToString & "." & AssyVer.Minor.ToString & "." & AssyVer.Build.ToString & "." & AssyVer.Revision.ToString
        strHelp = ""
        ' The database is always expected in the application's own directory.
        strMDBFile = My.Application.Info.DirectoryPath & "\JalleFenport.mdb"

        ' The update check receives the command line. If it reports a started update, the program
        ' ends at once with End, and when no remote connection exists the user chooses whether to
        ' continue.
        lngAutoUpdateResult = AutoUpdate(Command, False)
        Select Case lngAutoUpdateResult
            Case AutoUpdateResult.NoUpdate 'Keine Updates vorhanden
                'Nichts machen
            Case AutoUpdateResult.UpdateStarted 'Update steht bereit
                End 'Das Programm wird beendet
            Case AutoUpdateResult.NoRemote
                retVal = MsgBox("Es besteht keine Internetverbindung." & vbCr & "Soll das Programm ohne die Überprüfung auf bereitstehende Updates ausgeführt werden?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, strVersion)
                If retVal = MsgBoxResult.No Then
                    End
                End If
        End Select

        ' The last year, month and output format are restored only when the database file is
        ' present.
        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(strMDBFile) Then
            ' The key is opened read-only. If it is missing, all three fields are set to empty
            ' strings.
            regPMKey = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", False)
            If regPMKey Is Nothing Then
                strHelp = ""
            Else
                strHelp = regPMKey.GetValue("LastYear")
            End If
            frmLohnEx1.ctlJahr.Text = strHelp
            If regPMKey Is Nothing Then
                strHelp = ""
            Else
                strHelp = regPMKey.GetValue("LastMonth")
            End If
            frmLohnEx1.ctlMonat.Text = strHelp
            If regPMKey Is Nothing Then
                strHelp = ""
            Else
                strHelp = regPMKey.GetValue("LastInterface")
                ' The key is closed after the third and last value has been read.
                regPMKey.Close()
            End If
            frmLohnEx1.ctlOutputFormat.Text = strHelp
            fktInit = True
        Else
            ' A missing database stops startup with a message, and the caller receives False.
            k = "Die Datei " & strMDBFile & " existiert nicht." & Chr(13) & "Bitte bearbeiten Sie die INI-Datei!"
            retVal = MsgBox(k, MsgBoxStyle.Critical, strVersion)
            fktInit = False
        End If

    End Function

End Class
