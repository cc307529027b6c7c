' Builds a comma-separated export file of employee master data from the staging table tblPTemp.
' The layout comes from the template table tblSageCL: each template row names one source column
' (OPTIFeld), a format type (Typ) and an optional length, and rows are grouped into output lines
' by lfdSatznummer. The function reads month and year from the form, asks for a target file
' through a save dialog and remembers its directory in the registry. It then writes, for each
' staged employee, one line per template line number, starting at 0. Progress, per-employee status
' and the final count go to frmLohnEx1; the database path and the dialog caption come from the
' module-level strMDBFile and strVersion.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module SageKhkClExport

    ''' <summary>
    ''' Every path that reaches a Return hands back 0, including cancelling the dialog. Results
    ''' reach the user only through the output file and the form's message box and progress bar.
    ''' </summary>
    Function fktStOutputSageKHKCL() As Object

        Dim varTemp As Object
        Dim clsMDB As PayrollDatabase
        Dim rsSageCL As New ADODB.Recordset
        Dim rsLohn As New ADODB.Recordset
        Dim rsVWL As New ADODB.Recordset
        Dim rsTemp As New ADODB.Recordset
        Dim rsLohnarten As New ADODB.Recordset
        Dim regX As RegExp.Engine
        Dim regSubKey As Microsoft.Win32.RegistryKey

        Dim i As Short

        Dim lAnzahlSatzIn As Integer
        Dim lFile As Integer
        Dim lSatzMonat As Integer
        Dim lSatzJahr As Integer
        Dim lAnzahlExport As Integer
        Dim lPersNr As Integer
        Dim lFiliale As Integer
        Dim strFilterCriteria As String
        Dim strString As String
        Dim strOptiField As String
        Dim intLenContent As Short

        Dim strOutputDir As String
        Dim strFileName As String

        clsMDB = New PayrollDatabase
        regX = New RegExp.Engine

        ' The connection opened here is shared by all five recordsets below. It is closed at the
        ' end, and also on the cancel path before the early return.
        clsMDB.ConInit(strMDBFile, "<DB_PASSWORD>")

        frmLohnEx1.ctlMsg.Text = ""

        ' The branch number is used only as the INI section name for template rows of type "I",
        ' padded to six digits.
        lFiliale = clsMDB.StammFil()
        'Anzahl Datensätze Stammdatei ermitteln
        lAnzahlSatzIn = clsMDB.StammCount()

        varTemp = frmLohnEx1.ctlMonat.Text
        ' A non-numeric month or year only shows a message; execution continues and the variable
        ' stays 0.
        If IsNumeric(varTemp) Then
            lSatzMonat = CInt(varTemp)
        Else
            varTemp = MsgBox("Bitte geben Sie den Monat an!", MsgBoxStyle.Information, strVersion)
        End If
        varTemp = frmLohnEx1.ctlJahr.Text
        If IsNumeric(varTemp) Then
            lSatzJahr = CInt(varTemp)
        Else
            varTemp = MsgBox("Bitte geben Sie das Jahr an!", MsgBoxStyle.Information, strVersion)
        End If

        'Objekt erzeugen
        strString = "SELECT * FROM tblSageCL;"
        ' Static cursors let the template be re-filtered and walked again for every employee
        ' without re-querying.
        rsSageCL.Open(strString, clsMDB.conMDB, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        strString = "SELECT * FROM tblPTemp;"
        rsTemp.Open(strString, clsMDB.conMDB, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        strString = "SELECT * FROM tblLohn;"
        rsLohn.Open(strString, clsMDB.conMDB, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        strString = "SELECT * FROM tblVWL;"
        rsVWL.Open(strString, clsMDB.conMDB, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        strString = "SELECT * FROM tblLohnarten;"
        rsLohnarten.Open(strString, clsMDB.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        ' The employee loop below is a Do ... Loop While, so its body runs once before any EOF
        ' test. This check keeps it from reading persnr on an empty staging table.
        If rsTemp.EOF Then
            varTemp = MsgBox("Es sind keine Daten eingelesen worden.", MsgBoxStyle.Information, strVersion)
        Else

            'Variante Speicherort abfragen
            regSubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", False)

            ' If the registry key does not exist yet, the dialog starts in C:\TEMP; otherwise it
            ' starts in the directory stored after the last export.
            If regSubKey Is Nothing Then
                strOutputDir = "C:\TEMP"
            Else
                strOutputDir = regSubKey.GetValue("LastOutputDir")
                regSubKey.Close()
            End If

            varTemp = UpgradeSupport.Pit_COM_DLL_1Dialogs_definst.FileSaveDialog(0, False, "DIF", "Stammdatenexport Sage KHK CL", strOutputDir, "KHK_STAMM.DIF")
            'Check for empty String (Cancel in Dialog)
            varTemp = regX.Replace(CStr(varTemp), "*.", "\1")

            ' Appending "" turns a Nothing or Null dialog result into an empty string, so
            ' cancelling is caught here before any file is created.
            If (varTemp & "") = "" Then
                frmLohnEx1.ctlMsg.Text = "Stammdatenexport (KHK CL) abgebrochen."
                clsMDB.ConClose()
                Return 0
            Else
                frmLohnEx1.ctlMsg.Text = "Stammdatenexport (KHK CL)" & vbCrLf & vbCrLf
            End If

            strFileName = Trim(varTemp)

            ' save last dir in registry
            regSubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", True)

            ' The key is opened writable, and created if this is the first export, so the chosen
            ' location is offered again next time.
            If (regSubKey Is Nothing) Then
                regSubKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\\LohnEx")
            End If
            regSubKey.SetValue("LastOutputDir", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, strFileName))
            regSubKey.Close()

            'Vorhandene Datei löschen
            If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(strFileName) Then
                ' Any existing file with the chosen name is deleted before it is reopened for
                ' output, so the export never appends to an older run.
                Kill(strFileName)
            End If

            'File öffnen
            lFile = FreeFile()
            FileOpen(lFile, strFileName, OpenMode.Output)

            ' The bar's maximum comes from StammCount, while its value counts the rows actually
            ' exported from tblPTemp.
            frmLohnEx1.ProgressBar1.Maximum = lAnzahlSatzIn
            frmLohnEx1.ProgressBar1.Value = 0
            frmLohnEx1.ProgressBar1.Visible = True

            lAnzahlExport = 0

            Do
                ' A number above six digits only adds an error text to the message box; the
                ' employee's lines are still written.
                lPersNr = rsTemp.Fields.Item("persnr").Value
                If lPersNr > 999999 Then frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Personalnummer " & lPersNr & " nicht zulässig (max. 6 Stellen)!"

                ' The same template rows are reused for every employee; only the Filter changes,
                ' so nothing in the template is consumed.
                With rsSageCL
                    i = 0
                    Do
                        'Zum Stamm gehörende Datenzeilen lesen
                        strFilterCriteria = "lfdSatznummer=" & CStr(i) & " AND StammBew = 'S'"
                        ' Setting a new Filter repositions rsSageCL to the first matching row. That is
                        ' what lets each line start from its first field.
                        .Filter = strFilterCriteria
                        ' An empty filter result means this employee has no more lines, and the
                        ' loop moves on to the next staged row.
                        If .EOF Then Exit Do
                        'Zeilen aufbereiten und ausgeben
                        strString = Chr(34) & .Fields.Item("SageSatzart").Value & Chr(34) & ","

                        ' Each template row matching the current line number becomes one field, in
                        ' the order the filtered recordset returns them. The SageSatzart value of
                        ' the first matching row opens the line as a quoted record type.
                        Do
                            strOptiField = .Fields.Item("OPTIFeld").Value
                            Select Case .Fields.Item("Typ").Value
                                Case "T"
                                    ' Type "T" writes text trimmed of spaces. A numeric non-zero
                                    ' Laenge truncates it, so with Laenge 3 the value " Meier "
                                    ' becomes "Mei". A Laenge of 0 or an empty source gives an
                                    ' empty quoted field, and a non-numeric Laenge keeps the full
                                    ' trimmed text.
                                    If rsTemp.Fields.Item(strOptiField).Value & "" <> "" Then
                                        If IsNumeric(.Fields.Item("Laenge").Value) Then
                                            intLenContent = CShort(.Fields.Item("Laenge").Value)
                                            If intLenContent <> 0 Then
                                                strString = strString & Chr(34) & Left(Trim(rsTemp.Fields.Item(strOptiField).Value), intLenContent) & Chr(34)
                                            Else
                                                strString = strString & Chr(34) & Chr(34) '""
                                            End If
                                        Else
                                            strString = strString & Chr(34) & Trim(rsTemp.Fields.Item(strOptiField).Value) & Chr(34)
                                        End If
                                    Else
                                        strString = strString & Chr(34) & Chr(34) '""
                                    End If
                                Case "N"
                                    ' For "N", "F1" and "F2", a non-numeric source adds no quotes
                                    ' at all, so the field is just the separating comma. "F1" and
                                    ' "F2" pass 1 and 2 as the second argument to fktNumDot.
                                    If IsNumeric(rsTemp.Fields.Item(strOptiField).Value) Then
                                        strString = strString & Chr(34) & rsTemp.Fields.Item(strOptiField).Value & Chr(34)
                                    End If
                                Case "F1"
                                    If IsNumeric(rsTemp.Fields.Item(strOptiField).Value) Then
                                        strString = strString & Chr(34) & fktNumDot(CDbl(rsTemp.Fields.Item(strOptiField).Value), 1) & Chr(34)
                                    End If
                                Case "F2"
                                    If IsNumeric(rsTemp.Fields.Item(strOptiField).Value) Then
                                        strString = strString & Chr(34) & fktNumDot(CDbl(rsTemp.Fields.Item(strOptiField).Value), 2) & Chr(34)
                                    End If
                                Case "D"
                                    If rsTemp.Fields.Item(strOptiField).Value & "" <> "" Then
                                        ' Valid dates are written as eight digits: day and month
                                        ' padded to two, then the year to four. A non-date value
                                        ' of "u" or "U" is written as the fixed literal below, and
                                        ' anything else becomes an empty quoted field.
                                        If IsDate(rsTemp.Fields.Item(strOptiField).Value) Then
                                            strString = strString & Chr(34) & _
                                                VB6.Format(Day(rsTemp.Fields.Item(strOptiField).Value), "00") & _
                                                VB6.Format(Month(rsTemp.Fields.Item(strOptiField).Value), "00") & _
                                                VB6.Format(Year(rsTemp.Fields.Item(strOptiField).Value), "0000") & _
                                                Chr(34)
                                        Else
                                            If UCase(rsTemp.Fields.Item(strOptiField).Value) = "U" Then
                                                strString = strString & Chr(34) & "31122049" & Chr(34)
                                            Else
                                                strString = strString & Chr(34) & Chr(34) '""
                                            End If
                                        End If
                                    Else
                                        strString = strString & Chr(34) & Chr(34) '""
                                    End If
                                Case "B"
                                    ' Zero gives "0" and any other value gives "1".
                                    If rsTemp.Fields.Item(strOptiField).Value = 0 Then
                                        strString = strString & Chr(34) & "0" & Chr(34)
                                    Else
                                        strString = strString & Chr(34) & "1" & Chr(34)
                                    End If

                                ' Type "L" always writes an empty quoted field, whatever the
                                ' source holds.
                                Case "L"
                                    strString = strString & Chr(34) & Chr(34) '""
                                Case "I"
                                    ' The INI lookup uses the padded branch number as the section
                                    ' and OPTIFeld as the key, reading KHKCL.INI from the
                                    ' application directory. It is read once to test for a value
                                    ' and again to write it.
                                    If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(lFiliale, "000000"), strOptiField, My.Application.Info.DirectoryPath & "\KHKCL.INI") & "" <> "" Then
                                        strString = strString & Chr(34) & UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(lFiliale, "000000"), strOptiField, My.Application.Info.DirectoryPath & "\KHKCL.INI") & Chr(34)
                                    Else
                                        strString = strString & Chr(34) & Chr(34) '""
                                    End If
                                Case Else
                                    'Besondere (nicht direkt in Optifeld stehende) Inhalte
                                    '----------------------------------------------------------
                                    Select Case .Fields.Item("OPTIFeld").Value
                                        Case "persnr"
                                            ' Personnel numbers are zero-padded to six digits,
                                            ' matching the six-digit limit checked above.
                                            strString = strString & Chr(34) & VB6.Format(rsTemp.Fields.Item(strOptiField).Value, "000000") & Chr(34)
                                        Case "kinder"
                                            If IsNumeric(rsTemp.Fields.Item(strOptiField).Value) Then
                                                ' The child count is multiplied by ten before
                                                ' formatting, so 1.5 children is passed to fktNumDot
                                                ' as 15.
                                                strString = strString & Chr(34) & fktNumDot(CDbl(rsTemp.Fields.Item(strOptiField).Value * 10), 1) & Chr(34)
                                            Else
                                                strString = strString & Chr(34) & Chr(34) '""
                                            End If
                                        Case "famstand"
                                            'Familienstand
                                            'OptiWert    MGL-Export
                                            '1 = verh              VH (verheiratet)
                                            '2 = led               NV (nicht verheiratet)
                                            '3 = gesch           NV
                                            '4 = verw             NV
                                            '5 = aufgel Ehe   NV
                                            Select Case rsTemp.Fields.Item("famstand").Value
                                                Case 1
                                                    strString = strString & Chr(34) & "VH" & Chr(34)
                                                Case Else
                                                    strString = strString & Chr(34) & "NV" & Chr(34)
                                            End Select
                                        Case "Religion"
                                            'Konfession
                                            'OptiWert    MGL-Export
                                            'A = ev                   EV
                                            'B = rk                   RK
                                            'C = sons                Blank
                                            Select Case rsTemp.Fields.Item("konfess").Value & ""
                                                Case "A"
                                                    strString = strString & Chr(34) & "EV" & Chr(34)
                                                Case "B"
                                                    strString = strString & Chr(34) & "RK" & Chr(34)
                                                Case Else
                                                    strString = strString & Chr(34) & Chr(34) '""
                                            End Select
                                        Case "Religion Ehepartner"
                                            'Konfession
                                            'OptiWert    MGL-Export
                                            'A = ev                   EV
                                            'B = rk                   RK
                                            'C = sons                Blank
                                            Select Case rsTemp.Fields.Item("konfesse").Value & ""
                                                Case "A"
                                                    strString = strString & Chr(34) & "EV" & Chr(34)
                                                Case "B"
                                                    strString = strString & Chr(34) & "RK" & Chr(34)
                                                Case Else
                                                    strString = strString & Chr(34) & Chr(34) '""
                                            End Select

                                        Case "BG-Gefahrenklasse"
                                            ' A tber value of exactly "g" gives "0"; anything
                                            ' else, including an empty value, gives "1".
                                            Select Case rsTemp.Fields.Item("tber").Value & ""
                                                Case "g"
                                                    strString = strString & Chr(34) & "0" & Chr(34)
                                                Case Else
                                                    strString = strString & Chr(34) & "1" & Chr(34)
                                            End Select
                                        Case "KV-Beitragsgruppe"
                                            '            Teile-String:    1.= KV,     2.=RV,     3.=AV,   4.=PV
                                            If Len(rsTemp.Fields.Item("sv").Value & "") = 4 Then
                                                strString = strString & Chr(34) & Mid(rsTemp.Fields.Item("sv").Value, 1, 1) & Chr(34)
                                            Else
                                                strString = strString & Chr(34) & Chr(34) '""
                                            End If
                                        Case "RV-Beitragsgruppe"
                                            '            Teile-String:    1.= KV,     2.=RV,     3.=AV,   4.=PV
                                            If Len(rsTemp.Fields.Item("sv").Value & "") = 4 Then
                                                strString = strString & Chr(34) & Mid(rsTemp.Fields.Item("sv").Value, 2, 1) & Chr(34)
                                            Else
                                                strString = strString & Chr(34) & Chr(34) '""
                                            End If
                                        Case "AV-Beitraggruppe"
                                            '            Teile-String:    1.= KV,     2.=RV,     3.=AV,   4.=PV
                                            If Len(rsTemp.Fields.Item("sv").Value & "") = 4 Then
                                                strString = strString & Chr(34) & Mid(rsTemp.Fields.Item("sv").Value, 3, 1) & Chr(34)
                                            Else
                                                strString = strString & Chr(34) & Chr(34) '""
                                            End If
                                        Case "PV-Beitragsgruppe"
                                            '            Teile-String:    1.= KV,     2.=RV,     3.=AV,   4.=PV
                                            If Len(rsTemp.Fields.Item("sv").Value & "") = 4 Then
                                                strString = strString & Chr(34) & Mid(rsTemp.Fields.Item("sv").Value, 4, 1) & Chr(34)
                                            Else
                                                strString = strString & Chr(34) & Chr(34) '""
                                            End If
                                        Case "Entgeltart"
                                            'Typen:
                                            '       L = Lohn
                                            '       A = Lohn 5 Arbeitstage
                                            '       G = Gehalt
                                            Select Case rsTemp.Fields.Item("ttg").Value & ""
                                                Case "L", "A"
                                                    strString = strString & Chr(34) & "S" & Chr(34)
                                                Case "G"
                                                    strString = strString & Chr(34) & "M" & Chr(34)
                                            End Select
                                        Case "Tätigkeitsschlüssel"
                                            '            Teile-String:    1. u. 2.-6.= Allgemein, Tarif-Art
                                            If Len(rsTemp.Fields.Item("kz").Value & "") >= 3 Then
                                                strString = strString & Chr(34) & Left(rsTemp.Fields.Item("kz").Value, 3) & rsTemp.Fields.Item("B1").Value & rsTemp.Fields.Item("B2").Value & Chr(34)
                                            Else
                                                strString = strString & Chr(34) & Chr(34) '""
                                            End If
                                    End Select

                            End Select
                            ' Every field, including the last, gets a trailing comma; the last one
                            ' is removed after the loop.
                            strString = strString & ","
                            .MoveNext()
                            ' MoveNext past the last filtered template row ends the line; the next
                            ' Filter assignment brings the cursor back into range.
                            If .EOF Then Exit Do
                        Loop

                        'Komma am Ende abschneiden
                        strString = Left(strString, Len(strString) - 1)
                        PrintLine(lFile, strString)
                        i = i + 1
                    Loop
                End With

                ' Each employee is reported as OK once all of their lines are written, whatever
                ' errors were noted for them above.
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & VB6.Format(lPersNr, "000000") & " OK" & vbCrLf
                lAnzahlExport = lAnzahlExport + 1
                frmLohnEx1.ProgressBar1.Value = lAnzahlExport
                rsTemp.MoveNext()
            Loop While Not rsTemp.EOF

            ' The file is only opened and closed inside this branch, so an empty staging table
            ' creates no file.
            FileClose(lFile)
        End If

        ' All five recordsets are closed before the connection they were opened on.
        rsLohnarten.Close()

        rsVWL.Close()
        rsLohn.Close()
        rsTemp.Close()
        rsSageCL.Close()

        clsMDB.ConClose()

        frmLohnEx1.ProgressBar1.Visible = False
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & lAnzahlExport & " Datensätze erfolgreich exportiert."
        ' Lets the form repaint the final message and hidden progress bar before control returns.
        System.Windows.Forms.Application.DoEvents()
        Return 0
    End Function

End Module
