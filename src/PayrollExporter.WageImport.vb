' Imports fixed-width wage-type lines from a text file into the MDB database, one record per line.
' The field layout comes from table tblJalleFenportLohn: the rows whose VerRowSize equals the
' measured length of the first line give each field's name (Contd) and type, in LfdNr order. Each
' type gets a width that depends on the line-end format chosen on frmLohnEx1. Each line is split
' into the shared LohnExHelpers.mdbRecord array and passed on through objMDB.LohnAdd. The stage
' variable ID decides which message the common error handler shows and which value the function
' returns.
Imports ADODB

Partial Friend Class PayrollExporter
	
	'Import of PM Lohnarten
	Function fktLohnImpProc(ByVal strImpFile As String) As Object
		
		'Funktion ....: fktLohnImpProc
		'Beschreibung : Import von Lohnarten
		'Parameter ...: Name der Input-Datei
		'Return-Wert .: Fehler-ID
		
		Dim rc As Object
		Dim ID As Short
		Dim byte1 As Byte
		Dim intMaxLoh As Short
		Dim strTemp As String
		Dim strTyp As String
		Dim strFeld As String
		Dim sngLen As Short
		Dim lngAnz As Integer
		Dim intFileFormat As Short
		Dim intStelle As Short
		Dim lngRecLen As Integer
		Dim r As Short
		Dim lngLohnLen As Integer
		Dim intAnzBuch As Integer
		Dim intFileNr As Integer
		Dim strSQL As String
		Dim v As Object
		Dim rst As New ADODB.Recordset
		Dim objMDB As New PayrollDatabase
		Dim strFormatInfo As String
		
		' Any runtime error jumps to ErrHandler, which turns the current ID into a message, so
		' each ID assignment marks the stage that the following statements belong to.
		On Error GoTo ErrHandler
		
		'Verbindung zur MDB-Datei herstellen
		ID = 1
		' A result above zero from ConInit ends the import before anything is cleared, and an
		' empty string is returned.
		If objMDB.ConInit(LohnExHelpers.strMDBFile, "<mdb-password>") > 0 Then
			fktLohnImpProc = ""
			Exit Function
		End If
		
		ID = 2
		' Existing wage data is cleared before reading, so the database holds only the lines of
		' this file once the import finishes.
		objMDB.LohnClear()
		frmLohnEx1.ctlDatensätze.Text = ""
		frmLohnEx1.ctlFil.Text = ""
		frmLohnEx1.ctlMsg.Text = "Verbindung zu Datenbank " & LohnExHelpers.strMDBFile & " hergestellt..." & Chr(13)
		
		'Maximale Anzahl Loh'nen festellen
		intMaxLoh = 0
		strSQL = "SELECT * FROM tblJalleFenportLohn;"
		rst.Open(strSQL, objMDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
		With rst
			Do
				intMaxLoh = intMaxLoh + 1
				Call .MoveNext()
			Loop While Not .EOF
			.Close()
		End With
		intMaxLoh = intMaxLoh - 1
		
		'Format des Import-files
		If frmLohnEx1.ctlFormatWebOpti.Checked = True Then intFileFormat = FORMAT_WEBOPTI
		' If more than one option is checked, the later check wins, so Unix overrides Windows and
		' Windows overrides webOpti.
		If frmLohnEx1.ctlFomatWindows.Checked = True Then intFileFormat = FORMAT_WINDOWS
		If frmLohnEx1.ctlFormatUnix.Checked = True Then intFileFormat = FORMAT_LINUX
		
		'Zeilenlänge der Input-Datei bestimmen
		ID = 3
		intFileNr = FreeFile()
		FileOpen(intFileNr, strImpFile, OpenMode.Binary)
		lngRecLen = 1
		' Counts the bytes of the first line, including its terminator: for "ABC" followed by CR
		' LF, the count starts at 1 and reaches 5 when CR is read, and the loop stops at LF,
		' giving 5.
		Do While Not EOF(intFileNr)
			FileGet(intFileNr, byte1)
			If byte1 = 10 Then Exit Do
			lngRecLen = lngRecLen + 1
		Loop 
		FileClose(intFileNr)
		
		'Öffnet die Tabelle tblJalleFenportLohn und sucht den gefundenen Eintrag
		ID = 2
		lngLohnLen = 0
		intStelle = 0
		' The measured line length selects the layout, so files of different lengths map to
		' different sets of layout rows.
		strSQL = "SELECT * FROM tblJalleFenportLohn WHERE VerRowSize=" & lngRecLen & ";"
		rst.Open(strSQL, objMDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
		If rst.EOF = True Then
			rc = MsgBox("Die Zeilenlänge " & lngRecLen & " ist nicht kompatibel zu diesem Dateiformat!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, LohnExHelpers.strVersion)
			rst.Close()
			objMDB.ConClose()
			fktLohnImpProc = ""
			Exit Function
		End If
		
		Do
			strTyp = rst.Fields("Type").Value
			' The six letter codes take fixed widths from constants that depend on the line-end
			' format; any other type takes its width from the row's Len column.
			Select Case strTyp
				Case "N"
					Select Case intFileFormat
						Case FORMAT_WEBOPTI
							sngLen = LEN_DOUBLE_WEBOPTI
						Case FORMAT_LINUX
							sngLen = LEN_DOUBLE_LINUX
						Case FORMAT_WINDOWS
							sngLen = LEN_DOUBLE_WINDOWS
					End Select
				Case "B"
					Select Case intFileFormat
						Case FORMAT_WEBOPTI
							sngLen = LEN_BIT_WEBOPTI
						Case FORMAT_LINUX
							sngLen = LEN_BIT_LINUX
						Case FORMAT_WINDOWS
							sngLen = LEN_BIT_WINDOWS
					End Select
				Case "D"
					Select Case intFileFormat
						Case FORMAT_WEBOPTI
							sngLen = LEN_DATE_WEBOPTI
						Case FORMAT_LINUX
							sngLen = LEN_DATE_LINUX
						Case FORMAT_WINDOWS
							sngLen = LEN_DATE_WINDOWS
					End Select
				Case "Y"
					Select Case intFileFormat
						Case FORMAT_WEBOPTI
							sngLen = LEN_BYTE_WEBOPTI
						Case FORMAT_LINUX
							sngLen = LEN_BYTE_LINUX
						Case FORMAT_WINDOWS
							sngLen = LEN_BYTE_WINDOWS
					End Select
				Case "I"
					Select Case intFileFormat
						Case FORMAT_WEBOPTI
							sngLen = LEN_INTEGER_WEBOPTI
						Case FORMAT_LINUX
							sngLen = LEN_INTEGER_LINUX
						Case FORMAT_WINDOWS
							sngLen = LEN_INTEGER_WINDOWS
					End Select
				Case "S"
					Select Case intFileFormat
						Case FORMAT_WEBOPTI
							sngLen = LEN_SMALLINT_WEBOPTI
						Case FORMAT_LINUX
							sngLen = LEN_SMALLINT_LINUX
						Case FORMAT_WINDOWS
							sngLen = LEN_SMALLINT_WINDOWS
					End Select
				Case Else
					sngLen = rst.Fields("Len").Value
			End Select
			lngLohnLen = lngLohnLen + sngLen
			intStelle = intStelle + 1
			
			Call rst.MoveNext()
		Loop While Not rst.EOF
		rst.Close()
		' Adds the terminator bytes to the summed field widths: with fields totalling 99, Windows
		' expects 101 and the other two formats expect 100.
		Select Case intFileFormat
			Case FORMAT_WEBOPTI
				lngLohnLen = lngLohnLen + 1 'Eine Spalte für CR.
			Case FORMAT_LINUX
				lngLohnLen = lngLohnLen + 1 'Eine Spalte für LF.
			Case FORMAT_WINDOWS
				lngLohnLen = lngLohnLen + 2 'Zwei Spalten für CRLF.
		End Select
		
		'Schaut nach, ob die Zeilenlänge mit der worklichen Zeilenlänge übereinstimmt
		If lngRecLen <> lngLohnLen Then
			rc = MsgBox("ACHTUNG: Die erwartete Zeilenlänge (" & lngLohnLen & ") stimmt nicht mit der tatsächlichen Zeilenlänge (" & lngRecLen & ") überein!" & Chr(13) & "BITTE ÜBERPRÜFEN SIE DAS DATEIFORMAT!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, LohnExHelpers.strVersion)
			' OK continues with the computed length lngLohnLen, even though it differs from the
			' measured one; Cancel closes the connection and returns 0 without importing.
			If rc = MsgBoxResult.Cancel Then
				objMDB.ConClose()
				fktLohnImpProc = 0
				Exit Function
			End If
		End If
		
		'Bestimmt die Anzahl Datenzeilen in der Datei
		intAnzBuch = FileLen(strImpFile) / lngLohnLen
		ID = 3 'Öffnet die Datei und hinzufügen von Zeilen
		intFileNr = FreeFile()
		FileOpen(intFileNr, strImpFile, OpenMode.Input)
		
		ID = 4 'Einlesen der neue Datei in die Access-Datenbank
		' intAnzBuch is the file length divided by the record length, rounded when assigned to an
		' Integer; for example, 1009 bytes over 101 gives 10, so a last line without its
		' terminator still counts.
		frmLohnEx1.ProgressBar1.Maximum = intAnzBuch
		frmLohnEx1.ProgressBar1.Value = 0
		frmLohnEx1.ProgressBar1.Visible = True
		strFormatInfo = "Geliefertes Import-Format:" & Chr(13) & Chr(10)
		
		Erase LohnExHelpers.mdbRecord
		ReDim LohnExHelpers.mdbRecord(intMaxLoh)
		lngAnz = 0 'Zählt wie viele Dateizeilen erfasst wurden
		'Geht durch alle Zeilen der der Text-Datei
		Do While Not EOF(intFileNr)
			ID = 5 'Liest einen Zeilen ein
			' Each record is read at its absolute 1-based byte position, so the line terminator is
			' skipped without being parsed. Example: with a record length of 101, the third record
			' (lngAnz = 2) starts at byte 203. A last line without its line end is read up to the
			' end of the file.
			Seek(intFileNr, lngAnz * lngLohnLen + 1) 'Go to record(row) number x
			strTemp = InputString(intFileNr, Math.Min(lngLohnLen, FileLen(strImpFile) - lngAnz * lngLohnLen))
			intStelle = 0
			r = 1
			' Opened again for every line and sorted by LfdNr, so the fields are taken from left
			' to right in the order their bytes appear; the first query only summed widths, so its
			' order did not matter.
			strSQL = "SELECT * FROM tblJalleFenportLohn WHERE VerRowSize=" & lngRecLen & " ORDER BY LfdNr;"
			rst.Open(strSQL, objMDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
			Do
				rc = rst.Fields("Type").Value
				' An empty Type stops the import with its message.
				If rc & "" = "" Then
					ID = 8
					GoTo ErrHandler
				End If
				strTyp = rc
				Select Case strTyp
					Case "N"
						Select Case intFileFormat
							Case FORMAT_WEBOPTI
								sngLen = LEN_DOUBLE_WEBOPTI
							Case FORMAT_LINUX
								sngLen = LEN_DOUBLE_LINUX
							Case FORMAT_WINDOWS
								sngLen = LEN_DOUBLE_WINDOWS
						End Select
					Case "B"
						Select Case intFileFormat
							Case FORMAT_WEBOPTI
								sngLen = LEN_BIT_WEBOPTI
							Case FORMAT_LINUX
								sngLen = LEN_BIT_LINUX
							Case FORMAT_WINDOWS
								sngLen = LEN_BIT_WINDOWS
						End Select
					Case "D"
						Select Case intFileFormat
							Case FORMAT_WEBOPTI
								sngLen = LEN_DATE_WEBOPTI
							Case FORMAT_LINUX
								sngLen = LEN_DATE_LINUX
							Case FORMAT_WINDOWS
								sngLen = LEN_DATE_WINDOWS
						End Select
					Case "Y"
						Select Case intFileFormat
							Case FORMAT_WEBOPTI
								sngLen = LEN_BYTE_WEBOPTI
							Case FORMAT_LINUX
								sngLen = LEN_BYTE_LINUX
							Case FORMAT_WINDOWS
								sngLen = LEN_BYTE_WINDOWS
						End Select
					Case "I"
						Select Case intFileFormat
							Case FORMAT_WEBOPTI
								sngLen = LEN_INTEGER_WEBOPTI
							Case FORMAT_LINUX
								sngLen = LEN_INTEGER_LINUX
							Case FORMAT_WINDOWS
								sngLen = LEN_INTEGER_WINDOWS
						End Select
					Case "S"
						Select Case intFileFormat
							Case FORMAT_WEBOPTI
								sngLen = LEN_SMALLINT_WEBOPTI
							Case FORMAT_LINUX
								sngLen = LEN_SMALLINT_LINUX
							Case FORMAT_WINDOWS
								sngLen = LEN_SMALLINT_WINDOWS
						End Select
					Case Else
						sngLen = rst.Fields("Len").Value
				End Select
				
				' The target field name comes from Contd; an empty value stops the import with
				' error 7.
				rc = rst.Fields("Contd").Value
				If rc & "" = "" Then
					ID = 7
					GoTo ErrHandler
				End If
				
				strFeld = rc
				
				ID = 9
				' r is the 1-based position of the field's first character: for widths 8 and then
				' 2, the first field is Mid(1, 8), r becomes 9, and the second field is Mid(9, 2).
				v = Trim(Mid(strTemp, r, sngLen))
				
				If lngAnz = 0 Then
					Select Case strFeld
						Case "Dokument1"
							strFormatInfo = strFormatInfo & "webOpti.PM Datenbankversion: " & v & Chr(13) & Chr(10)
						Case "Dokument2"
							strFormatInfo = strFormatInfo & "webOpti.PM Build: " & v & Chr(13) & Chr(10)
					End Select
				End If
				
				LohnExHelpers.mdbRecord(intStelle).strFeld = strFeld
				LohnExHelpers.mdbRecord(intStelle).varWert = v
				LohnExHelpers.mdbRecord(intStelle).strTyp = strTyp
				
				r = r + sngLen
				intStelle = intStelle + 1
				
				Call rst.MoveNext()
			Loop While Not rst.EOF
			rst.Close()
			
			If lngAnz = 0 Then
				frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & strFormatInfo & Chr(13) & Chr(10) & Chr(13) & Chr(10)
				System.Windows.Forms.Application.DoEvents()
			End If
			
			frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Personalnummer: " & LohnExHelpers.mdbRecord(0).varWert & "..."
			
			'Schreibt die Daten in die MDB-Datei
			ID = 10
			' A nonzero result from LohnAdd becomes the error ID, and ErrHandler has messages for
			' 1000 to 1005; any other code falls to the unknown-error text.
			rc = objMDB.LohnAdd()
			If rc <> 0 Then
				ID = rc
				GoTo ErrHandler
			End If
			
			lngAnz = lngAnz + 1
			frmLohnEx1.ProgressBar1.Value = lngAnz 'Balken ProgressBar weiterschieben
			frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK" & Chr(13) & Chr(10)
			System.Windows.Forms.Application.DoEvents()
			
			' Stops after intAnzBuch records even if EOF has not yet been reached.
			If lngAnz >= intAnzBuch Then Exit Do
		Loop 
		
		'Schliesst die neue Datei
		FileClose(intFileNr)
		
		' The record count and the other figure shown afterwards are read back from the database,
		' not from this loop's counter.
		frmLohnEx1.ctlDatensätze.Text = objMDB.LohnCount()
		frmLohnEx1.ctlFil.Text = objMDB.LohnFil()
		
		'Ausgabe einer Meldung in der Dialog-Box
		frmLohnEx1.ProgressBar1.Visible = False
		frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & lngAnz & " Datensätze erfolgreich importiert."
		
		frmLohnEx1.ctlLohnOK.CheckState = System.Windows.Forms.CheckState.Checked
		
		objMDB.ConClose()
		
		fktLohnImpProc = 0
		Exit Function
		
ErrHandler: 
		' Runs for every error, including the stages before the file is opened, and closes both
		' the import file and the database connection before reporting.
		FileClose(intFileNr)
		objMDB.ConClose()
		
		'Bestimmt die Fehlerart
		Select Case ID
			Case 1
				strTemp = "Die MDB-Datei " & LohnExHelpers.strMDBFile & " kann nicht geöffnet werden."
			Case 2
				strTemp = "Die Stammdatentabelle kann nicht geleert werden."
			Case 3
				strTemp = "Die INP-Datei " & strImpFile & " kann nicht geöffnet werden."
			Case 4
				strTemp = "Die INI-Datei " & My.Application.Info.DirectoryPath & "\tblJalleFenportStamm kann nicht gelesen werden."
			Case 5
				strTemp = "Fehler beim Einlesen einer Zeile."
			Case 6
				strTemp = "Unerwartetes Ende der INI-Datei. Eintrag 'Len' nicht gefunden."
			Case 7
				strTemp = "Unerwartetes Ende der INI-Datei. Eintrag 'Contd' nicht gefunden."
			Case 8
				strTemp = "Unerwartetes Ende der INI-Datei. Eintrag 'Type' nicht gefunden."
			Case 9
				strTemp = "Fehler beim Lesen der INP-Datei an Position " & r & "."
				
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
			Case Else
				strTemp = "Unbekannter Fehler (" & Err.Description & ")."
		End Select
		
		'Meldet den Fehler
		rc = MsgBox(strTemp & Chr(13) & "Fehler-ID=" & ID, MsgBoxStyle.Exclamation, LohnExHelpers.strVersion)
		' The error ID is returned, so a caller can tell a failure (a nonzero ID) from success or
		' cancel, which both return 0.
		fktLohnImpProc = ID
	End Function
End Class
