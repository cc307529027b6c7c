' Opens one ADO connection to a Jet database file and moves payroll data into a set of staging
' tables through it. ConInit must open the connection before any other member runs, and ConClose
' releases it; every query shares the single db field. Each table has a clear method that deletes
' all its rows and an add method that writes one new row from the shared mdbRecord array of field
' name, type code and value entries. Count methods and first-row readers for Fil, Jahr and Monat
' read the tables back. Add methods trap errors and return 0 or the last stage code reached, while
' clear and read methods let errors reach the caller.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Friend Class PayrollDatabase
	
	''' <summary>
	''' The one connection every query in the class goes through; ConInit replaces it with a fresh
	''' object each time it runs.
	''' </summary>
	Private db As New ADODB.Connection

	''' <summary>
	''' Empties tblPTemp with the Jet DELETE * form before StammAdd writes into it; with no error
	''' handler, a failed delete raises to the caller, so 0 is only returned on success.
	''' </summary>
	Function StammClear() As Object
		
		Dim strSql As String
		
		strSql = "DELETE * FROM tblPTemp;"
		db.Execute(strSql)
		StammClear = 0
		
	End Function

	''' <summary>
	''' Empties tblPAustritt ahead of AustrittAdd, by the same pattern and with the same error
	''' behaviour as StammClear.
	''' </summary>
	Function AustrittClear() As Object
		
		Dim strSql As String
		
		strSql = "DELETE * FROM tblPAustritt;"
		db.Execute(strSql)
		AustrittClear = 0
		
	End Function
	
	''' <summary>
	''' Opens the Jet file at strMDB through the fixed Jet 4.0 OLE DB provider; returns 0 when the
	''' connection is open, or 1 after telling the user it failed.
	''' </summary>
	Function ConInit(ByVal strMDB As String, ByVal strPwd As String) As Integer
		
		On Error GoTo lblCon
		db = New ADODB.Connection
		db.Provider = "Microsoft Jet 4.0 OLE DB Provider"
		' strPwd only decides whether the password clause is appended; the password text comes
		' from the literal through Mid, starting at character 3 and taking at most 14 characters.
		If strPwd = "" Then
			db.ConnectionString = "Data Source=" & strMDB & ";"
		Else
			db.ConnectionString = "Data Source=" & strMDB & "; Jet OLEDB:Database Password=" & Mid("xx<DB_PASSWORD>", 3, 14)
		End If
		db.Open()
		ConInit = 0
		Exit Function
		
' Any error while building or opening the connection lands here; the dialog names the file, and
' whichever button the user picks, the function returns 1 and db is left created but not open.
lblCon: 
		Dim intReturn As Integer
		intReturn = MsgBox("Die Verbindung zur Datenbank " & strMDB & " konnte nicht hergestellt werden!", MsgBoxStyle.Critical Or MsgBoxStyle.OKCancel, strVersion)
		ConInit = 1
	End Function
	
	''' <summary>
	''' Closes the shared connection, so further queries need another ConInit; ADO raises an error
	''' when Close is called on a connection that is not open, and this method has no handler for
	''' it.
	''' </summary>
	Function ConClose() As Object
		db.Close()
		ConClose = 0
	End Function
	
	''' <summary>
	''' Writes one new tblPTemp row from only those mdbRecord entries tagged with strTable tblPTemp,
	''' converting each value by its strTyp code.
	''' </summary>
	Function StammAdd() As Short
		
		Dim lintMoveTo As Short
		Dim i As Short
		Dim intSeq As Short
		Dim strSql As String
		
		Dim rst As New ADODB.Recordset
		Dim objRegExp As New RegExp.Engine
		Dim strOldCtlText As String
		
		' From here on any error jumps to lblAdd, which returns intSeq: 1000 open, 1001 AddNew or
		' a field step without its own code, 1002 a date field, 1003 a text field, 1004 Update,
		' 1005 Close. The N case sets no code, so its failures report the code of the step before.
		On Error GoTo lblAdd
		' The status text is saved but, unlike in most of the other add methods, never changed
		' here.
		strOldCtlText = frmLohnEx1.ctlMsg.Text
		
		' UBound gives the highest index: with bound 5 the loop visits six entries, while a
		' one-entry array has bound 0 and the test below writes nothing and returns 0.
		lintMoveTo = UBound(mdbRecord)
		
		If lintMoveTo > 0 Then
			strSql = "SELECT * FROM tblPTemp;"
			intSeq = 1000
			' AddNew and Update need an updatable cursor, hence dynamic with optimistic locking;
			' the SELECT only supplies the table's field set.
			rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			intSeq = 1001
			rst.AddNew()
			For i = 0 To lintMoveTo
				' mdbRecord may mix entries for several tables; only those tagged tblPTemp are
				' written here.
				If mdbRecord(i).strTable = "tblPTemp" Then
					Select Case mdbRecord(i).strTyp
						Case "D"
							intSeq = 1002
							' Only a 10-character value is read as a date: characters 1-4 give the
							' year, 6-7 the month and 9-10 the day, and positions 5 and 8 are
							' ignored whatever they hold. Other lengths leave the column at its
							' default. DateSerial rolls over out-of-range parts, so month 13
							' becomes January of the following year.
							If Len(mdbRecord(i).varWert) = 10 Then
								rst.Fields(mdbRecord(i).strFeld).Value = DateSerial(CInt(Mid(mdbRecord(i).varWert, 1, 4)), CInt(Mid(mdbRecord(i).varWert, 6, 2)), CInt(Mid(mdbRecord(i).varWert, 9, 2)))
							End If
						Case "N"
							' Appending an empty string turns a Null or Nothing value into empty
							' text, so a missing value is skipped rather than failing the
							' conversion.
							If mdbRecord(i).varWert & "" <> "" Then
								' The dot pattern is replaced by a comma before CDbl, which parses
								' by the current locale; under a comma-decimal locale 1234.5
								' arrives as 1234,5 and is stored as the number 1234.5.
								rst.Fields(mdbRecord(i).strFeld).Value = CDbl(objRegExp.Replace(mdbRecord(i).varWert, "\.", ","))
							End If
						Case Else
							intSeq = 1003
							If mdbRecord(i).varWert & "" <> "" Then
								' Any other type code stores the raw value and leaves conversion
								' to the column type to the provider.
								rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
							End If
					End Select
				End If
			Next 
			intSeq = 1004
			' Nothing reaches the table until Update; when an error jumps out of the loop, the
			' pending new row is never saved.
			rst.Update()
			intSeq = 1005
			rst.Close()
		End If
		StammAdd = 0
		Exit Function
		
lblAdd: 
		StammAdd = intSeq
		
	End Function
	
	''' <summary>
	''' Writes one new tblPAustritt row in two passes: first the persnr and Fil entries are copied
	''' whatever table they are tagged with, then the tblPAustritt entries are converted.
	''' </summary>
	Function AustrittAdd() As Short

		Dim lintMoveTo As Short
		Dim i As Short
		Dim intSeq As Short
		Dim strSql As String
		
		Dim rst As New ADODB.Recordset
		Dim objRegExp As New RegExp.Engine
		Dim strOldCtlText As String
		
		On Error GoTo lblAdd
		strOldCtlText = frmLohnEx1.ctlMsg.Text
		
		lintMoveTo = UBound(mdbRecord)
		
		If lintMoveTo > 0 Then
			strSql = "SELECT * FROM tblPAustritt;"
			intSeq = 1000
			rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			intSeq = 1001
			rst.AddNew()
			For i = 0 To lintMoveTo
				' This pass ignores strTable and strTyp and copies the raw value. If several
				' entries share one of these names, the last one wins, and a tblPAustritt entry of
				' the same name in the second pass overwrites it. A failure here reports 1001.
				If mdbRecord(i).strFeld = "persnr" Then
					rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
				End If
				If mdbRecord(i).strFeld = "Fil" Then
					rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
				End If
			Next 
			For i = 0 To lintMoveTo
				' Same D, N and other conversion rules as in StammAdd, applied only to entries
				' tagged tblPAustritt.
				If mdbRecord(i).strTable = "tblPAustritt" Then
					Select Case mdbRecord(i).strTyp
						Case "D"
							intSeq = 1002
							If Len(mdbRecord(i).varWert) = 10 Then
								rst.Fields(mdbRecord(i).strFeld).Value = DateSerial(CInt(Mid(mdbRecord(i).varWert, 1, 4)), CInt(Mid(mdbRecord(i).varWert, 6, 2)), CInt(Mid(mdbRecord(i).varWert, 9, 2)))
							End If
						Case "N"
							If mdbRecord(i).varWert & "" <> "" Then
								rst.Fields(mdbRecord(i).strFeld).Value = CDbl(objRegExp.Replace(mdbRecord(i).varWert, "\.", ","))
							End If
						Case Else
							intSeq = 1003
							If mdbRecord(i).varWert & "" <> "" Then
								rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
							End If
					End Select
				End If
			Next 
			intSeq = 1004
			rst.Update()
			intSeq = 1005
			rst.Close()
		End If
		AustrittAdd = 0
		Exit Function
		
lblAdd: 
		AustrittAdd = intSeq
		
	End Function
	
	''' <summary>
	''' Returns the row count of tblPTemp; COUNT(*) always yields one row, and the DBNull test maps
	''' a null result to 0.
	''' </summary>
	Function StammCount() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT COUNT(*) FROM tblPTemp;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		objAct = rst.Fields(0).Value
		If IsDBNull(objAct) Then
			StammCount = 0
		Else
			' Option Strict Off lets the Object result convert implicitly to Integer here.
			StammCount = objAct
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Returns Fil from the first row tblPTemp hands back, or 0 for an empty table or a null Fil;
	''' with no ORDER BY, the query does not fix which value comes back when rows differ in Fil.
	''' </summary>
	Function StammFil() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Fil FROM tblPTemp;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		' EOF must be checked before the field is read, since an empty result has no current row.
		If rst.EOF Then
			StammFil = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				StammFil = 0
			Else
				StammFil = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Reads or writes the connection string of the shared connection; ConInit replaces db and sets
	''' its own string, so a value set here does not survive a later ConInit.
	''' </summary>
	Public Property conMDB() As Object
		Get
			conMDB = db.ConnectionString
		End Get
		Set(ByVal value As Object)
			db.ConnectionString = value
		End Set
	End Property
	
	''' <summary>
	''' Empties tblLohnarten before LAAdd fills it.
	''' </summary>
	Function LAClear() As Object
		
		Dim strSql As String
		
		strSql = "DELETE * FROM tblLohnarten;"
		db.Execute(strSql)
		LAClear = 0
		
	End Function
	
	''' <summary>
	''' Writes one new tblLohnarten row from every mdbRecord entry, with no strTable filter, so
	''' every entry must name a column of this table or the field lookup fails with the stage code
	''' then in effect.
	''' </summary>
	Function LAAdd() As Short
		
		Dim lintMoveTo As Short
		Dim i As Short
		Dim intSeq As Short
		Dim strSql As String
		
		Dim rst As New ADODB.Recordset
		Dim objRegExp As New RegExp.Engine
		Dim strOldCtlText As String
		
		On Error GoTo lblAdd
		strOldCtlText = frmLohnEx1.ctlMsg.Text
		
		lintMoveTo = UBound(mdbRecord)
		
		If lintMoveTo > 0 Then
			strSql = "SELECT * FROM tblLohnarten;"
			intSeq = 1000
			rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			intSeq = 1001
			rst.AddNew()
			For i = 0 To lintMoveTo
				' Shows the field being written after the saved status text; only the success path
				' restores the text, so after an error the form still shows the failing field and
				' its value.
				frmLohnEx1.ctlMsg.Text = strOldCtlText & "Feld: '" & mdbRecord(i).strFeld & "' Inhalt: " & mdbRecord(i).varWert
				Select Case mdbRecord(i).strTyp
					Case "D"
						intSeq = 1002
						If Len(mdbRecord(i).varWert) = 10 Then
							rst.Fields(mdbRecord(i).strFeld).Value = DateSerial(CInt(Mid(mdbRecord(i).varWert, 1, 4)), CInt(Mid(mdbRecord(i).varWert, 6, 2)), CInt(Mid(mdbRecord(i).varWert, 9, 2)))
						End If
					Case "N"
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = CDbl(objRegExp.Replace(mdbRecord(i).varWert, "\.", ","))
						End If
					Case Else
						intSeq = 1003
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
						End If
				End Select
			Next 
			intSeq = 1004
			rst.Update()
			intSeq = 1005
			rst.Close()
		End If
		frmLohnEx1.ctlMsg.Text = strOldCtlText
		LAAdd = 0
		Exit Function
		
lblAdd: 
		LAAdd = intSeq
		
	End Function
	
	''' <summary>
	''' Row count of tblLohnarten, or 0 if the count comes back null.
	''' </summary>
	Function LACount() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT COUNT(*) FROM tblLohnarten;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		objAct = rst.Fields(0).Value
		If IsDBNull(objAct) Then
			LACount = 0
		Else
			LACount = objAct
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Row count of tblStd, read the same way as the other counts.
	''' </summary>
	Function StdCount() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT COUNT(*) FROM tblStd;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		objAct = rst.Fields(0).Value
		If IsDBNull(objAct) Then
			StdCount = 0
		Else
			StdCount = objAct
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Empties tblStd before StdAdd fills it.
	''' </summary>
	Function StdClear() As Object
		
		Dim strSql As String
		
		strSql = "DELETE * FROM tblStd;"
		db.Execute(strSql)
		StdClear = 0
		
	End Function
	
	''' <summary>
	''' Adds one tblStd row from all mdbRecord entries, with the same conversion rules, stage codes
	''' and status display as LAAdd.
	''' </summary>
	Function StdAdd() As Short
		
		Dim lintMoveTo As Short
		Dim i As Short
		Dim intSeq As Short
		Dim strSql As String
		
		Dim rst As New ADODB.Recordset
		Dim objRegExp As New RegExp.Engine
		Dim strOldCtlText As String
		
		On Error GoTo lblAdd
		strOldCtlText = frmLohnEx1.ctlMsg.Text
		
		lintMoveTo = UBound(mdbRecord)
		
		' A row is only written when the bound is at least 1; a bound of 0 returns 0 without
		' touching the table.
		If lintMoveTo > 0 Then
			strSql = "SELECT * FROM tblStd;"
			intSeq = 1000
			rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			intSeq = 1001
			rst.AddNew()
			For i = 0 To lintMoveTo
				frmLohnEx1.ctlMsg.Text = strOldCtlText & "Feld: '" & mdbRecord(i).strFeld & "' Inhalt: " & mdbRecord(i).varWert
				Select Case mdbRecord(i).strTyp
					Case "D"
						intSeq = 1002
						If Len(mdbRecord(i).varWert) = 10 Then
							rst.Fields(mdbRecord(i).strFeld).Value = DateSerial(CInt(Mid(mdbRecord(i).varWert, 1, 4)), CInt(Mid(mdbRecord(i).varWert, 6, 2)), CInt(Mid(mdbRecord(i).varWert, 9, 2)))
						End If
					Case "N"
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = CDbl(objRegExp.Replace(mdbRecord(i).varWert, "\.", ","))
						End If
					Case Else
						intSeq = 1003
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
						End If
				End Select
			Next 
			intSeq = 1004
			' Update commits the row; if a required column was left unset because its value was
			' empty or a date had the wrong length, this step fails and the function returns 1004.
			rst.Update()
			intSeq = 1005
			rst.Close()
		End If
		frmLohnEx1.ctlMsg.Text = strOldCtlText
		StdAdd = 0
		Exit Function
		
lblAdd: 
		StdAdd = intSeq
		
	End Function
	
	''' <summary>
	''' Empties tblStdTemp.
	''' </summary>
	Function StdTempClear() As Object
		
		Dim strSql As String
		
		strSql = "DELETE * FROM tblStdTemp;"
		db.Execute(strSql)
		StdTempClear = 0
		
	End Function
	
	''' <summary>
	''' Fil from the first row tblStd returns, or 0 when the table is empty or the value is null.
	''' </summary>
	Function StdFil() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Fil FROM tblStd;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			StdFil = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				StdFil = 0
			Else
				StdFil = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Jahr from the first row tblStd returns; when rows hold several years, the query does not fix
	''' which one comes back.
	''' </summary>
	Function StdJahr() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Jahr FROM tblStd;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			StdJahr = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				StdJahr = 0
			Else
				StdJahr = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Monat from the first tblStd row; it is read by a separate query from StdJahr, so the two are
	''' not guaranteed to come from the same row.
	''' </summary>
	Function StdMonat() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Monat FROM tblStd;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			StdMonat = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				StdMonat = 0
			Else
				StdMonat = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Empties tblVWL before VWLAdd fills it.
	''' </summary>
	Function VWLClear() As Object
		
		Dim strSql As String
		
		strSql = "DELETE * FROM tblVWL;"
		db.Execute(strSql)
		VWLClear = 0
		
	End Function
	
	''' <summary>
	''' Row count of tblVWL, or 0 for a null count.
	''' </summary>
	Function VWLCount() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT COUNT(*) FROM tblVWL;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		objAct = rst.Fields(0).Value
		If IsDBNull(objAct) Then
			VWLCount = 0
		Else
			VWLCount = objAct
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Fil of the first tblVWL row, or 0 when the table is empty or the value is null.
	''' </summary>
	Function VWLFil() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Fil FROM tblVWL;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			VWLFil = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				VWLFil = 0
			Else
				VWLFil = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Adds one tblVWL row from all mdbRecord entries, returning 0 or the stage code of the failing
	''' step.
	''' </summary>
	Function VWLAdd() As Short
		
		Dim lintMoveTo As Short
		Dim i As Short
		Dim intSeq As Short
		Dim strSql As String
		
		Dim rst As New ADODB.Recordset
		Dim objRegExp As New RegExp.Engine
		Dim strOldCtlText As String
		
		On Error GoTo lblAdd
		strOldCtlText = frmLohnEx1.ctlMsg.Text
		
		lintMoveTo = UBound(mdbRecord)
		
		If lintMoveTo > 0 Then
			strSql = "SELECT * FROM tblVWL;"
			intSeq = 1000
			rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			intSeq = 1001
			rst.AddNew()
			For i = 0 To lintMoveTo
				frmLohnEx1.ctlMsg.Text = strOldCtlText & "Feld: '" & mdbRecord(i).strFeld & "' Inhalt: " & mdbRecord(i).varWert
				Select Case mdbRecord(i).strTyp
					Case "D"
						intSeq = 1002
						If Len(mdbRecord(i).varWert) = 10 Then
							rst.Fields(mdbRecord(i).strFeld).Value = DateSerial(CInt(Mid(mdbRecord(i).varWert, 1, 4)), CInt(Mid(mdbRecord(i).varWert, 6, 2)), CInt(Mid(mdbRecord(i).varWert, 9, 2)))
						End If
					Case "N"
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = CDbl(objRegExp.Replace(mdbRecord(i).varWert, "\.", ","))
						End If
					Case Else
						intSeq = 1003
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
						End If
				End Select
			Next 
			intSeq = 1004
			rst.Update()
			intSeq = 1005
			rst.Close()
		End If
		frmLohnEx1.ctlMsg.Text = strOldCtlText
		VWLAdd = 0
		Exit Function
		
lblAdd: 
		VWLAdd = intSeq
		
	End Function
	
	''' <summary>
	''' Empties tblLohnZeiten, the table all Std2 methods work on.
	''' </summary>
	Function Std2Clear() As Object
		
		Dim strSql As String
		
		strSql = "DELETE * FROM tblLohnZeiten;"
		db.Execute(strSql)
		Std2Clear = 0
		
	End Function
	
	''' <summary>
	''' Row count of tblLohnZeiten.
	''' </summary>
	Function Std2Count() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT COUNT(*) FROM tblLohnZeiten;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		objAct = rst.Fields(0).Value
		If IsDBNull(objAct) Then
			Std2Count = 0
		Else
			Std2Count = objAct
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Fil of the first tblLohnZeiten row, or 0 when empty or null.
	''' </summary>
	Function Std2Fil() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Fil FROM tblLohnZeiten;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			Std2Fil = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				Std2Fil = 0
			Else
				Std2Fil = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Jahr of the first tblLohnZeiten row, or 0 when empty or null.
	''' </summary>
	Function Std2Jahr() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Jahr FROM tblLohnZeiten;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			Std2Jahr = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				Std2Jahr = 0
			Else
				Std2Jahr = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Monat of the first tblLohnZeiten row; like Std2Jahr, it depends on whichever row the
	''' provider returns first.
	''' </summary>
	Function Std2Monat() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Monat FROM tblLohnZeiten;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			Std2Monat = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				Std2Monat = 0
			Else
				Std2Monat = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Adds one tblLohnZeiten row from all mdbRecord entries, with the same rules as LAAdd.
	''' </summary>
	Function Std2Add() As Short
		
		Dim lintMoveTo As Short
		Dim i As Short
		Dim intSeq As Short
		Dim strSql As String
		
		Dim rst As New ADODB.Recordset
		Dim objRegExp As New RegExp.Engine
		Dim strOldCtlText As String
		
		On Error GoTo lblAdd
		strOldCtlText = frmLohnEx1.ctlMsg.Text
		
		lintMoveTo = UBound(mdbRecord)
		
		If lintMoveTo > 0 Then
			strSql = "SELECT * FROM tblLohnZeiten;"
			intSeq = 1000
			rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			intSeq = 1001
			rst.AddNew()
			For i = 0 To lintMoveTo
				frmLohnEx1.ctlMsg.Text = strOldCtlText & "Feld: '" & mdbRecord(i).strFeld & "' Inhalt: " & mdbRecord(i).varWert
				Select Case mdbRecord(i).strTyp
					Case "D"
						intSeq = 1002
						If Len(mdbRecord(i).varWert) = 10 Then
							rst.Fields(mdbRecord(i).strFeld).Value = DateSerial(CInt(Mid(mdbRecord(i).varWert, 1, 4)), CInt(Mid(mdbRecord(i).varWert, 6, 2)), CInt(Mid(mdbRecord(i).varWert, 9, 2)))
						End If
					Case "N"
						If mdbRecord(i).varWert & "" <> "" Then
							' A value CDbl cannot parse raises an error reported as 1001, 1002 or
							' 1003, whichever code an earlier step set last.
							rst.Fields(mdbRecord(i).strFeld).Value = CDbl(objRegExp.Replace(mdbRecord(i).varWert, "\.", ","))
						End If
					Case Else
						intSeq = 1003
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
						End If
				End Select
			Next 
			intSeq = 1004
			rst.Update()
			intSeq = 1005
			rst.Close()
		End If
		frmLohnEx1.ctlMsg.Text = strOldCtlText
		Std2Add = 0
		Exit Function
		
lblAdd: 
		Std2Add = intSeq
		
	End Function
	
	''' <summary>
	''' Adds one tblLohn row from all mdbRecord entries; LohnClear empties that table.
	''' </summary>
	Function LohnAdd() As Short
		
		Dim lintMoveTo As Short
		Dim i As Short
		Dim intSeq As Short
		Dim strSql As String
		
		Dim rst As New ADODB.Recordset
		Dim objRegExp As New RegExp.Engine
		Dim strOldCtlText As String
		
		On Error GoTo lblAdd
		strOldCtlText = frmLohnEx1.ctlMsg.Text
		
		lintMoveTo = UBound(mdbRecord)
		
		If lintMoveTo > 0 Then
			strSql = "SELECT * FROM tblLohn;"
			intSeq = 1000
			rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			intSeq = 1001
			rst.AddNew()
			For i = 0 To lintMoveTo
				frmLohnEx1.ctlMsg.Text = strOldCtlText & "Feld: '" & mdbRecord(i).strFeld & "' Inhalt: " & mdbRecord(i).varWert
				Select Case mdbRecord(i).strTyp
					Case "D"
						intSeq = 1002
						If Len(mdbRecord(i).varWert) = 10 Then
							rst.Fields(mdbRecord(i).strFeld).Value = DateSerial(CInt(Mid(mdbRecord(i).varWert, 1, 4)), CInt(Mid(mdbRecord(i).varWert, 6, 2)), CInt(Mid(mdbRecord(i).varWert, 9, 2)))
						End If
					Case "N"
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = CDbl(objRegExp.Replace(mdbRecord(i).varWert, "\.", ","))
						End If
					Case Else
						intSeq = 1003
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
						End If
				End Select
			Next 
			intSeq = 1004
			rst.Update()
			intSeq = 1005
			rst.Close()
		End If
		frmLohnEx1.ctlMsg.Text = strOldCtlText
		LohnAdd = 0
		Exit Function
		
lblAdd: 
		LohnAdd = intSeq
		
	End Function
	
	''' <summary>
	''' Row count of tblLohn, or 0 for a null count.
	''' </summary>
	Function LohnCount() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT COUNT(*) FROM tblLohn;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		objAct = rst.Fields(0).Value
		If IsDBNull(objAct) Then
			LohnCount = 0
		Else
			LohnCount = objAct
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Fil of the first tblLohn row, or 0 when empty or null.
	''' </summary>
	Function LohnFil() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Fil FROM tblLohn;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			LohnFil = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				LohnFil = 0
			Else
				LohnFil = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Empties tblLohn; like the other clear methods it returns 0 and passes errors on.
	''' </summary>
	Function LohnClear() As Object
		
		Dim strSql As String
		
		strSql = "DELETE * FROM tblLohn;"
		db.Execute(strSql)
		LohnClear = 0
		
	End Function
	
	''' <summary>
	''' Empties tblSAbr before SAbrAdd fills it.
	''' </summary>
	Function SAbrClear() As Object
		
		Dim strSql As String
		
		strSql = "DELETE * FROM tblSAbr;"
		db.Execute(strSql)
		SAbrClear = 0
		
	End Function
	
	''' <summary>
	''' Adds one tblSAbr row from all mdbRecord entries, with the status display and stage codes of
	''' LAAdd.
	''' </summary>
	Function SAbrAdd() As Short
		
		Dim lintMoveTo As Short
		Dim i As Short
		Dim intSeq As Short
		Dim strSql As String
		
		Dim rst As New ADODB.Recordset
		Dim objRegExp As New RegExp.Engine
		Dim strOldCtlText As String
		
		On Error GoTo lblAdd
		strOldCtlText = frmLohnEx1.ctlMsg.Text
		
		lintMoveTo = UBound(mdbRecord)
		
		If lintMoveTo > 0 Then
			strSql = "SELECT * FROM tblSAbr;"
			intSeq = 1000
			rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			intSeq = 1001
			rst.AddNew()
			For i = 0 To lintMoveTo
				frmLohnEx1.ctlMsg.Text = strOldCtlText & "Feld: '" & mdbRecord(i).strFeld & "' Inhalt: " & mdbRecord(i).varWert
				Select Case mdbRecord(i).strTyp
					Case "D"
						intSeq = 1002
						If Len(mdbRecord(i).varWert) = 10 Then
							rst.Fields(mdbRecord(i).strFeld).Value = DateSerial(CInt(Mid(mdbRecord(i).varWert, 1, 4)), CInt(Mid(mdbRecord(i).varWert, 6, 2)), CInt(Mid(mdbRecord(i).varWert, 9, 2)))
						End If
					Case "N"
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = CDbl(objRegExp.Replace(mdbRecord(i).varWert, "\.", ","))
						End If
					Case Else
						intSeq = 1003
						If mdbRecord(i).varWert & "" <> "" Then
							rst.Fields(mdbRecord(i).strFeld).Value = mdbRecord(i).varWert
						End If
				End Select
			Next 
			intSeq = 1004
			rst.Update()
			intSeq = 1005
			rst.Close()
		End If
		frmLohnEx1.ctlMsg.Text = strOldCtlText
		SAbrAdd = 0
		Exit Function
		
lblAdd: 
		SAbrAdd = intSeq
		
	End Function
	
	''' <summary>
	''' Row count of tblSAbr, or 0 for a null count.
	''' </summary>
	Function SAbrCount() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT COUNT(*) FROM tblSAbr;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		objAct = rst.Fields(0).Value
		If IsDBNull(objAct) Then
			SAbrCount = 0
		Else
			SAbrCount = objAct
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Fil of the first tblSAbr row, or 0 when empty or null.
	''' </summary>
	Function SAbrFil() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Fil FROM tblSAbr;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			SAbrFil = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				SAbrFil = 0
			Else
				SAbrFil = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Jahr of the first tblSAbr row, or 0 when empty or null.
	''' </summary>
	Function SAbrJahr() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Jahr FROM tblSAbr;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			SAbrJahr = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				SAbrJahr = 0
			Else
				SAbrJahr = objAct
			End If
		End If
		rst.Close()
		
	End Function
	
	''' <summary>
	''' Monat of the first tblSAbr row, read by its own query, so it may not match the row SAbrJahr
	''' read.
	''' </summary>
	Function SAbrMonat() As Integer
		
		Dim objAct As Object
		
		Dim rst As New ADODB.Recordset
		Dim strSql As String
		strSql = "SELECT TOP 1 Monat FROM tblSAbr;"
		rst.Open(strSql, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
		
		If rst.EOF Then
			SAbrMonat = 0
		Else
			objAct = rst.Fields(0).Value
			If IsDBNull(objAct) Then
				SAbrMonat = 0
			Else
				SAbrMonat = objAct
			End If
		End If
		rst.Close()
		
	End Function
End Class
