' Exports payroll data into text files for SBS. fktStOutputSBS writes a semicolon-separated master
' data file: one header line, then one line per personnel row, with the columns and their
' formatting taken from tblSBS. fktAbrBSyncSBS writes fixed-width movement lines for each employee
' and each wage type, built from billing values, wage rates and the wage type table. Both
' functions read the company number from SBS.INI in the application directory, keep the last
' output directory in a registry key under the current user, and ask for the target file in a save
' dialog. Both report progress and messages on frmLohnEx1. Before each risky step they set
' intErrNr, so their error handler can show in which step the export stopped.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports ADODB
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Windows.Forms

Module SbsExport

	''' <summary>
	''' Upper year for open-ended dates: a date field holding "U" is written as the last day of this
	''' year, "31.12.2050".
	''' </summary>
	Const conMaxJahr As Integer = 2050
	
	''' <summary>
	''' Returns 0 after a finished export, when there are no rows and when the dialog is cancelled.
	''' On the error path nothing is assigned, so the Object result stays Nothing. Callers can tell
	''' a failure apart by that value, but not a cancel from a success.
	''' </summary>
	Function fktStOutputSBS() As Object
		' *************************************************************
		'| Funktion: fktStOutputSBS
		'|
		'| Zweck: Stammdatenexport in eine Übernahmedatei für SBS.
		'|
		'| Rückgabewerte:    0  = ok
		'|
		' *************************************************************
		
		Dim intErrNr As Integer
		' General-purpose holder, reused in turn for message box results, form text, INI values
		' and the chosen file path.
		Dim varErg As Object
		Dim lngZeilen As Integer
		Dim intTMonat As Integer
		Dim intTJahr As Integer
		Dim intFile As Long
		' Branch number used in two ways: formatted to six digits as the INI section name, and cut
		' to five digits inside the default file name.
		Dim lngStammFil As Long
		Dim lngZeile As Integer
		Dim lngPersNr As Long
		' Name of the tblPTemp column that the current tblSBS definition reads from, taken from
		' OptiFeld or, for built-in rules, from SBSFeld.
		Dim strSucheOptiFeld As String
		' Scratch recordset for the single-value lookups of church tax key and federal state. It
		' is opened and closed inside each lookup, so it can be reopened for every employee.
		Dim rstMonatslohn As Recordset
		Dim db As PayrollDatabase
		Dim strFirma As String
		' Column definitions of the file. The same recordset produces the header and is rewound
		' for each personnel row, so header and data columns line up.
		Dim rstSBS As Recordset
		' Personnel rows from tblPTemp, one output line each.
		Dim rstSbSa As Recordset
		Dim strSBS As String
		' Text shown first in the error message box. It is set before each OptiFeld lookup, so a
		' missing column is reported by name.
		Dim strSBSFeld As String
		Dim strOutputDir As String
		Dim strOutputFile As String
        Dim regRegistry As RegistryKey

		strSBS = ""
		rstMonatslohn = New Recordset
        Dim objRegExp As RegExp.Engine

        objRegExp = New RegExp.Engine
        db = New PayrollDatabase
        rstSBS = New Recordset
        rstSbSa = New Recordset
		strFirma = ""
		strSBSFeld = ""

		' Initialisierung des Fehlerhandlers
		On Error GoTo ERR_fktSBSOutput
		' Step number shown by the error handler; each later assignment marks the step that is
		' about to run.
		intErrNr = 4300

		' Connect zur Ziel-Datenbank
		db.ConInit(strMDBFile, "<DB_PASSWORD>")

		intErrNr = 4301
		frmLohnEx1.ctlMsg.Text = ""

		intErrNr = 4302
		lngStammFil = db.StammFil

		intErrNr = 4303
		' Stammdaten-Satzanzahl ermitteln
		lngZeilen = db.StammCount


		' Abbruch, wenn keine Stammdaten vorhanden sind
       
        If lngZeilen = 0 Then
            varErg = MsgBox("Es sind keine Daten eingelesen worden.", MsgBoxStyle.Information, strVersion)
            fktStOutputSBS = 0
            Exit Function
        End If


		' Monatsabfrage
		intErrNr = 4304
        ' Month and year come from the form's text boxes. Numeric text is converted with CInt, for
        ' example "7" to 7. Otherwise only a message box is shown.
        varErg = frmLohnEx1.ctlMonat.Text
		If IsNumeric(varErg) Then
			intTMonat = CInt(varErg)
		Else
            varErg = MsgBox("Bitte geben Sie den Monat an!", MsgBoxStyle.Information, strVersion)
        End If

		' Jahresabfrage
		intErrNr = 4305
		varErg = frmLohnEx1.ctlJahr.Text
		If IsNumeric(varErg) Then
			intTJahr = CInt(varErg)
		Else
            varErg = MsgBox("Bitte geben Sie das Jahr an!", MsgBoxStyle.Information, strVersion)
        End If

		intErrNr = 4306
		With UpgradeSupport.Pit_COM_DLL_1FileSystem_definst
            ' Company number from SBS.INI: the section is the six-digit branch, so branch 42 reads
            ' section "000042", key Firmennummer. An empty value shows a critical message and
            ' continues with "0".
            varErg = .GetIniKey(Format(lngStammFil, "000000"), "Firmennummer", My.Application.Info.DirectoryPath & "\SBS.INI")
			If varErg & "" = "" Then
                varErg = MsgBox("Die Firmennummer für '" & Format(lngStammFil, "000000") & "' ist nicht festgelegt." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\SBS.INI).", MsgBoxStyle.Critical, strVersion)
				strFirma = "0"
			Else
				strFirma = varErg
			End If
		End With

		intErrNr = 4307
        ' Opens the key read-only. If it is missing, the dialog starts in C:\TEMP.
        regRegistry = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", False)
        If regRegistry Is Nothing Then
            strOutputDir = "C:\TEMP"
        Else
            ' GetValue returns an Object; Option Strict Off lets it be assigned to the string
            ' directly.
            strOutputDir = regRegistry.GetValue("LastOutputDir")
            regRegistry.Close()
        End If

        With UpgradeSupport.Pit_COM_DLL_1Dialogs_definst
            ' The default name is "LP_LPE" plus the first five characters of the six-digit branch.
            ' Branch 42 becomes "000042", then "00004", then "LP_LPE00004.TXT".
            varErg = .FileSaveDialog(0, False, "TXT", "Stammdatenexport SBS", strOutputDir, "LP_LPE" & Microsoft.VisualBasic.Left(Format(lngStammFil, "000000"), 5) & ".TXT")
        End With

        varErg = objRegExp.Replace(CStr(varErg), "*.", "\1")

        ' An empty dialog result is treated as a cancel: status message, return 0, no file
        ' touched.
        If varErg & "" = "" Then
            frmLohnEx1.ctlMsg.Text = "Stammdatenexport (SBS) abgebrochen."
            fktStOutputSBS = 0
            Exit Function
        Else
            frmLohnEx1.ctlMsg.Text = "Stammdatenexport (SBS)" & vbNewLine & vbNewLine
        End If

		strOutputFile = Trim(varErg)

		' Reopened writable to store the chosen directory, and created if it does not exist yet.
		' This happens before the file is written, so the directory is kept even if the export
		' later fails.
		regRegistry = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", True)
		If regRegistry Is Nothing Then
			' Key existiert noch nicht; neu anlegen
            regRegistry = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\\LohnEx")
		End If
        regRegistry.SetValue("LastOutputDir", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, strOutputFile)) 'Nur Directory holen
        regRegistry.Close()

		' An existing file of that name is removed before it is opened for output.
		If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(strOutputFile) Then
            Kill(strOutputFile)
        End If

		intErrNr = 4308
		' FreeFile gives an unused file number. The error handler closes this same number.
		intFile = FreeFile
        FileOpen(intFile, strOutputFile, OpenMode.Output)

        Dim strSQLa As String
        ' Only definitions with StammBew='S' belong to this export. Reihenfolge fixes the column
        ' order for the header and for every data line.
        strSQLa = "SELECT * FROM tblSBS WHERE (StammBew='S') ORDER BY Reihenfolge;"
        intErrNr = 4309
        rstSBS.Open(strSQLa, db.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        strSBS = ""
        ' The loop reads the current row before it tests EOF, so tblSBS must hold at least one
        ' matching definition.
        Do
            strSBS = strSBS & rstSBS.Fields("SBSFeld").Value.ToString & ";"
            intErrNr = 4310
            rstSBS.MoveNext()
            intErrNr = 4311
            If rstSBS.EOF Then Exit Do
        Loop
        intErrNr = 4312
        ' The trailing separator is removed from the header only, so "A;B;" becomes "A;B". A
        ' header of one character or less is not written.
        If Len(strSBS) > 1 Then
            strSBS = Left(strSBS, Len(strSBS) - 1)
            PrintLine(intFile, strSBS)
        End If

        strSQLa = "SELECT * FROM tblPTemp;"
        intErrNr = 4313
        rstSbSa.Open(strSQLa, db.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        intErrNr = 4314
        ' Value goes up by one per tblPTemp row and must stay within this maximum, which comes
        ' from StammCount.
        frmLohnEx1.ProgressBar1.Maximum = lngZeilen
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True

        intErrNr = 4315
        lngZeile = 0

        Do Until rstSbSa.EOF = True
            intErrNr = 4316
            strSBS = ""
            lngPersNr = rstSbSa.Fields("persnr").Value
            ' Each personnel row walks all definitions again from the first one.
            rstSBS.MoveFirst()

            With rstSBS
                Do
                    intErrNr = 4317

                    ' A definition with OptiFeld reads that personnel column and formats it by
                    ' FeldTyp. A definition without OptiFeld uses the built-in rule named by
                    ' SBSFeld.
                    If .Fields("OptiFeld").Value.ToString & "" <> "" Then
                        strSucheOptiFeld = .Fields("OptiFeld").Value.ToString
                        strSBSFeld = "Das Feld '" & strSucheOptiFeld & "' existiert nicht im Personalstamm."

                        ' FeldTyp values not listed below append nothing; the separator is still
                        ' added.
                        Select Case .Fields("FeldTyp").Value.ToString
                            Case "T"
                                intErrNr = 4318
                                ' Text: trimmed, then cut to FeldLaenge when that is a positive
                                ' number. With length 5, " Meier-Kurz " becomes "Meier". An empty
                                ' value appends nothing.
                                If rstSbSa.Fields(strSucheOptiFeld).Value & "" <> "" Then
                                    If IsNumeric(.Fields("FeldLaenge").Value) Then
                                        If .Fields("FeldLaenge").Value > 0 Then
                                            strSBS = strSBS & Left(Trim(rstSbSa.Fields(strSucheOptiFeld).Value.ToString), CInt(.Fields("FeldLaenge").Value))
                                        Else
                                            strSBS = strSBS & Trim(rstSbSa.Fields(strSucheOptiFeld).Value.ToString)
                                        End If
                                    Else
                                        strSBS = strSBS & Trim(rstSbSa.Fields(strSucheOptiFeld).Value.ToString)
                                    End If
                                End If

                            ' Numbers are written as they are. Non-numeric values leave the column
                            ' empty.
                            Case "N"
                                intErrNr = 4319
                                If IsNumeric(rstSbSa.Fields(strSucheOptiFeld).Value) Then
                                    strSBS = strSBS & rstSbSa.Fields(strSucheOptiFeld).Value.ToString
                                End If

                            ' More than four characters: the value is noted in the status box,
                            ' replacing its text, and only the last four characters are kept, so
                            ' "12345" is written as "2345".
                            Case "N4"
                                intErrNr = 4320
                                If IsNumeric(rstSbSa.Fields(strSucheOptiFeld).Value) Then
                                    If Len(rstSbSa.Fields(strSucheOptiFeld).Value.ToString) > 4 Then
                                        frmLohnEx1.ctlMsg.Text = "HINWEIS: PNr=" & lngPersNr & " Feld=" & strSucheOptiFeld & " enthält den ungültigen Wert " & rstSbSa.Fields(strSucheOptiFeld).Value.ToString & "."
                                        strSBS = strSBS & Microsoft.VisualBasic.Right(rstSbSa.Fields(strSucheOptiFeld).Value.ToString, 4)
                                    Else
                                        strSBS = strSBS & rstSbSa.Fields(strSucheOptiFeld).Value.ToString
                                    End If
                                End If

                            ' One decimal place, for example 3.14159 gives "3.1". The decimal
                            ' separator comes from the current culture through Format.
                            Case "F1"
                                intErrNr = 4321
                                If IsNumeric(rstSbSa.Fields(strSucheOptiFeld).Value) Then
                                    strSBS = strSBS & Format(rstSbSa.Fields(strSucheOptiFeld).Value, "0.0")
                                End If
                            ' Two decimal places, for example 3.14159 gives "3.14".
                            Case "F2"
                                intErrNr = 4322
                                If IsNumeric(rstSbSa.Fields(strSucheOptiFeld).Value) Then
                                    strSBS = strSBS & Format(rstSbSa.Fields(strSucheOptiFeld).Value, "0.00")
                                End If
                            ' Flag: numeric 0 gives "0", any other number gives "1", and
                            ' non-numeric or empty values also give "0".
                            Case "B"
                                intErrNr = 4323
                                If IsNumeric(rstSbSa.Fields(strSucheOptiFeld).Value) Then
                                    If rstSbSa.Fields(strSucheOptiFeld).Value = 0 Then
                                        strSBS = strSBS & "0"
                                    Else
                                        strSBS = strSBS & "1"
                                    End If
                                Else
                                    strSBS = strSBS & "0"
                                End If


                            ' Dates are written as dd.mm.yyyy with leading zeros, so day 5 of
                            ' month 3 gives "05.03." and the four-digit year. The letter "U", in
                            ' either case, gives 31.12. of conMaxJahr. Other text appends nothing.
                            Case "D"
                                intErrNr = 4324
                                If rstSbSa.Fields(strSucheOptiFeld).Value.ToString & "" <> "" Then
                                    If IsDate(rstSbSa.Fields(strSucheOptiFeld).Value) Then
                                        strSBS = strSBS & Format(DatePart(DateInterval.Day, CDate(rstSbSa.Fields(strSucheOptiFeld).Value)), "00") & "." & Format(DatePart(DateInterval.Month, CDate(rstSbSa.Fields(strSucheOptiFeld).Value)), "00") & "." & Format(DatePart(DateInterval.Year, CDate(rstSbSa.Fields(strSucheOptiFeld).Value)), "0000")
                                    ElseIf UCase(rstSbSa.Fields(strSucheOptiFeld).Value) = "U" Then
                                        strSBS = strSBS & "31.12." & Format(conMaxJahr, "0000")
                                    End If
                                End If
                            ' Writes the OptiFeld text itself as a constant, not a column value:
                            ' OptiFeld "X" puts "X" in every line.
                            Case "W"
                                intErrNr = 4325
                                strSBS = strSBS & strSucheOptiFeld
                        End Select

                    Else
                        ' Built-in rules keyed by the SBSFeld name. Names not listed append
                        ' nothing, and the column stays empty.
                        intErrNr = 4326
                        strSucheOptiFeld = .Fields("SBSFeld").Value.ToString
                        intErrNr = 4327

                        Select Case strSucheOptiFeld
                            Case "Firmen-Nr."
                                intErrNr = 4328
                                strSBS = strSBS & strFirma
                            Case "Letzte Änderung"
                                intErrNr = 4329
                                ' Today's date as ddmmyy with no separators: day 5, month 3, year
                                ' ending 24 gives "050324".
                                strSBS = strSBS & Format(DatePart(DateInterval.Day, Today), "00") & Format(DatePart(DateInterval.Month, Today), "00") & Microsoft.VisualBasic.Right(Format(DatePart(DateInterval.Year, Today), "0000"), 2)
                            Case "Geburtsland"
                                intErrNr = 4330
                                strSBS = strSBS & "000"
                            Case "Straße o. HausNr."
                                intErrNr = 4331
                                ' The address column goes through StrName, and the result is
                                ' trimmed. An empty address leaves the column empty. The next case
                                ' uses HsNr on the same column.
                                If rstSbSa.Fields("adresse").Value.ToString & "" <> "" Then
                                    strSBS = strSBS & Trim(StrName(rstSbSa.Fields("adresse").Value.ToString))
                                End If
                            Case "Hausnummer"
                                intErrNr = 4332
                                If rstSbSa.Fields("adresse").Value.ToString & "" <> "" Then
                                    strSBS = strSBS & Trim(HsNr(rstSbSa.Fields("adresse").Value.ToString))
                                End If
                            Case "Berufsgruppe"
                                intErrNr = 4333
                                ' ttg "A" gives "19", "G" gives "2", and any other value,
                                ' including empty, gives "3".
                                Select Case rstSbSa.Fields("ttg").Value.ToString
                                    Case "A"
                                        strSBS = strSBS & "19"
                                    Case "G"
                                        strSBS = strSBS & "2"
                                    Case Else
                                        strSBS = strSBS & "3"
                                End Select
                            Case "Tätigkeits-Schl."
                                intErrNr = 4334
                                ' The first three characters of kz, followed by B1 and B2. With kz
                                ' "12345", B1 "6" and B2 "7" this gives "12367". A kz shorter than
                                ' three characters leaves the column empty.
                                If Len(rstSbSa.Fields("kz").Value.ToString) >= 3 Then
                                    strSBS = strSBS & Left(rstSbSa.Fields("kz").Value.ToString, 3) & rstSbSa.Fields("B1").Value.ToString & rstSbSa.Fields("B2").Value.ToString
                                End If
                            Case "Auszahlungsart"
                                intErrNr = 4335
                                ' Payment type codes are remapped: "0" to "2", "1" to "0", "2" to
                                ' "1". Anything else gives "0".
                                Select Case rstSbSa.Fields("ausz").Value.ToString
                                    Case "0"
                                        strSBS = strSBS & "2"
                                    Case "1"
                                        strSBS = strSBS & "0"
                                    Case "2"
                                        strSBS = strSBS & "1"
                                    Case Else
                                        strSBS = strSBS & "0"
                                End Select
                            ' No value is written here; only the separator follows.
                            Case "Jahres-Urlaub"
                                intErrNr = 4336
                            Case "Familienstand"
                                intErrNr = 4337
                                ' famstand "1" gives "V", any other non-empty value gives "L", and
                                ' empty gives nothing.
                                If rstSbSa.Fields("famstand").Value.ToString & "" <> "" Then
                                    If rstSbSa.Fields("famstand").Value.ToString = "1" Then
                                        strSBS = strSBS & "V"
                                    Else
                                        strSBS = strSBS & "L"
                                    End If
                                End If
                            Case "BG-Gefahrenklasse"
                                intErrNr = 4338
                                ' Only the lower-case values "g" and "k" are mapped. Other values
                                ' leave the column empty.
                                Select Case rstSbSa.Fields("tber").Value.ToString
                                    Case "g"
                                        strSBS = strSBS & "21"
                                    Case "k"
                                        strSBS = strSBS & "20"
                                End Select

                            Case "Zus. PV-AN-Anteil"
                                intErrNr = 4339
                                ' Elternsch "0" gives "1". Every other value, including empty,
                                ' gives "0".
                                If rstSbSa.Fields("Elternsch").Value.ToString = "0" Then
                                    strSBS = strSBS & "1"
                                Else
                                    strSBS = strSBS & "0"
                                End If
                            Case "Elterneig.Nachw."
                                intErrNr = 4340
                            Case "Arbeitnehmertyp"
                                intErrNr = 4341
                                ' ttg "L" gives "1" and "G" gives "2". Other values leave the
                                ' column empty, unlike Berufsgruppe, which has a default.
                                Select Case rstSbSa.Fields("ttg").Value.ToString
                                    Case "L"
                                        strSBS = strSBS & "1"
                                    Case "G"
                                        strSBS = strSBS & "2"
                                End Select
                            Case "Einsteuerung"
                                intErrNr = 4342
                                strSBS = strSBS & "1"
                            Case "Einst. Faktor-Nr."
                                intErrNr = 4343
                                strSBS = strSBS & "1"
                            Case "KiSt-Schlüssel AN"
                                intErrNr = 4344
                                ' The federal state comes from SBS.INI for this branch and is read
                                ' again for every row. The key is the first KonfessExp of type SBS
                                ' that matches that state and the employee's konfess. A missing
                                ' state or no match leaves the column empty.
                                If rstSbSa.Fields("konfess").Value.ToString & "" <> "" Then

                                    With UpgradeSupport.Pit_COM_DLL_1FileSystem_definst

                                        varErg = .GetIniKey(Format(lngStammFil, "000000"), "Bundesland", My.Application.Info.DirectoryPath & "\SBS.INI")
                                        If varErg & "" <> "" Then
                                            ' Bundesland für KonfessExp/SBS bestimmen
                                            strSQLa = "SELECT KonfessExp FROM tblKonfessExp INNER JOIN tblBLaender ON (tblKonfessExp.BLandID=tblBLaender.BLandID)" & " WHERE (tblKonfessExp.ExpTyp='SBS') AND (tblBLaender.BLand='" & Replace(varErg.ToString, "'", "''") & "')" & " AND (tblKonfessExp.konfess='" & Replace(rstSbSa.Fields("konfess").Value.ToString, "'", "''") & "')"

                                            intErrNr = 4345
                                            rstMonatslohn.Open(strSQLa, db.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                                            If Not rstMonatslohn.EOF Then
                                                strSBS = strSBS & rstMonatslohn.Fields(0).Value.ToString
                                            End If
                                            rstMonatslohn.Close()
                                        End If

                                    End With

                                End If

                            Case "Bundesland"
                                intErrNr = 4346

                                With UpgradeSupport.Pit_COM_DLL_1FileSystem_definst

                                    ' The state number is looked up by the state name from
                                    ' SBS.INI. No INI value or no matching row leaves the column
                                    ' empty.
                                    varErg = .GetIniKey(Format(lngStammFil, "000000"), "Bundesland", My.Application.Info.DirectoryPath & "\SBS.INI")
                                    If varErg & "" <> "" Then
                                        strSQLa = "SELECT SBSNr FROM tblBLaender WHERE (BLand='" & Replace(varErg.ToString, "'", "''") & "')"
                                        intErrNr = 4347
                                        rstMonatslohn.Open(strSQLa, db.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                                        If Not rstMonatslohn.EOF Then
                                            strSBS = strSBS & rstMonatslohn.Fields(0).Value.ToString
                                        End If
                                        rstMonatslohn.Close()
                                    End If

                                End With

                            ' The four factor columns are wage fields formatted with two decimals,
                            ' for example 12.5 gives "12.50".
                            Case "Faktor 1"
                                intErrNr = 4348
                                strSBS = strSBS & Format(rstSbSa.Fields("PLohn").Value, "0.00")
                            Case "Faktor 2"
                                intErrNr = 4349
                                strSBS = strSBS & Format(rstSbSa.Fields("GLohn").Value, "0.00")
                            Case "Faktor 3"
                                intErrNr = 4350
                                strSBS = strSBS & Format(rstSbSa.Fields("TarZulage").Value, "0.00")
                            Case "Faktor 4"
                                intErrNr = 4351
                                strSBS = strSBS & Format(rstSbSa.Fields("TarZulageUP").Value, "0.00")
                            Case "Anrede"
                                intErrNr = 4352
                                ' geschl "W" gives "2". Every other value, including empty, gives
                                ' "1".
                                If rstSbSa.Fields("geschl").Value.ToString = "W" Then
                                    strSBS = strSBS & "2"
                                Else
                                    strSBS = strSBS & "1"
                                End If
                            Case "BGRindex"
                                intErrNr = 4358
                                ' Only the three listed sv codes are mapped. Any other code leaves
                                ' the column empty.
                                Select Case rstSbSa.Fields("sv").Value.ToString
                                    Case "1111" 'Kanalbau
                                        strSBS = strSBS & "2"
                                    Case "6500" 'Maschinenbau
                                        strSBS = strSBS & "10"
                                    Case "0100" 'Verwaltung
                                        strSBS = strSBS & "55"
                                End Select


                            Case "KStExport"
                                intErrNr = 4359

                                intErrNr = 4360
                        End Select
                    End If

                    ' Every definition adds a separator, and data lines keep the last one. With
                    ' three definitions a line reads "a;b;c;", while the header reads "a;b;c".
                    strSBS = strSBS & ";"
                    intErrNr = 4361
                    .MoveNext()

                Loop Until .EOF

                intErrNr = 4362
                ' PrintLine writes the finished line with a line break; one line per tblPTemp row.
                PrintLine(intFile, strSBS)

                intErrNr = 4363
            End With

            intErrNr = 4364
            ' Counts written lines for the progress bar and for the final message.
            lngZeile += 1

            frmLohnEx1.ProgressBar1.Value = lngZeile
            intErrNr = 4365
            rstSbSa.MoveNext()
        Loop

        intErrNr = 4366
        ' Both recordsets are closed here on the normal path only.
        rstSbSa.Close()

        intErrNr = 4367
        rstSBS.Close()

        intErrNr = 4368
        FileClose(intFile)

        frmLohnEx1.ProgressBar1.Visible = False
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & lngZeile & " Datensätze erfolgreich exportiert."
        ' DoEvents lets the form repaint the progress bar and message before control returns.
        System.Windows.Forms.Application.DoEvents()

        fktStOutputSBS = 0
        Exit Function

' Shows the last field text, the error description and the step number, then closes the file
' number.
ERR_fktSBSOutput:

        varErg = MsgBox(strSBSFeld & vbCr & Err.Description & vbCr & "Fehler-ID=" & intErrNr, MsgBoxStyle.Exclamation, strVersion)
        FileClose(intFile)
    End Function

    ''' <summary>
    ''' Writes the fixed-width movement data file. rstAbrechnungsdaten must be open and movable to
    ''' its first record. It must have persnr, Fil, every column named in strLeistung, and
    ''' Zuschlagslohn, azs31, PGLohn, ProdStunden and UnprodStunden. It is left at EOF and not
    ''' closed. The return value is the step number after an error and 0 on every other path, so
    ''' callers cannot tell a cancel or a missing permission from success by it.
    ''' </summary>
    Function fktAbrBSyncSBS(ByRef mdb As PayrollDatabase, ByRef rstAbrechnungsdaten As Recordset, ByVal strTTG As String, ByRef strLeistung() As String, ByVal lngJahr As Integer, ByVal intMonat As Short) As Short

        ' Scratch value that holds each field in turn before it is scaled and formatted.
        Dim dblMultiplikator As Double
        Dim dblTrans As Double
        Dim dblWert As Double
        ' Signed product of hours, rate and factor. It only decides whether a line is written
        ' (non-zero) and the sign digit ("0" for positive, "1" for negative).
        Dim dblWert2 As Double
        Dim varErg As Object
        Dim varLeistung As Object
        ' Result of fktPermission. Any positive value ends the function before anything is
        ' exported.
        Dim intPermission As Integer
        Dim intErrNr As Short
        Dim lngZeilen As Integer
        Dim intFile As Integer
        Dim lngFil As Integer
        Dim lngPersNr As Integer
        Dim objRegExp As RegExp.Engine
        Dim regRegistry As RegistryKey
        Dim rstLohnarten As Recordset
        Dim rstLohn As Recordset
        Dim rstLohnZeiten As Recordset
        Dim strSBSFeld As String
        Dim strOutputDir As String
        Dim strOutputFile As String
        Dim strStunden As String
        Dim strSatz As String
        Dim strFaktor As String
        Dim strFirma As String
        Dim strLizenz As String
        Dim strInfo1 As String
        Dim strInfo2 As String
        Dim strLohnart As String
        Dim strZeile As String
        Dim strSQL As String

        strFirma = ""
        rstLohnarten = New Recordset
        rstLohnZeiten = New Recordset
        objRegExp = New RegExp.Engine
        strLizenz = ""
        intPermission = 0
        strStunden = ""
        strSatz = ""
        strFaktor = ""
        rstLohn = New Recordset

        ' Initialisierung des Fehlerhandlers
        On Error GoTo ERR_fktAbrBSyncSBS
        intErrNr = 16300

        ' The license value is the Algorithmus of the tblLohnarten row with LaBez 'Lizenz'. A
        ' missing row counts as "0", and a non-numeric value is passed as 0.
        strSQL = "SELECT Algorithmus FROM tblLohnarten WHERE LaBez='Lizenz';"
        rstLohnarten.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If rstLohnarten.EOF Then
            strLizenz = "0"
        Else
            strLizenz = rstLohnarten.Fields(0).Value.ToString
        End If
        rstLohnarten.Close()

        intErrNr = 16001
        If IsNumeric(strLizenz) Then
            intPermission = fktPermission(CInt(strLizenz))
        Else
            intPermission = fktPermission(0)
        End If
        If intPermission > 0 Then
            Exit Function
        End If

        intErrNr = 16002
        ' The branch used for the INI lookup comes from StdFil here, not from StammFil.
        lngFil = mdb.StdFil

        intErrNr = 16303
        With UpgradeSupport.Pit_COM_DLL_1FileSystem_definst
            ' Same INI lookup as in the master data export, but a missing company number falls
            ' back to "00000". That value also appears in the file name.
            varErg = .GetIniKey(Format(lngFil, "000000"), "Firmennummer", My.Application.Info.DirectoryPath & "\SBS.INI")
            If varErg & "" = "" Then
                varErg = MsgBox("Die Firmennummer für '" & Format(lngFil, "000000") & "' ist nicht festgelegt." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\SBS.INI).", MsgBoxStyle.Critical, strVersion)
                strFirma = "00000"
            Else
                strFirma = varErg
            End If
        End With

        intErrNr = 16304
        regRegistry = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", False)
        If regRegistry Is Nothing Then
            strOutputDir = "C:\TEMP"
        Else
            strOutputDir = regRegistry.GetValue("LastOutputDir")
            regRegistry.Close()
        End If

        With UpgradeSupport.Pit_COM_DLL_1Dialogs_definst
            ' The default file name is "BWA" plus the company number, so company "123" suggests
            ' "BWA123.DAT".
            varErg = .FileSaveDialog(0, False, "DAT", "Bewegungsdatenexport SBS", strOutputDir, "BWA" & strFirma & ".DAT")
        End With

        varErg = objRegExp.Replace(CStr(varErg), "*.", "\1")

        ' An empty path is treated as a cancel and returns 0 with a status message.
        If varErg & "" = "" Then
            frmLohnEx1.ctlMsg.Text = "Bewegungsdatenexport (SBS) abgebrochen."
            fktAbrBSyncSBS = 0
            Exit Function
        Else
            frmLohnEx1.ctlMsg.Text = "Bewegungsdatenexport (SBS)" & vbNewLine & vbNewLine
        End If

        strOutputFile = Trim(varErg)

        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(strOutputFile) Then
            Kill(strOutputFile)
        End If

        ' The chosen directory is stored before the row count is checked, so it is saved even when
        ' no rows follow.
        regRegistry = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", True)
        If regRegistry Is Nothing Then
            ' Key existiert noch nicht; neu anlegen
            regRegistry = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\\LohnEx")
        End If
        regRegistry.SetValue("LastOutputDir", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, strOutputFile)) 'Nur Directory holen
        regRegistry.Close()

        intErrNr = 16305
        ' With StdCount 0 the function ends after a message, before any file is opened.
        lngZeilen = mdb.StdCount

        ' Abbruch, wenn keine Daten vorhanden sind
        If lngZeilen = 0 Then
            varErg = MsgBox("Es sind keine Daten eingelesen worden.", MsgBoxStyle.Information, strVersion)
            Exit Function
        End If

        intErrNr = 16306
        intFile = FreeFile
        intErrNr = 16307
        FileOpen(intFile, strOutputFile, OpenMode.Output)

        intErrNr = 16308
        ' Both tables are read once and then narrowed per employee and per wage type with Filter,
        ' instead of a new query for each row.
        strSQL = "SELECT * FROM tblLohnarten;"
        rstLohnarten.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        intErrNr = 16309
        strSQL = "SELECT * FROM tblLohn;"
        rstLohn.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        intErrNr = 16311
        ' The progress maximum comes from StammCount, while the loop runs over the billing rows.
        ' The Math.Min at the end of each pass keeps Value within range.
        lngZeilen = mdb.StammCount
        frmLohnEx1.ProgressBar1.Maximum = lngZeilen
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True

        intErrNr = 16312
        lngZeilen = 0
        rstAbrechnungsdaten.MoveFirst()

        Do Until rstAbrechnungsdaten.EOF
            intErrNr = 16313
            ' CInt rejects a persnr or Fil that does not convert, and the handler then stops the
            ' export.
            lngPersNr = CInt(rstAbrechnungsdaten.Fields("persnr").Value)
            lngFil = CInt(rstAbrechnungsdaten.Fields("Fil").Value)

            intErrNr = 16314
            ' MAleist01, 11, 12 and 16 are read from the first row this filter leaves. An employee
            ' with no tblLohn row for persnr and Fil is reported, and these rates count as 0.
            rstLohn.Filter = "persnr=" & lngPersNr & " AND Fil=" & lngFil
            If rstLohn.EOF Then frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Für den Mitarbeiter " & lngPersNr & " sind keine Stundenlöhne eingelesen!" & vbCrLf

            intErrNr = 16315
            ' Each entry is a column name in the billing rows and also the Algorithmus key in
            ' tblLohnZeiten, so it must exist in both places.
            For Each varLeistung In strLeistung
                intErrNr = 16316
                ' Wage type lines are built only for non-zero billing values. The tblLohnZeiten
                ' part below runs for every entry, zero or not.
                If rstAbrechnungsdaten.Fields(varLeistung).Value <> 0 Then
                    intErrNr = 16318
                    ' Wage type key: strTTG, a slash, the column name and "S0". With strTTG "L"
                    ' and column "X" the filter looks for "L/XS0". Every matching tblLohnarten row
                    ' produces its own line.
                    strLohnart = strTTG & "/" & varLeistung & "S0"
                    rstLohnarten.Filter = "Algorithmus='" & strLohnart & "'"
                    If rstLohnarten.EOF Then
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strLohnart & " ist in webOpti.PM nicht definiert!" & vbCrLf
                    Else
                        intErrNr = 16319
                        Do Until rstLohnarten.EOF
                            intErrNr = 16320
                            ' LAMand must be numeric, or a message names the missing external wage
                            ' type. TransA must be numeric, or a message names the missing
                            ' multiplier. A TransA of 0 skips the row without a message.
                            If IsNumeric(rstLohnarten.Fields("LAMand").Value) Then
                                If IsNumeric(rstLohnarten.Fields("TransA").Value) Then
                                    intErrNr = 16321
                                    If rstLohnarten.Fields("TransA").Value <> 0 Then
                                        intErrNr = 16322
                                        strInfo1 = ""
                                        strInfo2 = ""
                                        dblMultiplikator = 0
                                        If rstLohnarten.Fields("TransA").Value & "" = "" Then
                                            dblTrans = 0
                                        Else
                                            dblTrans = NZD(rstLohnarten.Fields("TransA").Value, 0)
                                        End If

                                        intErrNr = 16323
                                        ' Line prefix: two-digit year, two-digit month, "00",
                                        ' six-digit persnr and the last three digits of LAMand.
                                        ' Year 2024, month 3, persnr 1234 and LAMand 7 give
                                        ' "240300001234007", which is 15 characters.
                                        strZeile = ""
                                        strZeile &= Right(Format(lngJahr, "0000"), 2)
                                        strZeile &= Format(intMonat, "00")
                                        strZeile &= "00"
                                        strZeile &= Format(lngPersNr, "000000")
                                        strZeile &= Right(Format(CInt(rstLohnarten.Fields("LAMand").Value), "000"), 3)

                                        intErrNr = 16324
                                        ' BS is text compared with numeric cases, so with Option
                                        ' Strict Off the value is converted, and "05" matches case
                                        ' 5. The cases differ only in where hours and rate come
                                        ' from.
                                        Select Case rstLohnarten.Fields("BS").Value.ToString
                                            ' Hours are taken from the wage type column and the
                                            ' rate from MAleist01, or 0 when the employee has no
                                            ' tblLohn row. Hours 7.5, rate 12.34 and TransA 150
                                            ' give "00000750", "00001234" and "00015000", with a
                                            ' positive product and so sign "0".
                                            Case 1, 5
                                                intErrNr = 16325
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16326
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields(varLeistung).Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    dblWert = If(rstLohn.EOF, 0, CDbl(rstLohn.Fields("MAleist01").Value))
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strSatz = Format(dblWert, "00000000")
                                                    dblWert = dblTrans / 100
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 10000)
                                                    strFaktor = Format(dblWert, "00000000")
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' Same as cases 1 and 5, but the rate is MAleist16.
                                            Case 6, 7
                                                intErrNr = 16327
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16328
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields(varLeistung).Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    dblWert = If(rstLohn.EOF, 0, CDbl(rstLohn.Fields("MAleist16").Value))
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strSatz = Format(dblWert, "00000000")
                                                    dblWert = dblTrans / 100
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 10000)
                                                    strFaktor = Format(dblWert, "00000000")
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' The rate comes from the billing row's Zuschlagslohn
                                            ' column, not from tblLohn.
                                            Case 9, 10
                                                intErrNr = 16329
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16330
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields(varLeistung).Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields("Zuschlagslohn").Value)
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strSatz = Format(dblWert, "00000000")
                                                    dblWert = dblTrans / 100
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 10000)
                                                    strFaktor = Format(dblWert, "00000000")
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' The rate comes from the billing row's azs31 column.
                                            Case 18, 19
                                                intErrNr = 16331
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16332
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields(varLeistung).Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields("azs31").Value)
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strSatz = Format(dblWert, "00000000")
                                                    dblWert = dblTrans / 100
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 10000)
                                                    strFaktor = Format(dblWert, "00000000")
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' The rate comes from the billing row's PGLohn column.
                                            Case 11, 12
                                                intErrNr = 16333
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16334
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields(varLeistung).Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields("PGLohn").Value)
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strSatz = Format(dblWert, "00000000")
                                                    dblWert = dblTrans / 100
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 10000)
                                                    strFaktor = Format(dblWert, "00000000")
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' The roles are swapped here: hours come from
                                            ' ProdStunden, and the wage type column's own value is
                                            ' the rate.
                                            Case 8
                                                intErrNr = 16335
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16336
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields("ProdStunden").Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    dblWert = NZD(rstAbrechnungsdaten.Fields(varLeistung).Value, 0)
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strSatz = Format(dblWert, "00000000")
                                                    dblWert = dblTrans / 100
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 10000)
                                                    strFaktor = Format(dblWert, "00000000")
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' Like case 8, but hours come from UnprodStunden.
                                            Case 13
                                                intErrNr = 16337
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16338
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields("UnprodStunden").Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    dblWert = NZD(rstAbrechnungsdaten.Fields(varLeistung).Value, 0)
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strSatz = Format(dblWert, "00000000")
                                                    dblWert = dblTrans / 100
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 10000)
                                                    strFaktor = Format(dblWert, "00000000")
                                                    intErrNr = 16336
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' Hours only. Rate and factor are written as zeros,
                                            ' and the product is the hours, so the hours alone
                                            ' decide the sign and whether a line is written.
                                            Case 2, 3
                                                intErrNr = 16339
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16340
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields(varLeistung).Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    strSatz = "00000000"
                                                    strFaktor = "00000000"
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' Same hours-only layout as cases 2 and 3.
                                            Case 0, 4
                                                intErrNr = 16341
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16342
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields(varLeistung).Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    strSatz = "00000000"
                                                    strFaktor = "00000000"
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' The rate is the sum of MAleist01 and MAleist11 from
                                            ' the employee's tblLohn row, or 0 when there is none.
                                            Case 14, 15
                                                intErrNr = 16343
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16344
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields(varLeistung).Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    dblWert = If(rstLohn.EOF, 0, CDec(rstLohn.Fields("MAleist01").Value + rstLohn.Fields("MAleist11").Value))
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strSatz = Format(dblWert, "00000000")
                                                    dblWert = dblTrans / 100
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 10000)
                                                    strFaktor = Format(dblWert, "00000000")
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' The rate is the sum of MAleist16 and MAleist12, or 0
                                            ' when there is no tblLohn row.
                                            Case 16, 17
                                                intErrNr = 16345
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLeistung).Value) Then
                                                    intErrNr = 16346
                                                    dblWert = CDbl(rstAbrechnungsdaten.Fields(varLeistung).Value)
                                                    dblWert2 = dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strStunden = Format(dblWert, "00000000")
                                                    dblWert = If(rstLohn.EOF, 0, CDec(rstLohn.Fields("MAleist16").Value + rstLohn.Fields("MAleist12").Value))
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 100)
                                                    strSatz = Format(dblWert, "00000000")
                                                    dblWert = dblTrans / 100
                                                    dblWert2 *= dblWert
                                                    dblWert = Math.Abs(dblWert * 10000)
                                                    strFaktor = Format(dblWert, "00000000")
                                                Else
                                                    dblWert2 = 0
                                                End If
                                            ' An unknown key writes no line, because the product
                                            ' is 0, and adds a message naming the wage type.
                                            Case Else
                                                dblWert2 = 0
                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strLohnart & " hat einen unbekannten Buchungsschlüssel!" & vbCrLf
                                        End Select

                                        intErrNr = 16347
                                        ' A zero product writes nothing. So non-zero hours with a
                                        ' rate of 0 also produce no line. Hours, rate and factor
                                        ' are written as absolute values; the sign goes in its own
                                        ' digit.
                                        If dblWert2 <> 0 Then
                                            strZeile = strZeile & IIf(dblWert2 >= 0, "0", "1")
                                            strZeile &= strStunden
                                            strZeile &= strSatz
                                            strZeile &= strFaktor
                                            ' Fixed tail after the three value fields: zero-filled
                                            ' fields, two spaces, "E", six zeros and 57 spaces.
                                            ' That gives 150 characters per line, as long as no
                                            ' value needs more than eight digits. Larger values
                                            ' make the line longer.
                                            strZeile &= "00000000"
                                            strZeile &= "00000000"
                                            strZeile &= "000000000000"
                                            strZeile &= "000000000000"
                                            strZeile &= "000"
                                            strZeile &= "0"
                                            strZeile &= Space(2)
                                            strZeile &= "E"
                                            strZeile &= "000000"
                                            intErrNr = 16351
                                            strZeile &= Space(57)
                                            strZeile = strZeile
                                            intErrNr = 16348
                                            PrintLine(intFile, strZeile)
                                            intErrNr = 16349
                                        End If
                                    End If
                                Else
                                    intErrNr = 16350
                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strLohnart & " hat keine Angabe im Feld 'Multiplikator'!" & vbCrLf
                                End If
                            Else
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strLohnart & " hat keine Angabe im Feld 'Lohnart extern'!" & vbCrLf
                            End If
                            intErrNr = 16351
                            ' Moves within the filtered wage type rows. The loop ends at the end
                            ' of the filter, not of the table.
                            rstLohnarten.MoveNext()
                        Loop
                    End If
                End If

                intErrNr = 16352
                ' Hours from tblLohnZeiten for this employee, branch and column, summed per
                ' Lohnstufe and Basislohn. Each group can produce its own line, with GesStunden as
                ' hours and Basislohn as rate.
                strSQL = "SELECT Lohnstufe, SUM(Stunden) AS GesStunden, Basislohn FROM tblLohnZeiten WHERE (persnr=" & lngPersNr & ") AND (Fil=" & lngFil & ") AND (Algorithmus='" & Replace(varLeistung, "'", "''") & "') GROUP BY Lohnstufe, Basislohn;"
                intErrNr = 16353
                rstLohnZeiten.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                intErrNr = 16354
                If Not rstLohnZeiten.EOF Then
                    Do
                        ' A group whose summed hours are not numeric is skipped without a message.
                        If IsNumeric(rstLohnZeiten.Fields(1).Value) Then
                            intErrNr = 16355
                            strLohnart = strTTG & "/" & varLeistung & "S0"
                            ' The filter is set again for each group, because the inner loop
                            ' leaves the filtered set at EOF.
                            rstLohnarten.Filter = "Algorithmus='" & strLohnart & "'"
                            If rstLohnarten.EOF Then
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strLohnart & " ist in Opti.PM nicht definiert!" & vbCrLf
                            Else
                                intErrNr = 16356
                                Do Until rstLohnarten.EOF
                                    ' A non-numeric LAMand skips the row without a message in this
                                    ' block.
                                    If IsNumeric(rstLohnarten.Fields("LAMand").Value) Then
                                        intErrNr = 16357
                                        If IsNumeric(rstLohnarten.Fields("TransA").Value) Then
                                            intErrNr = 16358
                                            If rstLohnarten.Fields("TransA").Value <> 0 Then
                                                intErrNr = 16359
                                                strInfo1 = ""
                                                strInfo2 = ""
                                                dblMultiplikator = 0

                                                intErrNr = 16360
                                                If rstLohnarten.Fields("TransA").Value & "" = "" Then
                                                    dblTrans = 0
                                                Else
                                                    dblTrans = NZD(rstLohnarten.Fields("TransA").Value, 0)
                                                End If

                                                intErrNr = 16361
                                                If dblTrans <> 0 Then
                                                    dblWert2 = rstLohnZeiten.Fields(1).Value * Math.Sign(dblTrans)
                                                Else
                                                    dblWert2 = 0
                                                End If

                                                intErrNr = 16362
                                                strZeile = ""
                                                strZeile &= Right(Format(lngJahr, "0000"), 2)
                                                strZeile &= Format(intMonat, "00")
                                                strZeile &= "00"
                                                strZeile &= Format(lngPersNr, "000000")
                                                strZeile &= Right(Format(CInt(rstLohnarten.Fields("LAMand").Value), "000"), 3)

                                                intErrNr = 16363
                                                ' Hours come from field 1 (GesStunden) and the rate
                                                ' from field 2 (Basislohn). Hours 8, Basislohn 15.5
                                                ' and TransA 100 give "00000800", "00001550" and
                                                ' "00010000".
                                                dblWert = NZ(rstLohnZeiten.Fields(1).Value, 0)
                                                dblWert2 = dblWert
                                                dblWert = Math.Abs(dblWert * 100)
                                                strStunden = Format(dblWert, "00000000")
                                                dblWert = NZ(rstLohnZeiten.Fields(2).Value, 0)
                                                dblWert2 *= dblWert
                                                dblWert = Math.Abs(dblWert * 100)
                                                strSatz = Format(dblWert, "00000000")
                                                ' As in the first block, TransA is divided by 100:
                                                ' TransA 150 is written as "00015000".
                                                dblWert = dblTrans / 100
                                                dblWert2 *= dblWert
                                                dblWert = Math.Abs(dblWert * 10000)
                                                strFaktor = Format(dblWert, "00000000")

                                                intErrNr = 16364
                                                ' Same rule and layout as in the first block: no
                                                ' line for a zero product, and the sign digit is "1"
                                                ' for a negative product.
                                                If dblWert2 <> 0 Then
                                                    strZeile = strZeile & IIf(dblWert2 >= 0, "0", "1")
                                                    strZeile &= strStunden
                                                    strZeile &= strSatz
                                                    strZeile &= strFaktor
                                                    strZeile &= "00000000"
                                                    strZeile &= "00000000"
                                                    strZeile &= "000000000000"
                                                    strZeile &= "000000000000"
                                                    strZeile &= "000"
                                                    strZeile &= "0"
                                                    strZeile &= Space(2)
                                                    strZeile &= "E"
                                                    strZeile &= "000000"
                                                    intErrNr = 16365
                                                    strZeile &= Space(57)
                                                    strZeile = strZeile
                                                    intErrNr = 16366
                                                    PrintLine(intFile, strZeile)
                                                    intErrNr = 16367
                                                End If
                                            End If
                                        Else
                                            intErrNr = 16368
                                            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strLohnart & " hat keine Angabe im Feld 'Multiplikator'!" & vbCrLf
                                        End If
                                    End If
                                    rstLohnarten.MoveNext()
                                Loop
                            End If
                        End If
                        rstLohnZeiten.MoveNext()
                    Loop Until rstLohnZeiten.EOF
                End If

                intErrNr = 16369
                ' The recordset is closed for each column name, because the same object is opened
                ' again with the next query.
                rstLohnZeiten.Close()
            Next

            intErrNr = 16370
            lngZeilen += 1
            ' Math.Min keeps Value within the StammCount maximum even when there are more billing
            ' rows than that count.
            frmLohnEx1.ProgressBar1.Value = Math.Min(lngZeilen, frmLohnEx1.ProgressBar1.Maximum)
            rstAbrechnungsdaten.MoveNext()
        Loop

        frmLohnEx1.ProgressBar1.Visible = False

        intErrNr = 16372
        ' The two tables opened here and the output file are closed on the normal path. The
        ' caller's recordset stays open at EOF.
        rstLohn.Close()
        intErrNr = 16372
        rstLohnarten.Close()
        FileClose(intFile)

        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Die Übernahmedatei " & strOutputFile & " (SBS Bewegungsdaten) wurde bereitgestellt." & vbCrLf
        Exit Function

ERR_fktAbrBSyncSBS:

        ' The handler closes the file and returns the step number, so a failure while opening
        ' tblLohn returns 16309.
        varErg = MsgBox(strSBSFeld & vbCr & Err.Description & vbCr & "Fehler-ID=" & intErrNr, MsgBoxStyle.Exclamation, strVersion)
        FileClose(intFile)
        fktAbrBSyncSBS = intErrNr
    End Function
End Module
