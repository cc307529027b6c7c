' Reads a fixed-width import file into the savings-plan tables, using the layout rows in
' tblJalleFenportVWL. The function first empties the tables and measures the first line in bytes.
' It then picks the layout rows whose VerRowSize equals that length and checks that their widths
' for the selected platform format, plus the line terminator, add up to it. Each line is cut into
' fields, stored in the shared mdbRecord array and handed to db.VWLAdd, while the form's message
' box and progress bar show progress. One error label closes the file and connection and reports
' the failure, and a nonzero VWLAdd result is sent there too.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class PayrollExporter
	
	''' <summary>
	''' Imports every fixed-width line of the file into the savings-plan tables. Returns "" if the
	''' database cannot be opened, no layout fits the line length or an error has been shown, and
	''' 0 otherwise.
	''' </summary>
	Function fktVWLImpProc(ByVal strImpFile As String) As Object
		
		Dim db As PayrollDatabase
		Dim rs As New ADODB.Recordset
		
		Dim strSQL As String
		Dim strTyp As String
		Dim strFeld As String
		
		' Upper bound for ReDim of mdbRecord: the number of rows in the whole layout table minus
		' one.
		Dim BreiteAnzahl As Short
		Dim BreiteTyp As Short
		Dim BreiteNum As Short
		' Step code read by the error handler; a nonzero VWLAdd result is also stored here.
		Dim intSchritt As Short
		
		Dim Zaehler As Short
		Dim intFeldPos As Short
		
		Dim intAnzahlSätze As Integer
		
		' Byte length of the first line including its terminator; also the VerRowSize key for
		' every layout query below.
		Dim intPos As Integer
		Dim intRowSize As Integer
		Dim intZeichenCodeSatz As Byte
		
		Dim intZeilenzaehler As Integer
		Dim strEJMZeile As String
		Dim varWert As Object
		Dim varTestWert As Object
		
		Dim varQuit As Object
		Dim strMeldung As String
		Dim intImpFile As Integer
		
		Dim strReturnValue As Object
		
		Dim strFormatInfo As String
		
		On Error GoTo ImpError
		'
		'Open database
		intSchritt = 1
		db = New PayrollDatabase
		' A positive ConInit result means the connection failed, so the function returns "" before
		' anything is cleared.
		If db.ConInit(strMDBFile, "DB_PASSWORD_PLACEHOLDER") > 0 Then
			fktVWLImpProc = ""
			Exit Function
		End If
		'
		'Empty all tblJalleFenportXXX
		intSchritt = 2
		' This runs before the file is checked, so a file later rejected for its line length still
		' leaves the tables empty.
		db.VWLClear()
		'
		'Aktualisieren der Statuszeilen
		frmLohnEx1.ctlDatensätzeVWL.Text = ""
		frmLohnEx1.ctlVWLFil.Text = ""
		frmLohnEx1.ctlMsg.Text = "Verbindung zu Datenbank " & strMDBFile & " hergestellt..." & Chr(13)
		'
		'Zähle die Anzahl Felder
		BreiteAnzahl = 0
		strSQL = "SELECT * FROM tblJalleFenportVWL;"
		rs.Open(strSQL, db.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
		' The count is raised before each MoveNext, so N rows leave BreiteAnzahl at N, and the
		' subtraction below makes it N - 1, which gives mdbRecord N slots. If the table is empty,
		' MoveNext fails at EOF and the error handler runs under step 2.
		Do 
			BreiteAnzahl = BreiteAnzahl + 1
			rs.MoveNext()
		Loop Until rs.EOF
		rs.Close()
		BreiteAnzahl = BreiteAnzahl - 1
		'
		'Zählen der Typ-Breite
		If frmLohnEx1.ctlFormatWebOpti.Checked Then BreiteTyp = FORMAT_WEBOPTI 'webOpti.PM
		' The checks run in order, so if several boxes are checked the last one, Unix, wins.
		If frmLohnEx1.ctlFomatWindows.Checked Then BreiteTyp = FORMAT_WINDOWS
		If frmLohnEx1.ctlFormatUnix.Checked Then BreiteTyp = FORMAT_LINUX
		'
		'Oeffnen der IMP-Datei
		intSchritt = 3
		intImpFile = FreeFile
		
		' Binary mode reads one byte per FileGet. intPos starts at 1 and moves on for each byte
		' other than LF, so for "AB" CR LF the bytes A, B and CR bring it to 4, the full line
		' length. A file with no LF gives its length plus one.
		FileOpen(intImpFile, strImpFile, OpenMode.Binary)
		'
		'
		'Zählen der ersten Satzlänge
		'
		intPos = 1
		Do Until EOF(intImpFile)
			FileGet(intImpFile, intZeichenCodeSatz)
			If intZeichenCodeSatz = 10 Then
				Exit Do
				
			End If
			intPos = intPos + 1
		Loop 
		FileClose(intImpFile)
		'
		intSchritt = 2
		' intSchritt is set back to 2 here, so errors in the layout queries below are reported
		' with the step 2 message.
		Zaehler = 0
		intRowSize = 0
		'
		strSQL = "SELECT * FROM tblJalleFenportVWL WHERE VerRowSize=" & CStr(intPos) & ";"
		rs.Open(strSQL, db.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
		' No layout for this length: the OK/Cancel answer is not checked, and the function returns
		' "" either way after closing the recordset and connection.
		If rs.EOF Then
			strReturnValue = MsgBox("Die Zeilenlänge " & CStr(intPos) & " ist nicht kompatibel zu diesem Dateiformat!", MsgBoxStyle.Critical + MsgBoxStyle.OKCancel, strVersion)
			rs.Close()
			db.ConClose()
			fktVWLImpProc = ""
			Exit Function
		End If
		'
		Do 
			' Sums the widths of all layout fields for this length. Typed fields take their width
			' from the constants of the selected format; any other type uses the row's Len column.
			strTyp = rs.Fields("Type").Value
			Select Case strTyp
				Case "N" 'numerisch
					Select Case BreiteTyp
						Case FORMAT_WEBOPTI
							BreiteNum = LEN_DOUBLE_WEBOPTI
						Case FORMAT_LINUX
							BreiteNum = LEN_DOUBLE_LINUX
						Case FORMAT_WINDOWS
							BreiteNum = LEN_DOUBLE_WINDOWS
					End Select
				Case "B" 'Boolean
					Select Case BreiteTyp
						Case FORMAT_WEBOPTI
							BreiteNum = LEN_BIT_WEBOPTI
						Case FORMAT_LINUX
							BreiteNum = LEN_BIT_LINUX
						Case FORMAT_WINDOWS
							BreiteNum = LEN_BIT_WINDOWS
					End Select
				Case "D" 'Datum
					Select Case BreiteTyp
						Case FORMAT_WEBOPTI
							BreiteNum = LEN_DATE_WEBOPTI
						Case FORMAT_LINUX
							BreiteNum = LEN_DATE_LINUX
						Case FORMAT_WINDOWS
							BreiteNum = LEN_DATE_WINDOWS
					End Select
				Case "Y" 'Jahr
					Select Case BreiteTyp
						Case FORMAT_WEBOPTI
							BreiteNum = LEN_BYTE_WEBOPTI
						Case FORMAT_LINUX
							BreiteNum = LEN_BYTE_LINUX
						Case FORMAT_WINDOWS
							BreiteNum = LEN_BYTE_WINDOWS
					End Select
				Case "I" 'Zeit
					Select Case BreiteTyp
						Case FORMAT_WEBOPTI
							BreiteNum = LEN_INTEGER_WEBOPTI
						Case FORMAT_LINUX
							BreiteNum = LEN_INTEGER_LINUX
						Case FORMAT_WINDOWS
							BreiteNum = LEN_INTEGER_WINDOWS
					End Select
				Case "S" 'Schlüssel
					Select Case BreiteTyp
						Case FORMAT_WEBOPTI
							BreiteNum = LEN_SMALLINT_WEBOPTI
						Case FORMAT_LINUX
							BreiteNum = LEN_SMALLINT_LINUX
						Case FORMAT_WINDOWS
							BreiteNum = LEN_SMALLINT_WINDOWS
					End Select
				Case Else
					BreiteNum = CShort(rs.Fields("Len").Value)
			End Select
			intRowSize = intRowSize + BreiteNum
			Zaehler = Zaehler + 1
			rs.MoveNext()
		Loop Until rs.EOF
		rs.Close()
		'
		Select Case BreiteTyp 'Zeilenende berücksichtigen; wegen Zeilenende ( Chr(13)=1 )
			' Windows lines end in CR LF and the other two formats in one byte, which matches what
			' the first-line count in intPos includes.
			Case FORMAT_WEBOPTI 'webOpti.PM-Format
				intRowSize = intRowSize + 1
			Case FORMAT_LINUX 'Unix-Format
				intRowSize = intRowSize + 1
			Case FORMAT_WINDOWS 'Windows-Format
				intRowSize = intRowSize + 2
		End Select
		'
		If intPos <> intRowSize Then
			' A mismatch is only a warning. OK goes on with intRowSize as the record stride, and
			' Cancel returns 0 without importing.
			strMeldung = "ACHTUNG: Die erwartete Zeilenlänge (" & CStr(intRowSize) & ") stimmt nicht mit der tatsächlichen Zeilenlänge (" & CStr(intPos) & ") überein!" & Chr(13) & "BITTE ÜBERPRÜFEN SIE DAS DATEIFORMAT!"
			varQuit = MsgBox(strMeldung, MsgBoxStyle.Critical + MsgBoxStyle.OKCancel, strVersion)
			If varQuit = MsgBoxResult.Cancel Then
				db.ConClose()
				fktVWLImpProc = 0
				Exit Function
				
			End If
		End If
		'
		'Ermitteln der Anzahl Sätze in der IMP-Datei
		intAnzahlSätze = CInt(FileLen(strImpFile) / intRowSize)
		'
		'Öffnen der IMP-Datei
		intSchritt = 3
		intImpFile = FreeFile
		' The file is opened again in Input mode so InputString can read text; each line is
		' reached by Seek, not by reading in sequence.
		FileOpen(intImpFile, strImpFile, OpenMode.Input)
		'
		'Aktualisieren der Fortschrittsanzeige
		intSchritt = 4
		' intAnzahlSätze comes from CInt, which rounds. Ten 100-byte lines whose last lacks CR LF
		' give 998 / 100 = 9.98, rounded to 10, so the unterminated last line is still counted.
		frmLohnEx1.ProgressBar1.Maximum = intAnzahlSätze
		frmLohnEx1.ProgressBar1.Value = 0
		frmLohnEx1.ProgressBar1.Visible = True
		strFormatInfo = "Geliefertes Import-Format:" & VB.Chr(13) & VB.Chr(10)
		' Sized once for the whole layout table; each line overwrites slots from 0 upward.
		ReDim mdbRecord(BreiteAnzahl)
		intZeilenzaehler = 0
		Do Until EOF(intImpFile)
			intSchritt = 5
			' Seek positions are 1-based, so line k (counting from 0) starts at k * intRowSize +
			' 1; with a stride of 100 the third line starts at 201. For a 998-byte file the tenth
			' line reads the smaller value, 998 - 900 = 98 bytes.
			Seek(intImpFile, intZeilenzaehler * intRowSize + 1)
			'Die letzte Zeile ohne Zeilenende bis zum Dateiende lesen
			strEJMZeile = InputString(intImpFile, Math.Min(intRowSize, FileLen(strImpFile) - intZeilenzaehler * intRowSize))
			'
			'Satz-Die Merkmale einlesen
			Zaehler = 0
			intFeldPos = 1
			'
			strSQL = "SELECT * FROM tblJalleFenportVWL WHERE VerRowSize=" & CStr(intPos) & " ORDER BY LfdNr;"
			' The layout is queried again for each line, ordered by LfdNr, which sets the
			' left-to-right order of the fields; it uses the same VerRowSize key as the width
			' check.
			rs.Open(strSQL, db.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
			Do 
				' Type is joined with "" before the test, so a Null column counts as empty instead
				' of failing in CStr; an empty type jumps to the handler with step 8.
				varTestWert = rs.Fields("Type").Value
				' strTyp = "" ist fehlerhaft!
				If CStr(varTestWert & "") = "" Then
					intSchritt = 8
					GoTo ImpError
				End If
				strTyp = CStr(varTestWert)
				'
				Select Case strTyp
					Case "N" 'numerisch
						Select Case BreiteTyp
							Case FORMAT_WEBOPTI
								BreiteNum = LEN_DOUBLE_WEBOPTI
							Case FORMAT_LINUX
								BreiteNum = LEN_DOUBLE_LINUX
							Case FORMAT_WINDOWS
								BreiteNum = LEN_DOUBLE_WINDOWS
						End Select
					Case "B" 'Boolean
						Select Case BreiteTyp
							Case FORMAT_WEBOPTI
								BreiteNum = LEN_BIT_WEBOPTI
							Case FORMAT_LINUX
								BreiteNum = LEN_BIT_LINUX
							Case FORMAT_WINDOWS
								BreiteNum = LEN_BIT_WINDOWS
						End Select
					Case "D" 'Datum
						Select Case BreiteTyp
							Case FORMAT_WEBOPTI
								BreiteNum = LEN_DATE_WEBOPTI
							Case FORMAT_LINUX
								BreiteNum = LEN_DATE_LINUX
							Case FORMAT_WINDOWS
								BreiteNum = LEN_DATE_WINDOWS
						End Select
					Case "Y" 'Jahr
						Select Case BreiteTyp
							Case FORMAT_WEBOPTI
								BreiteNum = LEN_BYTE_WEBOPTI
							Case FORMAT_LINUX
								BreiteNum = LEN_BYTE_LINUX
							Case FORMAT_WINDOWS
								BreiteNum = LEN_BYTE_WINDOWS
						End Select
					Case "I" 'Zeit
						Select Case BreiteTyp
							Case FORMAT_WEBOPTI
								BreiteNum = LEN_INTEGER_WEBOPTI
							Case FORMAT_LINUX
								BreiteNum = LEN_INTEGER_LINUX
							Case FORMAT_WINDOWS
								BreiteNum = LEN_INTEGER_WINDOWS
						End Select
					Case "S" 'Schlüssel
						Select Case BreiteTyp
							Case FORMAT_WEBOPTI
								BreiteNum = LEN_SMALLINT_WEBOPTI
							Case FORMAT_LINUX
								BreiteNum = LEN_SMALLINT_LINUX
							Case FORMAT_WINDOWS
								BreiteNum = LEN_SMALLINT_WINDOWS
						End Select
					Case Else
						BreiteNum = CShort(rs.Fields("Len").Value)
				End Select
				'
				varTestWert = rs.Fields("Contd").Value
				' strFeld = "" ist fehlerhaft!
				If CStr(varTestWert & "") = "" Then
					intSchritt = 7
					GoTo ImpError
				End If
				strFeld = CStr(varTestWert)
				'
				intSchritt = 9
				' Mid is 1-based, and intFeldPos starts at 1 and grows by each width, so fields of
				' widths 8 and 4 are read from positions 1 and 9. On a short line Mid returns a
				' shorter or empty string rather than raising an error.
				varWert = Trim(Mid(strEJMZeile, intFeldPos, BreiteNum))
				If intZeilenzaehler = 0 Then 'In der ersten Zeile die Versionsnummer der Beraternet-Datenbank ausgeben!
					Select Case strFeld
						Case "Dokument1" 'Versionsnummer der Beraternet-Datenbank
							strFormatInfo = strFormatInfo & "webOpti.PM Datenbankversion: " & varWert & Chr(13) & Chr(10)
						Case "Dokument2" 'Build-Nummer der Beraternet-Datenbank
							strFormatInfo = strFormatInfo & "webOpti.PM Build: " & varWert & Chr(13) & Chr(10)
					End Select
				End If
				'
				mdbRecord(Zaehler).strFeld = strFeld
				' Slots are filled in LfdNr order, so slot 0 holds the first field, which the
				' message below shows after "Personalnummer".
				mdbRecord(Zaehler).varWert = varWert
				mdbRecord(Zaehler).strTyp = strTyp
				intFeldPos = intFeldPos + BreiteNum
				Zaehler = Zaehler + 1
				rs.MoveNext()
			Loop Until rs.EOF
			rs.Close()
			' The format info gathered from the first line is shown once, after all of that line's
			' fields are read.
			If intZeilenzaehler = 0 Then
				frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & strFormatInfo & Chr(13) & Chr(10) & Chr(13) & Chr(10)
				System.Windows.Forms.Application.DoEvents()
			End If
			'
			'Anzeigen der Fortschrittsanzeige
			frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Personalnummer: " & mdbRecord(0).varWert & "..."
			'
			'Einlesen eines Datensatzes war erfolgreich
			'
			'Übertragen der Lohndaten
			intSchritt = 10
			' VWLAdd takes no arguments and is called only after mdbRecord holds the whole line. A
			' nonzero result becomes the step code, so codes 1000 to 1005 get their own messages
			' and any other code falls to the default case.
			varQuit = db.VWLAdd
			If varQuit <> 0 Then
				intSchritt = CShort(varQuit)
				GoTo ImpError
			Else
				intZeilenzaehler = intZeilenzaehler + 1
				frmLohnEx1.ProgressBar1.Value = intZeilenzaehler
				'Aktualisieren der Statuszeilen
				frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK" & Chr(13) & Chr(10)
				System.Windows.Forms.Application.DoEvents()
				' The line count ends the loop even before EOF, so bytes past the last counted
				' line are never read.
				If intZeilenzaehler >= intAnzahlSätze Then Exit Do
			End If
		Loop 
		'
		' Schließen der INP- Datei
		FileClose(intImpFile)
		'
		'Update VWL-Anzeige
		frmLohnEx1.ctlDatensätzeVWL.Text = db.VWLCount
		frmLohnEx1.ctlVWLFil.Text = db.VWLFil
		'Progressbalken ausblenden
		frmLohnEx1.ProgressBar1.Visible = False
		'Ende der Export-Aktionen melden
		frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & intZeilenzaehler & " Datensätze erfolgreich importiert."
		' Import erfolgreich
		frmLohnEx1.ctlVWLOK.CheckState = System.Windows.Forms.CheckState.Checked
		'
		'Datenbank schließen
		db.ConClose()
		' Success returns 0, the same value as Cancel at the length warning; the error paths
		' return "".
		fktVWLImpProc = 0
		Exit Function
		
' Reached on any runtime error, and by explicit jumps for an empty Type or Contd column and for a
' nonzero VWLAdd result.
ImpError: 
		FileClose(intImpFile)
		db.ConClose()
		' intSchritt holds the last step reached, so any runtime error is reported under that
		' step's message.
		Select Case intSchritt
			Case 1
				strMeldung = "Die MDB-Datei " & strMDBFile & " kann nicht geöffnet werden."
			Case 2
				strMeldung = "Die Stammdatentabelle kann nicht geleert werden."
			Case 3
				strMeldung = "Die INP-Datei " & strImpFile & " kann nicht geöffnet werden."
			Case 4
				strMeldung = "Die INI-Datei " & My.Application.Info.DirectoryPath & "\" & "tblJalleFenportStamm kann nicht gelesen werden."
			Case 5
				strMeldung = "Fehler beim Einlesen einer Zeile."
			Case 6
				strMeldung = "Unerwartetes Ende der INI-Datei. Eintrag 'Len' nicht gefunden."
			Case 7
				strMeldung = "Unerwartetes Ende der INI-Datei. Eintrag 'Contd' nicht gefunden."
			Case 8
				strMeldung = "Unerwartetes Ende der INI-Datei. Eintrag 'Type' nicht gefunden."
			Case 9
				strMeldung = "Fehler beim Lesen der INP-Datei an Position " & CStr(intFeldPos) & "."
			Case 1000
				strMeldung = "Fehler beim Öffnen des Recordsets 'SELECT * FROM tblPTemp;'."
			Case 1001
				strMeldung = "Fehler beim Hinzufügen einer Zeile in tblPTemp."
			Case 1002
				strMeldung = "Fehler beim Eintragen eines Datenwertes vom Typ 'D'."
			Case 1003
				strMeldung = "Fehler beim Eintragen eines Datenwertes vom Typ 'T' oder 'I'."
			Case 1004
				strMeldung = "Fehler beim Speichern einer Zeile in tblPTemp."
			Case 1005
				strMeldung = "Fehler beim Schliessen des Recordsets 'SELECT * FROM tblPTemp;'."
			' Step 10, the VWLAdd call, has no case of its own, so a runtime error there is
			' reported with Err.Description.
			Case Else
				strMeldung = "Unbekannter Fehler ( " & Err.Description & ")."
		End Select
		'
		varTestWert = MsgBox(strMeldung & Chr(13) & "Fehler-ID=" & CStr(intSchritt), MsgBoxStyle.Exclamation, strVersion)
		'
		fktVWLImpProc = ""
		
	End Function
End Class
