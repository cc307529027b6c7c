' Writes a semicolon-separated import text file of payroll master data: a fixed [Allgemein]
' header, record layouts taken from the mapping table tblLuG, a [Mandant] selector and one
' [Mitarbeiter] block per tblPTemp row. ExportMasterData does it in one pass: it opens the
' database, reads month, year and options from frmLohnEx1 and asks for a target file. Then, per
' employee, it walks the tblLuG rows for record numbers 10–69, 70 and 80–83 and fills each field
' from tblPTemp, tblPAustritt, tblLohn, tblVWL, tblLohnarten or LuG.INI. The error handler reports
' the checkpoint value lng.
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB

Partial Class PayrollExporter
	
	''' <summary>
	''' strTyp picks the tblLuG mapping rows for the per-employee records 10–69 through the StammBew
	''' filter, while records 70 and 80–83 use the fixed values L and V. The function returns an
	''' empty string when the connection cannot be opened, and 0 after a cancelled dialog or a
	''' finished export. On the error path the result is left unset. Progress and outcome are
	''' reported only through frmLohnEx1.ctlMsg, its progress bar and message boxes.
	''' </summary>
	Public Function ExportMasterData(ByVal strTyp As String) As Object
		
		Dim lngRecCount As Integer
		Dim intYear, intMonth As Integer
		Dim varBatch, varPersNr As Object
		Dim varMand As Object
		Dim i, s As Integer
		Dim strSatz As String
		Dim varTyp As Object
		Dim varFeld As Object
		Dim varTab As Object
		' Holds the pending MM/YYYY; prefix set by a GueltigAb mapping row. The next field in the
		' same record line is written after it, and it is cleared after every other field.
		Dim varZ1Ok As String
		Dim varNeuanlage As Object
		Dim datVar As Date
		Dim varDatei As Object
		Dim ausz, bTest As Boolean
		Dim strDateiname As String
		Dim lngSaetze As Integer
		' Counts the employer VWL amounts already written for the current employee. At 0 the next
		' Betrag AG-Leistung field takes vwl_AG, at 1 it takes vwl_AG2, and from 2 on nothing is
		' written there.
		Dim MonatsAnzahl As Short
		Dim LohnMandant As String

        Dim mdb As PayrollDatabase

        Dim rsstamm As ADODB.Recordset
        Dim rspersAT As ADODB.Recordset
        Dim rsperslohn As ADODB.Recordset
        Dim rspersvwl As ADODB.Recordset
        Dim rslohnarten As ADODB.Recordset

        Dim rpersnummern As ADODB.Recordset

        Dim objRe As New RegExp.Engine
        Dim regPath As Microsoft.Win32.RegistryKey

		Dim strSQL As String
		Dim lngF As Integer

		' lngMand first holds the firm number from StammFil and is later overwritten with each
		' employee's Fil, so INI lookups inside the employee loop use the employee's own section.
		Dim lngPers, lngMand As Integer
		Dim strDaten As String

		Dim strOutputDir As String

		' Checkpoint number set before each step. The error handler shows it as Fehler-ID and
		' compares it with 1120 to decide whether the connection still needs closing.
		Dim lng As Integer
		
        ' All recordsets are created up front. Five are opened once below and later narrowed with
        ' Filter, while rspersAT is reopened with a new query for every employee.
        rsstamm = New ADODB.Recordset
        rpersnummern = New ADODB.Recordset
        rspersAT = New ADODB.Recordset
        rsperslohn = New ADODB.Recordset
        rspersvwl = New ADODB.Recordset
        rslohnarten = New ADODB.Recordset
		
		mdb = New PayrollDatabase
		
		' From here on any runtime error jumps to ErrorHandle, which closes the output file number
		' and, while lng is below 1120, the connection.
		On Error GoTo ErrorHandle
		
		lng = 1000
		
		' A positive result from ConInit means the connection could not be opened. The method then
		' returns an empty string instead of 0 and does nothing else.
		If mdb.ConInit(strMDBFile, "<DB_PASSWORD>") > 0 Then
			ExportMasterData = ""
			Exit Function
		End If
		
		lng = 1001
		frmLohnEx1.ctlMsg.Text = ""
		
		lng = 1002
		lngMand = mdb.StammFil()
		' The INI section name is the firm number padded to six digits, so 42 gives 000042. Its
		' key Mandantennummer holds the number written into the [Mandant] block.
		LohnMandant = Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(lngMand, "000000"), "Mandantennummer", My.Application.Info.DirectoryPath & "\LuG.INI")
		' A missing or empty key only shows a critical message. The export still runs and writes
		' 2;0 as the Mandant selector.
		If LohnMandant & "" = "" Then
			LohnMandant = MsgBox("Die Mandantennummer für '" & VB6.Format(lngMand, "000000") & "' ist nicht festgelegt." & Chr(13) & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\LuG.INI).", MsgBoxStyle.Critical, strVersion)
			varMand = 0
		Else
			varMand = LohnMandant
		End If
		
		lng = 1003
		' The count returned here becomes the progress bar maximum once the employee loop starts.
		lngRecCount = mdb.StammCount()
		
		lng = 1004
		varBatch = frmLohnEx1.ctlMonat.Text
        ' A non-numeric month only shows a message. intMonth then keeps its default of zero and
        ' the export continues with that value; the year below is handled the same way.
        If IsNumeric(varBatch) Then
            intMonth = CInt(varBatch)
        Else
            varBatch = MsgBox("Bitte geben Sie den Monat an!", MsgBoxStyle.Information, strVersion)
        End If

		lng = 1005
		varBatch = frmLohnEx1.ctlJahr.Text
        If IsNumeric(varBatch) Then
            intYear = CInt(varBatch)
        Else
            varBatch = MsgBox("Bitte geben Sie das Jahr an!", MsgBoxStyle.Information, strVersion)
        End If


		lng = 1006
			
		' Ordering by lfdSatznummer and then Reihenfolge fixes the order of fields within every
		' generated line, because each line is built by walking the filtered rows in cursor order.
		strSQL = "SELECT * FROM tblLuG ORDER BY lfdSatznummer, Reihenfolge;"
		rsstamm.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
			
		lng = 1007
		' tblPTemp supplies one row per employee to export and most field values; the mapping rows
		' name its columns directly.
		strSQL = "SELECT * FROM tblPTemp;"
		rpersnummern.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
		
		lng = 1008
		' tblLohn, tblVWL and tblLohnarten are read once and narrowed later with Filter, per
		' employee or per wage-type algorithm, instead of being queried again each time.
		strSQL = "SELECT * FROM tblLohn;"
		rsperslohn.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
		
		lng = 1009
		strSQL = "SELECT * FROM tblVWL;"
		rspersvwl.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
		
		lng = 1010
		strSQL = "SELECT * FROM tblLohnarten;"
		rslohnarten.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)


			
		lng = 1011
		' With no employee rows the whole export body is skipped: no file dialog and no output
		' file. The final message then reports a count of 0.
		If rpersnummern.EOF Then
			varPersNr = MsgBox("Es sind keine Daten eingelesen worden.", MsgBoxStyle.Information, strVersion)
		Else
		
		lng = 1012
		' Option 1 creates every employee as new and option 2 selects every employee as existing.
		' Option 3 decides per employee from GedrucktAV.
		If frmLohnEx1.ctlNA1.Checked = True Then
			varNeuanlage = 1
		ElseIf frmLohnEx1.ctlNA2.Checked = True Then 
			varNeuanlage = 2
		Else 
			varNeuanlage = 3
		End If
		
		lng = 1013
		
		' The last chosen output folder is kept under HKEY_CURRENT_USER, and with no key the
		' dialog starts in C:\TEMP. If the key exists without LastOutputDir, strOutputDir becomes "".
		regPath = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", False)
		If regPath Is Nothing Then
			strOutputDir = "C:\TEMP"
		Else
			strOutputDir = CStr(regPath.GetValue("LastOutputDir"))
			regPath.Close()
		End If
		
		' The dialog proposes LUG_STAMM.TXT in the remembered folder. An empty result is treated
		' as a cancel below.
		varDatei = Pit_COM_DLL_1Dialogs_definst.FileSaveDialog(, , "TXT", "Stammdatenexport Datev L&G", strOutputDir, "LUG_STAMM.TXT")
		
		varDatei = objRe.Replace(varDatei, "*.", "\1")
		' Appending an empty string turns a Nothing or Null result into an empty string, so one
		' test covers a cancelled dialog; the connection is closed and 0 returned.
		If varDatei & "" = "" Then
			frmLohnEx1.ctlMsg.Text = "Stammdatenexport (L&G) abgebrochen."
			mdb.ConClose()
			ExportMasterData = 0
			Exit Function
		End If
		
		frmLohnEx1.ctlMsg.Text = "Stammdatenexport (L&G)" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		strDateiname = Trim(varDatei)
		' The key is reopened writable and created when absent. LastOutputDir is then set from
		' SplitPath(5, ...) of the chosen file, which is the value the next run reads to start the
		' dialog.
		regPath = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", True)
		If regPath Is Nothing Then
			regPath = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\\LohnEx")
		End If
		regPath.SetValue("LastOutputDir", Pit_COM_DLL_1FileSystem_definst.SplitPath(5, strDateiname))
		regPath.Close()
		' An existing file with that name is deleted before the file is opened for output.
		If Pit_COM_DLL_1FileSystem_definst.FileExists(strDateiname) Then
			Kill(strDateiname)
		End If
			
		lng = 1014
		' FreeFile returns an unused file number, and every PrintLine below writes one line to it.
		lngF = FreeFile()
		FileOpen(lngF, strDateiname, OpenMode.Output)
			
		lng = 1015
		' These settings must agree with how values are written below: fields separated by
		' semicolons, text wrapped in single quotes, dates as DD.MM.YYYY and # as comment sign.
		PrintLine(lngF, "[Allgemein]")
		PrintLine(lngF, "Ziel=LuG")
		PrintLine(lngF, "VersionImportDatei=14.8")
		' Any text other than kurz in ctlProtokoll yields the long protocol setting.
		If frmLohnEx1.ctlProtokoll.Text = "kurz" Then
			PrintLine(lngF, "Protokollart=kurz")
		Else
			PrintLine(lngF, "Protokollart=lang")
		End If
		PrintLine(lngF, "Kommentarzeichen=#")
		PrintLine(lngF, "Feldtrennzeichen=;")
		PrintLine(lngF, "Zahlenkomma=,")
		PrintLine(lngF, "Stringbegrenzer='")
		PrintLine(lngF, "Kombifeldbegrenzer=(")
		PrintLine(lngF, "Datumsformat=TT.MM.JJJJ")
		
		PrintLine(lngF, "[Satzbeschreibung]")
		' Record types 2, 3 and 4 are fixed: 2 selects the Mandant, 3 creates an employee with
		' number, names, entry date and first month, and 4 selects an existing employee. They
		' match the lines written in the [Mandant] and [Mitarbeiter] blocks below.
		PrintLine(lngF, "2;MandantSel;Mandantennummer")
		PrintLine(lngF, "3;MitarbeiterNeu;Mitarbeiternummer;Name;Vorname;Eintrittsdatum;ErsterAbzurechnenderMonat")
        PrintLine(lngF, "4;MitarbeiterSel;Mitarbeiternummer")

		lng = 1016

        ' Each header line describes one record number from tblLuG: its LUGSatznummer, the mask
        ' name from the first row, then the LUGFeld of every row with that lfdSatznummer. For
        ' example, three rows with fields A, B and C give Satz;Maske;A;B;C once the last semicolon
        ' is cut off.
        With rsstamm
            'Mandantenkopfsatz ausgeben

            For s = 10 To 69
                lng = 1017
                strSatz = "lfdSatznummer=" & s

                ' Setting Filter narrows the recordset to one record number and places the cursor
                ' on its first match. Clearing it at the end restores the full table for the next
                ' number.
                .Filter = strSatz

                lng = 1018

                ' The first number in the range without rows ends the range, so record numbers
                ' must be contiguous from 10; rows after a gap never reach the header.
                If .EOF = True Then
                    Exit For
                End If

                .MoveFirst()


                strDaten = .Fields.Item("LUGSatznummer").Value & ";"
                strDaten = strDaten & .Fields.Item("LUGMaskenname").Value & ";"
                strDaten = strDaten & .Fields.Item("LUGFeld").Value & ";"

                ' The first row has already supplied its LUGFeld above, so the loop advances
                ' before reading each further field.
                Do
                    .MoveNext()

                    If .EOF = True Then
                        Exit Do
                    End If
                    strDaten = strDaten & .Fields.Item("LUGFeld").Value & ";"

                Loop

                ' Every field was followed by a semicolon; cutting the last character leaves
                ' separators only between fields.
                strDaten = Left(strDaten, Len(strDaten) - 1)
                PrintLine(lngF, strDaten)

                .Filter = ""

            Next s

            'Mitarbeiterkopfsatz/Mitarbeiterzeitkonto/Abteilung 03/04/05 ausgeben

            lng = 1019

            ' Record numbers 70–79 are described the same way and stop at their first missing
            ' number. These header loops take every row of a number, whatever its StammBew.
            For s = 70 To 79

                lng = 1020

                strSatz = "lfdSatznummer=" & s

                .Filter = strSatz

                If .EOF = True Then
                    Exit For
                End If

                .MoveFirst()

                strDaten = .Fields.Item("LUGSatznummer").Value & ";"
                strDaten = strDaten & .Fields.Item("LUGMaskenname").Value & ";"
                strDaten = strDaten & .Fields.Item("LUGFeld").Value & ";"

                Do

                    .MoveNext()


                    If .EOF = True Then
                        Exit Do
                    End If


                    strDaten = strDaten & .Fields.Item("LUGFeld").Value & ";"

                Loop

                strDaten = Left(strDaten, Len(strDaten) - 1)
                PrintLine(lngF, strDaten)

                .Filter = ""

            Next s

            lng = 1021

            ' Range 80–83 holds the layouts that the VWL lines written per contract further down
            ' refer to.
            For s = 80 To 83

                lng = 1022

                strSatz = "lfdSatznummer=" & s

                .Filter = strSatz

                If .EOF = True Then
                    Exit For
                End If

                .MoveFirst()

                strDaten = .Fields.Item("LUGSatznummer").Value & ";"
                strDaten = strDaten & .Fields.Item("LUGMaskenname").Value & ";"
                strDaten = strDaten & .Fields.Item("LUGFeld").Value & ";"

                Do

                    .MoveNext()


                    If .EOF = True Then
                        Exit Do
                    End If


                    strDaten = strDaten & .Fields.Item("LUGFeld").Value & ";"

                Loop

                strDaten = Left(strDaten, Len(strDaten) - 1)
                PrintLine(lngF, strDaten)

                .Filter = ""

            Next s

        End With

		lng = 1023
		' The Mandant block selects the target firm with record type 2. varMand is the INI value,
		' or 0 when none was configured.
		PrintLine(lngF, "[Mandant]")
		PrintLine(lngF, "2;" & varMand)
		
		' The bar advances by one per exported employee, measured against the StammCount result.
		frmLohnEx1.ProgressBar1.Maximum = lngRecCount
		frmLohnEx1.ProgressBar1.Value = 0
		frmLohnEx1.ProgressBar1.Visible = True

		lng = 1024
        lngSaetze = 0

        ' The employee loop is entered only when tblPTemp has at least one row, so Loop Until can
        ' test EOF after the first pass.
        With rpersnummern
            Do
                lng = 1025

                ' CInt raises an error for a Null or non-numeric persnr or Fil. That ends the
                ' export through ErrorHandle with Fehler-ID 1025.
                lngPers = CInt(.Fields.Item("persnr").Value)
                lngMand = CInt(.Fields.Item("Fil").Value)


                lng = 1026
                ' Both values are integers, so the concatenated SQL holds only digits. The
                ' departure recordset may be empty, and the cases below test it with EOF before
                ' reading it.
                strSQL = "SELECT * FROM tblPAustritt WHERE persnr=" & lngPers & " AND Fil=" & lngMand & ";"
                rspersAT.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)


                lng = 1027
                ' Each employee starts a new [Mitarbeiter] section, followed by either a create
                ' line or a select line.
                PrintLine(lngF, "[Mitarbeiter]")

                Select Case varNeuanlage


                    Case 1
                        ausz = True


                    Case 2
                        ausz = False

                    Case 3

                        ' With option 3, GedrucktAV equal to 0 means the employee is only
                        ' selected; any other value creates the employee.
                        If .Fields.Item("GedrucktAV").Value = 0 Then


                            ausz = False
                        Else


                            ausz = True
                        End If
                End Select

                lng = 1028

                If ausz = False Then

                    lng = 1029
                    ' An empty format pattern writes the number as plain digits, so 123 gives
                    ' 4;123.
                    PrintLine(lngF, "4;" & VB6.Format(lngPers, ""))
                    ' Each employee appends a progress note marked Bestand or Neuanlage to ctlMsg.
                    ' DoEvents lets the form repaint during the long loop.
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Personalnummer: " & lngPers & " (Bestand)..."
                    System.Windows.Forms.Application.DoEvents()

                Else

                    lng = 1030
                    ' Builds 3;number;'name';'vorname';entry date;first month. An empty name or
                    ' first name leaves its field empty but keeps the separator, so later fields
                    ' keep their positions.
                    strDaten = "3;" & VB6.Format(lngPers, "") & ";"

                    If .Fields.Item("name").Value & "" <> "" Then
                        strDaten = strDaten & "'" & Trim(.Fields.Item("name").Value) & "'"
                    End If

                    strDaten = strDaten & ";"

                    If .Fields.Item("vorname").Value & "" <> "" Then
                        strDaten = strDaten & "'" & Trim(.Fields.Item("vorname").Value) & "'"
                    End If

                    strDaten = strDaten & ";"

                    ' An entry date on day 5 of month 4 gives 05.04.YYYY followed by 04/YYYY as
                    ' the first month to process. Without a valid entry date both fields are left
                    ' out, and after trimming the line ends with the first name.
                    If IsDate(.Fields.Item("ein").Value) Then
                        strDaten = strDaten & VB6.Format(Day(.Fields.Item("ein").Value), "00") & "." & VB6.Format(Month(.Fields.Item("ein").Value), "00") & "." & VB6.Format(Year(.Fields.Item("ein").Value), "0000")
                        strDaten = strDaten & ";"

                        datVar = .Fields.Item("ein").Value
                        strDaten = strDaten & VB6.Format(Month(datVar), "00") & "/" & VB6.Format(Year(datVar), "0000")

                        strDaten = strDaten & ";"
                    End If


                    ' Removes the separator left after the last appended field.
                    strDaten = Left(strDaten, Len(strDaten) - 1)
                    PrintLine(lngF, strDaten)

                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Personalnummer: " & lngPers & " (Neuanlage)..."
                    System.Windows.Forms.Application.DoEvents()

                End If

                lng = 1031


                ' Records 10–69 for this employee. Only mapping rows whose StammBew equals strTyp
                ' are used, and each record number becomes one line starting with its
                ' LUGSatznummer.
                With rsstamm


                    lng = 1032
                    ' varZ1Ok starts empty for each employee, so a GueltigAb prefix never carries
                    ' over from the previous one.
                    varZ1Ok = ""

                    For s = 10 To 69

                        lng = 1033
                        ' Single quotes in strTyp are doubled so the filter expression stays a
                        ' valid string literal.
                        strSatz = "lfdSatznummer=" & s & " AND StammBew = '" & Replace(strTyp, "'", "''") & "'"

                        .Filter = strSatz

                        lng = 1034


                        ' As in the header, the first missing record number ends the loop. No
                        ' explicit MoveFirst is needed because setting Filter already places the
                        ' cursor on the first match.
                        If .EOF = True Then
                            Exit For
                        End If

                        strDaten = .Fields.Item("LUGSatznummer").Value & ";"


                        Do

                            lng = 1035
                            ' Mapping rows with an empty OPTIFeld add nothing, not even a
                            ' separator, so they take no position in the output line.
                            If .Fields.Item("OPTIFeld").Value & "" <> "" Then
                                ' A GueltigAb row writes nothing itself. It stores MM/YYYY plus a
                                ' semicolon in varZ1Ok, and the next field puts that prefix in
                                ' front of its value. With month 3 and a following konfess of A,
                                ' the line gains 03/YYYY;'ev'; and the year is written in full
                                ' because the 00 pattern only pads to two digits.
                                If .Fields.Item("OPTIFeld").Value = "GueltigAb" Then

                                    varZ1Ok = VB6.Format(intMonth, "00") & "/" & VB6.Format(intYear, "00") & ";"


                                Else

                                    varTyp = .Fields.Item("OPTIFeld").Value
                                    Select Case varTyp

                                        Case "Abrechnungsmonat"

                                            lng = 1036
                                            ' Abrechnungsmonat writes the export month as MM/YYYY
                                            ' and does not use varZ1Ok.
                                            strDaten = strDaten & VB6.Format(intMonth, "00") & "/" & VB6.Format(intYear, "00")


                                        Case "GueltigAbKW"

                                            lng = 1037
                                            ' GueltigAbKW writes the result of fktAllKW for the
                                            ' fktMonatBeg value of the export month, padded to two
                                            ' digits, followed by the year.
                                            strDaten = strDaten & VB6.Format(PMBAS2Misc_definst.fktAllKW(fktMonatBeg(intYear, intMonth)), "00") & "/" & VB6.Format(intYear, "00")


                                        Case "geschl"

                                            lng = 1038
                                            ' The geschl value is written lowercased and quoted.
                                            ' An empty value adds nothing apart from the separator
                                            ' appended after the Select.
                                            If rpersnummern.Fields.Item("geschl").Value & "" <> "" Then
                                                strDaten = strDaten & "'" & LCase(rpersnummern.Fields.Item("geschl").Value) & "'"
                                            End If


                                        Case "ttg"

                                            lng = 1039
                                            ' ttg L or A writes 0 and G writes 1. Any other value,
                                            ' including an empty one, writes only the extra
                                            ' semicolon for a pending GueltigAb prefix.
                                            varFeld = rpersnummern.Fields.Item("ttg").Value & ""
                                            If (varFeld = "L") OrElse (varFeld = "A") Then
                                                strDaten = strDaten & varZ1Ok & "0"
                                            ElseIf varFeld = "G" Then 
                                                strDaten = strDaten & varZ1Ok & "1"
                                            Else 
                                                ' This pattern recurs in most cases. When a
                                                ' GueltigAb prefix is pending but there is no value,
                                                ' one semicolon replaces the skipped date, so the
                                                ' empty date and the empty value each keep their own
                                                ' position.
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "konfess"

                                            lng = 1040
                                            ' konfess A gives 'ev' and B gives 'rk'. konfesse
                                            ' below uses the same mapping for its own column.
                                            varTyp = rpersnummern.Fields.Item("konfess").Value & ""
                                            If varTyp = "A" Then
                                                strDaten = strDaten & varZ1Ok & "'ev'"
                                            ElseIf varTyp = "B" Then 
                                                strDaten = strDaten & varZ1Ok & "'rk'"
                                            Else 
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "konfesse"

                                            lng = 1041
                                            varTyp = rpersnummern.Fields.Item("konfesse").Value & ""
                                            If varTyp = "A" Then
                                                strDaten = strDaten & varZ1Ok & "'ev'"
                                            ElseIf varTyp = "B" Then 
                                                strDaten = strDaten & varZ1Ok & "'rk'"
                                            Else 
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "famstand"

                                            lng = 1042
                                            If rpersnummern.Fields.Item("famstand").Value & "" <> "" Then


                                                ' A non-empty famstand of 1 is written as
                                                ' 'verheiratet'; other numeric values such as 0 or 2
                                                ' are written as 'ledig'.
                                                varTyp = rpersnummern.Fields.Item("famstand").Value
                                                If varTyp = 1 Then
                                                    strDaten = strDaten & varZ1Ok & "'verheiratet'"
                                                Else 
                                                    strDaten = strDaten & varZ1Ok & "'ledig'"
                                                End If
                                            Else 
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "sv1"

                                            lng = 1043
                                            ' sv1 to sv4 split a four-character sv value into
                                            ' single characters, so 1234 gives 1, 2, 3 and 4. A
                                            ' value of another length adds only the GueltigAb
                                            ' semicolon, and an empty value adds nothing here.
                                            If rpersnummern.Fields.Item("sv").Value & "" <> "" Then
                                                If Len(CStr(rpersnummern.Fields.Item("sv").Value)) = 4 Then
                                                    strDaten = strDaten & varZ1Ok & Mid(rpersnummern.Fields.Item("sv").Value, 1, 1)
                                                Else 
                                                    If varZ1Ok <> "" Then
                                                        strDaten = strDaten & ";"
                                                    End If
                                                End If
                                            End If


                                        Case "sv2"

                                            lng = 1044
                                            If rpersnummern.Fields.Item("sv").Value & "" <> "" Then
                                                If Len(CStr(rpersnummern.Fields.Item("sv").Value)) = 4 Then
                                                    strDaten = strDaten & varZ1Ok & Mid(rpersnummern.Fields.Item("sv").Value, 2, 1)
                                                Else 
                                                    If varZ1Ok <> "" Then
                                                        strDaten = strDaten & ";"
                                                    End If
                                                End If
                                            End If

                                        Case "sv3"

                                            lng = 1045
                                            If rpersnummern.Fields.Item("sv").Value & "" <> "" Then
                                                If Len(CStr(rpersnummern.Fields.Item("sv").Value)) = 4 Then
                                                    strDaten = strDaten & varZ1Ok & Mid(rpersnummern.Fields.Item("sv").Value, 3, 1)
                                                Else 
                                                    If varZ1Ok <> "" Then
                                                        strDaten = strDaten & ";"
                                                    End If
                                                End If
                                            End If

                                        Case "sv4"

                                            lng = 1046
                                            If rpersnummern.Fields.Item("sv").Value & "" <> "" Then
                                                If Len(CStr(rpersnummern.Fields.Item("sv").Value)) = 4 Then
                                                    strDaten = strDaten & varZ1Ok & Mid(rpersnummern.Fields.Item("sv").Value, 4, 1)
                                                Else 
                                                    If varZ1Ok <> "" Then
                                                        strDaten = strDaten & ";"
                                                    End If
                                                End If
                                            End If


                                        Case "kz"

                                            lng = 1047
                                            ' kz takes the first three characters and is skipped
                                            ' when shorter than three, so 12345 gives 123.
                                            If Len(rpersnummern.Fields.Item("kz").Value & "") >= 3 Then
                                                strDaten = strDaten & varZ1Ok & Left(rpersnummern.Fields.Item("kz").Value, 3)
                                            Else 
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "Entgeltgruppe"

                                            lng = 1048
                                            If rpersnummern.Fields.Item("TarName").Value & "" <> "" Then
                                                strDaten = strDaten & varZ1Ok & "'" & rpersnummern.Fields.Item("TarName").Value & "'"
                                            Else 
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "stdlohn"

                                            lng = 1049
                                            ' stdlohn adds PLohn and TarZulage and formats the sum
                                            ' with two decimals, so 12.5 and 1.25 give 13.75 with
                                            ' the current locale's decimal separator. The header
                                            ' declares that separator as a comma. This case does
                                            ' not use varZ1Ok.
                                            If (IsNumeric(rpersnummern.Fields.Item("PLohn").Value) And IsNumeric(rpersnummern.Fields.Item("TarZulage").Value)) Then

                                                strDaten = strDaten & VB6.Format(rpersnummern.Fields.Item("PLohn").Value + rpersnummern.Fields.Item("TarZulage").Value, "0.00")
                                            Else 
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "staatsname"

                                            ' staatsname adds no value; the semicolon appended
                                            ' after the Select still gives it an empty position.
                                            lng = 1050

                                        Case "Standardentlohnung"

                                            lng = 1051
                                            varFeld = rpersnummern.Fields.Item("ttg").Value & ""
                                            If (varFeld = "L") OrElse (varFeld = "A") Then
                                                strDaten = strDaten & varZ1Ok & "'Stundenlohn'"
                                            ElseIf varFeld = "G" Then 
                                                strDaten = strDaten & varZ1Ok & "'Gehalt'"
                                            Else 
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "AZModell"
                                            lng = 1052
                                            ' AZModell, Betriebsstätte and FiBuGruppe come from
                                            ' LuG.INI, in the section named after the employee's
                                            ' Fil padded to six digits. Umlagepflicht and
                                            ' Wochentage below read the fixed sections Umlagen and
                                            ' Arbeitszeit. The INI text is inserted unquoted,
                                            ' exactly as stored.
                                            strDaten = strDaten & varZ1Ok & Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(lngMand, "000000"), "Arbeitszeitkonto.Arbeitszeitmodell", My.Application.Info.DirectoryPath & "\LuG.INI")

                                        Case "GV"

                                            lng = 1053
                                            varFeld = rpersnummern.Fields.Item("ttg").Value & ""
                                            If (varFeld = "L") OrElse (varFeld = "G") Then
                                                strDaten = strDaten & varZ1Ok & "'J'"
                                            ElseIf varFeld = "A" Then 
                                                strDaten = strDaten & varZ1Ok & "'N'"
                                            Else 
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "Schwerbehindert"

                                            lng = 1054
                                            If IsNumeric(rpersnummern.Fields.Item("BehGrad").Value) Then
                                                If rpersnummern.Fields.Item("BehGrad").Value > 0 Then
                                                    strDaten = strDaten & varZ1Ok & "1"
                                                Else

                                                    If varZ1Ok <> "" Then
                                                        strDaten = strDaten & ";"
                                                    End If

                                                End If
                                            Else

                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If

                                            End If


                                        Case "Betriebsstätte"

                                            lng = 1055
                                            strDaten = strDaten & varZ1Ok & Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(lngMand, "000000"), "Organisationseinheiten.Betriebsstätte", My.Application.Info.DirectoryPath & "\LuG.INI")


                                        Case "FiBuGruppe"

                                            lng = 1056
                                            strDaten = strDaten & varZ1Ok & Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(lngMand, "000000"), "Organisationseinheiten.MitarbeitergruppeFibu", My.Application.Info.DirectoryPath & "\LuG.INI")


                                        Case "Umlagepflicht"

                                            lng = 1057
                                            strDaten = strDaten & varZ1Ok & Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format("Umlagen", ""), "Umlagepflicht", My.Application.Info.DirectoryPath & "\LuG.INI")


                                        Case "Wochentage"

                                            lng = 1058
                                            strDaten = strDaten & varZ1Ok & Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format("Arbeitszeit", ""), "Wochentage", My.Application.Info.DirectoryPath & "\LuG.INI")

                                        Case "ausz"

                                            lng = 1059
                                            ' ausz 0, 1 and 2 map to 'B', 'D' and 'S'; other
                                            ' values add only the GueltigAb semicolon.
                                            varFeld = rpersnummern.Fields.Item("ausz").Value
                                            If varFeld = 0 Then
                                                strDaten = strDaten & varZ1Ok & "'B'"
                                            ElseIf varFeld = 1 Then 
                                                strDaten = strDaten & varZ1Ok & "'D'"
                                            ElseIf varFeld = 2 Then 
                                                strDaten = strDaten & varZ1Ok & "'S'"
                                            Else 
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            End If


                                        Case "BehAb"

                                            lng = 1060
                                            ' BehAb writes the first day of the export month
                                            ' whenever BehGrad is above zero, so month 3 gives
                                            ' 01.03.YYYY.
                                            If rpersnummern.Fields.Item("BehGrad").Value > 0 Then
                                                strDaten = strDaten & varZ1Ok & VB6.Format(1, "00") & "." & VB6.Format(intMonth, "00") & "." & VB6.Format(intYear, "0000")
                                            End If


                                        Case "BehBefr"

                                            lng = 1061
                                            ' BehBefr writes the stored date only for a positive
                                            ' BehGrad. A value that is not a date adds nothing
                                            ' here.
                                            If rpersnummern.Fields.Item("BehGrad").Value > 0 Then

                                                If IsDate(rpersnummern.Fields.Item("BehBefr").Value) Then
                                                    strDaten = strDaten & varZ1Ok & VB6.Format(Day(rpersnummern.Fields.Item("BehBefr").Value), "00") & "." & VB6.Format(Month(rpersnummern.Fields.Item("BehBefr").Value), "00") & "." & VB6.Format(Year(rpersnummern.Fields.Item("BehBefr").Value), "0000")
                                                End If

                                            End If


                                        Case "BehGrad"

                                            lng = 1062
                                            ' BehGrad is written as stored when it is numeric and
                                            ' positive. Zero, negative or non-numeric values add
                                            ' only the GueltigAb semicolon.
                                            If IsNumeric(rpersnummern.Fields.Item("BehGrad").Value) Then

                                                If rpersnummern.Fields.Item("BehGrad").Value > 0 Then

                                                    strDaten = strDaten & varZ1Ok & rpersnummern.Fields.Item("BehGrad").Value
                                                Else

                                                    If varZ1Ok <> "" Then
                                                        strDaten = strDaten & ";"
                                                    End If

                                                End If

                                            Else


                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If

                                            End If

                                        Case "MAleist08"
                                            lng = 1063
                                            ' tblLohn is filtered to this employee's Fil and
                                            ' persnr, and the first matching row supplies
                                            ' MAleist08; MAleist09 below repeats this for its own
                                            ' column. The filter is set again before the wage
                                            ' lines that follow the loop.
                                            rsperslohn.Filter = "Fil=" & lngMand & " AND persnr=" & lngPers
                                            If rsperslohn.EOF Then
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            Else
                                                strDaten = strDaten & varZ1Ok & rsperslohn.Fields.Item("MAleist08").Value
                                            End If
                                        Case "MAleist09"
                                            lng = 1064
                                            rsperslohn.Filter = "Fil=" & lngMand & " AND persnr=" & lngPers
                                            If rsperslohn.EOF Then
                                                If varZ1Ok <> "" Then
                                                    strDaten = strDaten & ";"
                                                End If
                                            Else
                                                strDaten = strDaten & varZ1Ok & rsperslohn.Fields.Item("MAleist09").Value
                                            End If

                                        Case "Strukturschlüssel"

                                            lng = 1065
                                            varFeld = rpersnummern.Fields.Item("tber").Value & ""
                                            ' Only a tber of k yields '0020'; every other value,
                                            ' the empty one included, yields '0021'.
                                            If varFeld = "k" Then
                                                strDaten = strDaten & varZ1Ok & "'0020'"
                                            Else
                                                strDaten = strDaten & varZ1Ok & "'0021'"
                                            End If

                                        Case "Strasse"

                                            lng = 1066
                                            ' The address text goes through StrName here and
                                            ' through HsNr below, then is trimmed and quoted.
                                            ' Neither of these two cases uses varZ1Ok.
                                            If rpersnummern.Fields.Item("adresse").Value.ToString <> "" Then
                                                strDaten = strDaten & "'" & Trim(StrName(rpersnummern.Fields.Item("adresse").Value.ToString)) & "'"
                                            End If

                                        Case "Hausnummer"

                                            lng = 1067
                                            If rpersnummern.Fields.Item("adresse").Value.ToString <> "" Then
                                                strDaten = strDaten & "'" & Trim(HsNr(rpersnummern.Fields.Item("adresse").Value.ToString)) & "'"
                                            End If

                                        Case "Abmahnung"

                                            lng = 1068
                                            ' Reads the current tblPAustritt row for this
                                            ' employee. A non-empty DatumAbmahnung gives 'J',
                                            ' otherwise, or without such a row, 'N'.
                                            If Not rspersAT.EOF AndAlso rspersAT.Fields.Item("DatumAbmahnung").Value.ToString <> "" Then
                                                strDaten = strDaten & "'J'"
                                            Else
                                                strDaten = strDaten & "'N'"
                                            End If

                                        ' (nicht belegt) reserves a position without a value.
                                        Case "(nicht belegt)"

                                            lng = 1069
                                            If varZ1Ok <> "" Then
                                                strDaten = strDaten & ";"
                                            End If

                                        Case Else

                                            lng = 1070
                                            ' Any other OPTIFeld names a column in the table given
                                            ' by OPTITabelle, and Typ sets the format. T is quoted
                                            ' text cut to Laenge when that is a non-zero number, N
                                            ' is written as stored, and F1 and F2 get one or two
                                            ' decimals. D is written as DD.MM.YYYY, B as 'N' for 0
                                            ' and 'J' otherwise, and X writes the column name
                                            ' itself.
                                            varFeld = .Fields.Item("OPTIFeld").Value

                                            varTab = .Fields.Item("OPTITabelle").Value
                                            If varTab = "tblPTemp" Then
                                                varTyp = .Fields.Item("Typ").Value
                                                If varTyp = "T" Then

                                                    lng = 1071
                                                    If rpersnummern.Fields.Item(varFeld).Value & "" <> "" Then
                                                        If IsNumeric(.Fields.Item("Laenge").Value) Then

                                                            ' Laenge 3 and the value ' Abcdef ' give 'Abc',
                                                            ' because the value is trimmed before it is cut.
                                                            i = CShort(.Fields.Item("Laenge").Value)

                                                            If i <> 0 Then
                                                                strDaten = strDaten & varZ1Ok & "'" & Left(Trim(rpersnummern.Fields.Item(varFeld).Value), i) & "'"
                                                            Else
                                                                strDaten = strDaten & varZ1Ok & "'" & Trim(rpersnummern.Fields.Item(varFeld).Value) & "'"
                                                            End If

                                                        Else

                                                            strDaten = strDaten & varZ1Ok & "'" & Trim(rpersnummern.Fields.Item(varFeld).Value) & "'"
                                                        End If
                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If


                                                ElseIf varTyp = "N" Then

                                                    lng = 1072
                                                    If IsNumeric(rpersnummern.Fields.Item(varFeld).Value) Then
                                                        strDaten = strDaten & varZ1Ok & rpersnummern.Fields.Item(varFeld).Value
                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If


                                                ElseIf varTyp = "F1" Then

                                                    lng = 1073
                                                    If IsNumeric(rpersnummern.Fields.Item(varFeld).Value) Then
                                                        strDaten = strDaten & varZ1Ok & VB6.Format(rpersnummern.Fields.Item(varFeld).Value, "0.0")
                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If


                                                ElseIf varTyp = "F2" Then

                                                    lng = 1074
                                                    If IsNumeric(rpersnummern.Fields.Item(varFeld).Value) Then
                                                        strDaten = strDaten & varZ1Ok & VB6.Format(rpersnummern.Fields.Item(varFeld).Value, "0.00")
                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If


                                                ElseIf varTyp = "D" Then

                                                    lng = 1075
                                                    If rpersnummern.Fields.Item(varFeld).Value & "" <> "" Then

                                                        If IsDate(rpersnummern.Fields.Item(varFeld).Value) Then
                                                            strDaten = strDaten & varZ1Ok & VB6.Format(Day(rpersnummern.Fields.Item(varFeld).Value), "00") & "." & VB6.Format(Month(rpersnummern.Fields.Item(varFeld).Value), "00") & "." & VB6.Format(Year(rpersnummern.Fields.Item(varFeld).Value), "0000")

                                                        Else

                                                            ' A non-date value of U, in either case, writes the
                                                            ' fixed date literal; other non-date text adds
                                                            ' nothing.
                                                            If UCase(rpersnummern.Fields.Item(varFeld).Value) = "U" Then
                                                                strDaten = strDaten & varZ1Ok & "31.12.2049"
                                                            End If
                                                        End If
                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If

                                                ElseIf varTyp = "B" Then
                                                    lng = 1076

                                                    If rpersnummern.Fields.Item(varFeld).Value = 0 Then
                                                        strDaten = strDaten & varZ1Ok & "'N'"
                                                    Else
                                                        strDaten = strDaten & varZ1Ok & "'J'"
                                                    End If

                                                ElseIf varTyp = "X" Then
                                                    lng = 1077
                                                    strDaten = strDaten & varZ1Ok & varFeld
                                                End If
                                            ElseIf varTab = "tblPAustritt" AndAlso Not rspersAT.EOF Then
                                                varTyp = .Fields.Item("Typ").Value
                                                If varTyp = "T" Then
                                                    lng = 1078
                                                    If rspersAT.Fields.Item(varFeld).Value & "" <> "" Then
                                                        If IsNumeric(.Fields.Item("Laenge").Value) Then

                                                            i = CShort(.Fields.Item("Laenge").Value)

                                                            If i <> 0 Then
                                                                strDaten = strDaten & varZ1Ok & "'" & Left(Trim(rspersAT.Fields.Item(varFeld).Value), i) & "'"
                                                            Else
                                                                strDaten = strDaten & varZ1Ok & "'" & Trim(rspersAT.Fields.Item(varFeld).Value) & "'"
                                                            End If

                                                        Else

                                                            strDaten = strDaten & varZ1Ok & "'" & Trim(rspersAT.Fields.Item(varFeld).Value) & "'"
                                                        End If
                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If
                                                ElseIf varTyp = "N" Then

                                                    lng = 1079

                                                    If IsNumeric(rspersAT.Fields.Item(varFeld).Value) Then
                                                        strDaten = strDaten & varZ1Ok & rspersAT.Fields.Item(varFeld).Value
                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If


                                                ElseIf varTyp = "F1" Then

                                                    lng = 1080
                                                    If IsNumeric(rspersAT.Fields.Item(varFeld).Value) Then
                                                        strDaten = strDaten & varZ1Ok & VB6.Format(rspersAT.Fields.Item(varFeld).Value, "0.0")
                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If

                                                ElseIf varTyp = "F2" Then

                                                    lng = 1081
                                                    If IsNumeric(rspersAT.Fields.Item(varFeld).Value) Then
                                                        strDaten = strDaten & varZ1Ok & VB6.Format(rspersAT.Fields.Item(varFeld).Value, "0.00")
                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If


                                                ElseIf varTyp = "D" Then

                                                    lng = 1082

                                                    If rspersAT.Fields.Item(varFeld).Value & "" <> "" Then

                                                        If IsDate(rspersAT.Fields.Item(varFeld).Value) Then
                                                            strDaten = strDaten & varZ1Ok & VB6.Format(Day(rspersAT.Fields.Item(varFeld).Value), "00") & "." & VB6.Format(Month(rspersAT.Fields.Item(varFeld).Value), "00") & "." & VB6.Format(Year(rspersAT.Fields.Item(varFeld).Value), "0000")
                                                        Else

                                                            If UCase(rspersAT.Fields.Item(varFeld).Value) = "U" Then
                                                                strDaten = strDaten & varZ1Ok & "31.12.2049"
                                                            End If
                                                        End If


                                                    Else

                                                        If varZ1Ok <> "" Then
                                                            strDaten = strDaten & ";"
                                                        End If

                                                    End If

                                                ElseIf varTyp = "B" Then
                                                    lng = 1083
                                                    If rspersAT.Fields.Item(varFeld).Value = 0 Then
                                                        strDaten = strDaten & varZ1Ok & "'N'"
                                                    Else
                                                        strDaten = strDaten & varZ1Ok & "'J'"
                                                    End If

                                                ElseIf varTyp = "X" Then
                                                    lng = 1084
                                                    strDaten = strDaten & varZ1Ok & varFeld
                                                End If
                                            End If
                                    End Select
                                    lng = 1085
                                    ' Every mapping row other than GueltigAb ends with one
                                    ' semicolon and clears any pending prefix, so a GueltigAb
                                    ' value applies only to the field directly after it.
                                    varZ1Ok = ""
                                    strDaten = strDaten & ";"

                                End If

                            End If
                            lng = 1086
                            ' MoveNext walks the filtered rows of this record number in
                            ' Reihenfolge order, and reaching EOF ends the line.
                            .MoveNext()

                            If .EOF = True Then
                                Exit Do
                            End If

                        Loop
        
                        lng = 1087

                        ' Cuts the last separator and writes one line for each record number that
                        ' has mapping rows for strTyp.
                        strDaten = Left(strDaten, Len(strDaten) - 1)
                        PrintLine(lngF, strDaten)

                    Next s

                End With

                lng = 1088

                ' The wage lines need a tblLohn row for this employee and a record-70 mapping row
                ' with StammBew L. The single-pass loop lets Exit For skip the block when that
                ' mapping is missing.
                rsperslohn.Filter = "Fil=" & lngMand & " AND persnr=" & lngPers
                If Not rsperslohn.EOF Then
                    For s = 70 To 70
                        lng = 1089

                        strSatz = "lfdSatznummer=" & s & " AND StammBew='L'"

                        rsstamm.Filter = strSatz

                        If rsstamm.EOF Then
                            Exit For
                        End If

                        lng = 1090
                        varFeld = "MAleist01"

                        ' Each numeric wage column gives one line: LUGSatznummer, a fixed code,
                        ' the amount with two decimals and the export month. MAleist01, 04, 05, 06
                        ' and 07 map to 'ST01' through 'ST05' in that order, so MAleist04 of 2.5
                        ' in month 3 gives Satz;'ST02';2.50;03/YYYY. Non-numeric columns produce
                        ' no line.
                        If IsNumeric(rsperslohn.Fields.Item(CStr(varFeld)).Value) Then

                            strDaten = rsstamm.Fields.Item("LUGSatznummer").Value & ";" & "'ST01';"
                            strDaten = strDaten & (VB6.Format(rsperslohn.Fields.Item(varFeld).Value, "0.00")) & ";"
                            strDaten = strDaten & VB6.Format(intMonth, "00") & "/" & VB6.Format(intYear, "00")

                            PrintLine(lngF, strDaten)
                        End If
                        varFeld = "MAleist04"

                        lng = 1091
                        If IsNumeric(rsperslohn.Fields.Item(CStr(varFeld)).Value) Then
                            strDaten = rsstamm.Fields.Item("LUGSatznummer").Value & ";" & "'ST02';"
                            strDaten = strDaten & VB6.Format(rsperslohn.Fields.Item(varFeld).Value, "0.00") & ";"
                            strDaten = strDaten & VB6.Format(intMonth, "00") & "/" & VB6.Format(intYear, "00")

                            PrintLine(lngF, strDaten)
                        End If

                        varFeld = "MAleist05"
                        lng = 1092

                        If IsNumeric(rsperslohn.Fields.Item(CStr(varFeld)).Value) Then

                            strDaten = rsstamm.Fields.Item("LUGSatznummer").Value & ";" & "'ST03';"
                            strDaten = strDaten & VB6.Format(rsperslohn.Fields.Item(varFeld).Value, "0.00") & ";"
                            strDaten = strDaten & VB6.Format(intMonth, "00") & "/" & VB6.Format(intYear, "00")

                            PrintLine(lngF, strDaten)
                        End If
                        varFeld = "MAleist06"

                        lng = 1093
                        If IsNumeric(rsperslohn.Fields.Item(CStr(varFeld)).Value) Then

                            strDaten = rsstamm.Fields.Item("LUGSatznummer").Value & ";" & "'ST04';"
                            strDaten = strDaten & VB6.Format(rsperslohn.Fields.Item(varFeld).Value, "0.00") & ";"
                            strDaten = strDaten & VB6.Format(intMonth, "00") & "/" & VB6.Format(intYear, "00")

                            PrintLine(lngF, strDaten)
                        End If

                        varFeld = "MAleist07"
                        lng = 1094

                        If IsNumeric(rsperslohn.Fields.Item(CStr(varFeld)).Value) Then
                            strDaten = rsstamm.Fields.Item("LUGSatznummer").Value & ";" & "'ST05';"
                            strDaten = strDaten & VB6.Format(rsperslohn.Fields.Item(varFeld).Value, "0.00") & ";"
                            strDaten = strDaten & VB6.Format(intMonth, "00") & "/" & VB6.Format(intYear, "00")

                            PrintLine(lngF, strDaten)
                        End If

                    Next s
                End If

                lng = 1095
                ' Every tblVWL row of the employee is visited. MonatsAnzahl is reset here once per
                ' employee, not once per contract row.
                rspersvwl.Filter = "Fil=" & lngMand & " AND persnr=" & lngPers

                MonatsAnzahl = 0

                If Not rspersvwl.EOF Then

                    Do 'VWL
                        lng = 1096
                        ' A contract row qualifies only with a numeric LfdNr, a vwl_von date not
                        ' after fktMonatEnd of the export month, and a vwl_bis that is either no
                        ' date or not before fktMonatBeg of that month. A missing end date
                        ' therefore never excludes a row.
                        bTest = True

                        If Not IsNumeric(rspersvwl.Fields.Item("LfdNr").Value) Then
                            bTest = False
                        End If

                        If IsDate(rspersvwl.Fields.Item("vwl_von").Value) Then
                            If rspersvwl.Fields.Item("vwl_von").Value > fktMonatEnd(intYear, intMonth) Then
                                bTest = False
                            End If

                        Else
                            bTest = False

                        End If

                        If IsDate(rspersvwl.Fields.Item("vwl_bis").Value) Then
                            If rspersvwl.Fields.Item("vwl_bis").Value < fktMonatBeg(intYear, intMonth) Then
                                bTest = False
                            End If
                        End If

                        If bTest Then
                            lng = 1097

                            ' Each qualifying contract writes records 80–83 from mapping rows with
                            ' StammBew V, stopping at the first missing number.
                            For s = 80 To 83
                                lng = 1098


                                strSatz = "lfdSatznummer=" & s & " AND StammBew='V'"

                                rsstamm.Filter = strSatz

                                If rsstamm.EOF = True Then
                                    Exit For
                                End If


                                strDaten = rsstamm.Fields.Item("LUGSatznummer").Value & ";"


                                Do
                                    lng = 1099
                                    ' Unlike the master records, every mapping row here adds
                                    ' exactly one separator, even with an empty OPTIFeld. There is
                                    ' no prefix handling either: GueltigAb writes the export month
                                    ' directly.
                                    If rsstamm.Fields.Item("OPTIFeld").Value & "" <> "" Then
                                        varTyp = rsstamm.Fields.Item("OPTIFeld").Value
                                        Select Case varTyp

                                            Case "GueltigAb"
                                                lng = 1100
                                                strDaten = strDaten & VB6.Format(intMonth, "00") & "/" & VB6.Format(intYear, "00")


                                            Case "Lohnart Nettoabzug(LA-Nummer Nettoabzug)"
                                                lng = 1101
                                                ' The wage-type number comes from the first
                                                ' tblLohnarten row with Algorithmus L/VWL. When
                                                ' there is none, or LAMand is not numeric, a warning
                                                ' is appended to ctlMsg, the field stays empty and
                                                ' the export goes on.
                                                rslohnarten.Filter = "Algorithmus='L/VWL'"
                                                If rslohnarten.EOF Then
                                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Lohnart VWL Nettoabzug nicht definiert!" & Chr(13) & Chr(10)

                                                Else
                                                    If IsNumeric(rslohnarten.Fields.Item("LAMand").Value) Then
                                                        strDaten = strDaten & rslohnarten.Fields.Item("LAMand").Value
                                                    Else
                                                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Lohnart VWL Nettoabzug nicht definiert!" & Chr(13) & Chr(10)

                                                    End If
                                                End If

                                            Case "Lohnart Beitrag(LA-Nummer AG-Leistung)"
                                                lng = 1102
                                                ' The employer contribution uses the same lookup
                                                ' with Algorithmus L/VWLAG.
                                                rslohnarten.Filter = "Algorithmus='L/VWLAG'"
                                                If rslohnarten.EOF Then
                                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Lohnart VWL AG-Beitrag nicht definiert!" & Chr(13) & Chr(10)

                                                Else
                                                    If IsNumeric(rslohnarten.Fields.Item("LAMand").Value) Then
                                                        strDaten = strDaten & rslohnarten.Fields.Item("LAMand").Value
                                                    Else
                                                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Lohnart VWL AG-Beitrag nicht definiert!" & Chr(13) & Chr(10)

                                                    End If
                                                End If

                                            Case "Abr.intervall Nettoabzug"

                                                lng = 1103
                                                ' The interval, reduction and suppression fields are
                                                ' written as the fixed values M, 0 and J.
                                                strDaten = strDaten & "M"

                                            Case "Kürzung"

                                                lng = 1104
                                                strDaten = strDaten & "0"
                                            Case "Unterdrückung im Ausfallmonat"
                                                lng = 1105
                                                strDaten = strDaten & "J"

                                            Case "Betrag AG-Leistung"

                                                lng = 1106
                                                ' The first qualifying employer amount of the
                                                ' employee uses vwl_AG and the second uses vwl_AG2
                                                ' of the current row. Each is written only when its
                                                ' start column holds no date or a date not after
                                                ' fktMonatEnd. With two qualifying contracts, the
                                                ' first line gets the first row's vwl_AG and the
                                                ' second line the second row's vwl_AG2. Non-numeric
                                                ' amounts add nothing and do not advance the count.
                                                If MonatsAnzahl = 0 Then
                                                    If IsNumeric(rspersvwl.Fields.Item("vwl_AG").Value) Then
                                                        If IsDate(rspersvwl.Fields.Item("vwl_ab").Value) Then
                                                            If rspersvwl.Fields.Item("vwl_ab").Value <= fktMonatEnd(intYear, intMonth) Then
                                                                strDaten = strDaten & rspersvwl.Fields.Item("vwl_AG").Value
                                                                MonatsAnzahl = MonatsAnzahl + 1
                                                            End If

                                                        Else
                                                            strDaten = strDaten & rspersvwl.Fields.Item("vwl_AG").Value
                                                            MonatsAnzahl = MonatsAnzahl + 1
                                                        End If
                                                    End If
                                                Else
                                                    If MonatsAnzahl = 1 Then
                                                        If IsNumeric(rspersvwl.Fields.Item("vwl_AG2").Value) Then
                                                            If IsDate(rspersvwl.Fields.Item("vwl_ab2").Value) Then
                                                                If rspersvwl.Fields.Item("vwl_ab2").Value <= fktMonatEnd(intYear, intMonth) Then
                                                                    strDaten = strDaten & rspersvwl.Fields.Item("vwl_AG2").Value
                                                                    MonatsAnzahl = MonatsAnzahl + 1
                                                                End If

                                                            Else
                                                                strDaten = strDaten & rspersvwl.Fields.Item("vwl_AG2").Value
                                                                MonatsAnzahl = MonatsAnzahl + 1
                                                            End If
                                                        End If
                                                    End If
                                                End If


                                            Case Else


                                                ' Other OPTIFeld values read the named column of the
                                                ' current tblVWL row with the Typ rules used above.
                                                ' There is no X type here, and missing values add
                                                ' nothing beyond the separator.
                                                varFeld = rsstamm.Fields.Item("OPTIFeld").Value
                                                varTyp = rsstamm.Fields.Item("Typ").Value
                                                If varTyp = "T" Then

                                                    lng = 1107
                                                    If rspersvwl.Fields.Item(varFeld).Value & "" <> "" Then
                                                        If IsNumeric(rsstamm.Fields.Item("Laenge").Value) Then

                                                            i = CShort(rsstamm.Fields.Item("Laenge").Value)

                                                            If i <> 0 Then
                                                                strDaten = strDaten & "'" & Left(Trim(rspersvwl.Fields.Item(varFeld).Value), i) & "'"
                                                            Else
                                                                strDaten = strDaten & "'" & Trim(rspersvwl.Fields.Item(varFeld).Value) & "'"
                                                            End If

                                                        Else

                                                            strDaten = strDaten & "'" & Trim(rspersvwl.Fields.Item(varFeld).Value) & "'"
                                                        End If
                                                    End If


                                                ElseIf varTyp = "N" Then

                                                    lng = 1108
                                                    If IsNumeric(rspersvwl.Fields.Item(varFeld).Value) Then
                                                        strDaten = strDaten & rspersvwl.Fields.Item(varFeld).Value
                                                    End If


                                                ElseIf varTyp = "F1" Then

                                                    lng = 1109
                                                    If IsNumeric(rspersvwl.Fields.Item(varFeld).Value) Then
                                                        strDaten = strDaten & VB6.Format(rspersvwl.Fields.Item(varFeld).Value, "0.0")
                                                    End If


                                                ElseIf varTyp = "F2" Then

                                                    lng = 1110
                                                    If IsNumeric(rspersvwl.Fields.Item(varFeld).Value) Then
                                                        strDaten = strDaten & VB6.Format(rspersvwl.Fields.Item(varFeld).Value, "0.00")
                                                    End If


                                                ElseIf varTyp = "D" Then

                                                    lng = 1111
                                                    If rspersvwl.Fields.Item(varFeld).Value & "" <> "" Then

                                                        If IsDate(rspersvwl.Fields.Item(varFeld).Value) Then
                                                            strDaten = strDaten & VB6.Format(Day(CDate(rspersvwl.Fields.Item(varFeld).Value)), "00") & "." & VB6.Format(Month(CDate(rspersvwl.Fields.Item(varFeld).Value)), "00") & "." & VB6.Format(Year(CDate(rspersvwl.Fields.Item(varFeld).Value)), "0000")

                                                        Else

                                                            If UCase(rspersvwl.Fields.Item(varFeld).Value) = "U" Then
                                                                strDaten = strDaten & "31.12.2049"
                                                            End If
                                                        End If


                                                    End If

                                                ElseIf varTyp = "B" Then

                                                    lng = 1112
                                                    If rspersvwl.Fields.Item(varFeld).Value = 0 Then
                                                        strDaten = strDaten & "'N'"
                                                    Else
                                                        strDaten = strDaten & "'J'"
                                                    End If

                                                End If

                                        End Select
                                    End If
                                    lng = 1113
                                    ' One separator per mapping row, whatever the case wrote.
                                    strDaten = strDaten & ";"
                                    rsstamm.MoveNext()

                                    If rsstamm.EOF = True Then
                                        Exit Do
                                    End If

                                Loop
                                lng = 1114

                                strDaten = Left(strDaten, Len(strDaten) - 1)
                                PrintLine(lngF, strDaten)

                            Next s

                        End If 'bTest

                        lng = 1115
                        ' Moves to the employee's next contract row; the Do loop was entered only
                        ' after checking that a first one exists.
                        rspersvwl.MoveNext()
                    Loop Until rspersvwl.EOF = True
                End If

                lng = 1116
                ' rspersAT must be closed before the next employee reopens it with a new query.
                rspersAT.Close()

                lng = 1117
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK" & Chr(13) & Chr(10)
                ' lngSaetze counts finished employees and drives both the progress bar and the
                ' final message.
                lngSaetze = lngSaetze + 1
                frmLohnEx1.ProgressBar1.Value = lngSaetze
                .MoveNext()

            Loop Until .EOF = True

        End With

		lng = 1118
		' On this path the output file is closed here; on the error path the handler closes it.
		FileClose(lngF)
		
		End If
		
		lng = 1119
		' rspersAT is not in this list because each employee's copy was already closed at the end
		' of its pass.
		rslohnarten.Close()
		rspersvwl.Close()
		rsperslohn.Close()
		rpersnummern.Close()
		rsstamm.Close()
		
		' The connection is closed while lng is still 1119, so an error raised while closing still
		' reaches ConClose in the handler. Errors after lng becomes 1120 do not close it a second
		' time.
		mdb.ConClose()
		
		lng = 1120
		frmLohnEx1.ProgressBar1.Visible = False
		' Reports the number of employees written, which is 0 when tblPTemp had no rows.
		frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & lngSaetze & " Datensätze erfolgreich exportiert."
		System.Windows.Forms.Application.DoEvents()
		
		ExportMasterData = 0
		Exit Function
		
		
ErrorHandle: 
		' The handler closes the file number, closes the connection unless it was already closed,
		' and shows the error text with lng as Fehler-ID; for example, 1063 points to the
		' MAleist08 lookup. The function result stays unset on this path.
		FileClose(lngF)
		If lng < 1120 Then mdb.ConClose()
		
		varPersNr = MsgBox("Es ist ein Fehler aufgetreten." & Chr(13) & Err.Description & Chr(13) & "Fehler-ID=" & lng, MsgBoxStyle.Exclamation, strVersion)
		
	End Function

End Class
