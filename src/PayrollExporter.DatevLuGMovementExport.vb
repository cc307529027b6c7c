' Writes a semicolon-separated movement-data text file for one payroll month from the supplied
' billing recordset. It first checks the license and reads the client and advisor numbers from
' LuG.INI. It then asks for a target file, remembers its folder in the current user's registry and
' writes a header line. For each billing record and each column named in strLeistung, it finds the
' matching wage-type rows in tblLohnarten by filtering on the Algorithmus key. It then adds hour
' totals per pay stage from tblLohnZeiten and, when the complete-export option is checked, a
' vacation-days line. errCode marks the current step so the error handler can report where a
' failure happened.
Imports Microsoft.Win32
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class PayrollExporter

    ''' <summary>
    ''' Returns 0 on success or on an early exit, or the errCode of the failing step. strLeistung
    ''' holds column names of rstAbrechnungsdaten, and strTTG is the prefix of every wage-type key
    ''' built below.
    ''' </summary>
    Private Function fktAbrBSyncLuG(ByRef mdb As PayrollDatabase, ByRef rstAbrechnungsdaten As ADODB.Recordset, ByVal strTTG As String, ByRef strLeistung() As String, ByVal lngJahr As Integer, ByVal intMonat As Short) As Short

        Dim strSQL As String
        Dim rstAbr As New ADODB.Recordset
        Dim rstAbr2 As New ADODB.Recordset
        Dim rstAlg As New ADODB.Recordset
        Dim rstTtg As New ADODB.Recordset
        Dim objRegEx As New RegExp.Engine
        Dim lngLuG As Integer
        Dim strMandant As String
        Dim strAlg As String
        Dim strBetrag As String
        Dim sngBetrag As Single
        Dim strDatei As String
        Dim lngFreeFile As Integer
        Dim errCode As Integer 'Errorhandling
        Dim lngPersNr As Integer
        Dim intStufe As Short
        Dim lngKSt As Integer
        Dim varLei As Object
        Dim strBewZeile As String
        Dim intFil As Integer
        Dim strBerater As String
        Dim strFile As String
        Dim strSql2 As String

        Dim saveOutputDir As String = ""
        Dim regPath As RegistryKey
        Dim outputWorkDir As String


        ' Lizenz Abfrage 
        Dim varTemp As Object
        Dim rstLizenz As New ADODB.Recordset
        Dim permission As Integer

        permission = 0

        ' From here any runtime error jumps to errTrap. The value of errCode at that moment
        ' becomes both the reported "Fehler-ID" and the return value, so each errCode assignment
        ' marks the step that is about to run.
        On Error GoTo errTrap
        errCode = 1

        ' The license value is stored in the Algorithmus field of the tblLohnarten row labelled
        ' 'Lizenz'. It is held in saveOutputDir only for this check. A missing row gives "0", and
        ' a non-numeric value also passes 0 to fktPermission.
        strSQL = "SELECT Algorithmus FROM tblLohnarten WHERE LaBez='Lizenz';"
        rstLizenz.Open(strSQL, mdb.conMDB, 1, 3)

        If rstLizenz.EOF Then
            saveOutputDir = "0"
        Else
            saveOutputDir = rstLizenz.Fields(0).Value.ToString
        End If
        rstLizenz.Close()

        errCode = 2
        If IsNumeric(saveOutputDir) Then
            permission = fktPermission(CInt(saveOutputDir))
        Else
            permission = fktPermission(0)
        End If
        ' A positive permission result ends the function before any file is touched, and the
        ' result keeps its default of 0.
        If permission > 0 Then
            Exit Function
        End If

        ' Eigener IniFileCode
        errCode = 3

        intFil = mdb.StdFil()

        errCode = 4

        ' The INI section is the branch number padded to six digits, so branch 12 is looked up
        ' under section "000012".
        varTemp = UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(intFil, "000000"), "Mandantennummer", (My.Application.Info.DirectoryPath & "\LuG.INI"))
        errCode = 5
        ' A missing client number only shows a message. The export continues and writes 0 in the
        ' header's client field.
        If varTemp & "" = "" Then
            varTemp = MsgBox("Die Mandantennummer für '" & VB6.Format(intFil, "000000") & "' ist nicht festgelegt." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\LuG.INI).", MsgBoxStyle.Critical, strVersion)
            strMandant = CStr(0)
        Else
            strMandant = CStr(varTemp)
        End If

        errCode = 6
        varTemp = UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(intFil, "000000"), "Beraternummer", (My.Application.Info.DirectoryPath & "\LuG.INI"))
        errCode = 7
        ' A missing advisor number likewise only shows a message and leaves the header's first
        ' field empty.
        If varTemp & "" = "" Then
            varTemp = MsgBox("Die Beraternummer für '" & VB6.Format(intFil, "000000") & "' ist nicht festgelegt." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\LuG.INI).", MsgBoxStyle.Critical, strVersion)
            strBerater = ""
        Else
            strBerater = CStr(varTemp)
        End If
        errCode = 8
        strSQL = "SELECT * FROM tblLohnarten;"
        errCode = 9
        ' All wage-type rows are loaded once. Every lookup below narrows them by setting Filter
        ' instead of running a new query.
        rstAlg.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        errCode = 10

        ' The key is opened read-only here. If it is missing, the dialog starts in C:\TEMP, and
        ' that folder is created if it does not exist.
        regPath = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", False) ' Pfad aus der Registry ziehen
        If regPath Is Nothing Then
            outputWorkDir = "C:\TEMP"
        Else
            outputWorkDir = regPath.GetValue("LastOutputDir")
            regPath.Close()
        End If

        If Dir(outputWorkDir, FileAttribute.Directory) = "" Then
            Call UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.MakeDir(outputWorkDir)
        End If


        errCode = 11
        ' The suggested name is "ZW" plus the four-digit year and the two-digit month, so month 3
        ' contributes "03".
        strDatei = UpgradeSupport.Pit_COM_DLL_1Dialogs_definst.FileSaveDialog(0, False, "TXT", "Bewegungsdatenexport (Datev Lohn & Gehalt)", outputWorkDir, ("ZW" & VB6.Format(lngJahr, "0000") & VB6.Format(intMonat, "00") & ".TXT"))
        strDatei = objRegEx.Replace(strDatei, "*.", "\1")

        ' An empty result means the dialog was cancelled. The recordset is closed and the function
        ' returns 0 without writing anything.
        If strDatei & "" = "" Then
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Bewegungsdatenexport (Datev Lohn & Gehalt) abgebrochen."
            rstAlg.Close()
            Exit Function
        End If
        frmLohnEx1.ctlMsg.Text = "Bewegungsdatenexport (Datev Lohn & Gehalt)" & vbNewLine
        strFile = Trim(strDatei)

        'Pfad des Registry Eintrages
        regPath = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", True)
        If regPath Is Nothing Then
            regPath = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\\LohnEx")
        End If
        regPath.SetValue("LastOutputDir", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, strFile))
        regPath.Close()


        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(strFile) Then
            Kill(strFile)
        End If

        errCode = 12
        lngFreeFile = FreeFile()
        errCode = 13
        FileOpen(lngFreeFile, strFile, OpenMode.Output)

        ' Header line: advisor;client;month/year, with the month as two digits and the year as
        ' four digits.
        PrintLine(lngFreeFile, strBerater & ";" & strMandant & ";" & VB6.Format(intMonat, "00") & "/" & VB6.Format(lngJahr, "0000"))

        errCode = 14
        rstAbrechnungsdaten.MoveFirst()
        Do While rstAbrechnungsdaten.EOF = False

            errCode = 15
            lngPersNr = CInt(rstAbrechnungsdaten.Fields("persnr").Value)

            ' An empty cost-centre field becomes 0, which is written as "00000000" in every line
            ' for this employee.
            If rstAbrechnungsdaten.Fields("KSt").Value.ToString = "" Then
                lngKSt = 0
            Else
                lngKSt = CInt(rstAbrechnungsdaten.Fields("KSt").Value)
            End If

            errCode = 16
            For Each varLei In strLeistung
                If IsNumeric(Right(varLei, 2)) Then
                    intStufe = CShort(Right(varLei, 2))
                Else
                    intStufe = 0
                End If
                errCode = 17
                ' Only columns with a nonzero value produce lines from the direct wage-type
                ' lookup. The hour totals further down are queried whatever this value is.
                If rstAbrechnungsdaten.Fields(varLei).Value <> 0 Then

                    errCode = 18
                    ' The key combines the prefix, the column name and "S0". For example, prefix
                    ' "T1" and column "Std" give "T1/StdS0".
                    strAlg = (strTTG & "/" & varLei & "S0")

                    rstAlg.Filter = "Algorithmus='" & Replace(strAlg, "'", "''") & "'"
                    ' An empty filtered set means no wage type uses this key. Only a message is
                    ' shown and the export goes on.
                    If rstAlg.EOF Then
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strAlg & " ist in webOpti.PM nicht definiert!" & vbNewLine
                    Else
                        errCode = 19
                        ' Each matching wage-type row writes its own line, so a key shared by two
                        ' rows produces two lines with different wage-type numbers.
                        Do Until rstAlg.EOF

                            If IsNumeric(rstAlg.Fields("LAMand").Value) Then

                                errCode = 20
                                lngLuG = CInt(rstAlg.Fields("LAMand").Value)
                                If IsNumeric(rstAlg.Fields("TransA").Value) Then
                                    errCode = 21
                                    ' A TransA of 0 suppresses the line. Otherwise only its sign
                                    ' is used, so a value of 150 with TransA -2 is written as
                                    ' -150.
                                    If rstAlg.Fields("TransA").Value <> 0 Then
                                        Select Case rstAlg.Fields("BS").Value
                                            Case 1, 5, 6, 7, 9, 10, 11, 12, 14, 15, 16, 17, 18, 19
                                                errCode = 22
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLei).Value) Then
                                                    sngBetrag = rstAbrechnungsdaten.Fields(varLei).Value * System.Math.Sign(rstAlg.Fields("TransA").Value)
                                                End If
                                            Case 2, 3
                                                errCode = 23
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLei).Value) Then
                                                    sngBetrag = rstAbrechnungsdaten.Fields(varLei).Value * System.Math.Sign(rstAlg.Fields("TransA").Value)
                                                End If
                                            Case 8
                                                errCode = 24
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLei).Value) Then
                                                    sngBetrag = rstAbrechnungsdaten.Fields(varLei).Value * System.Math.Sign(rstAlg.Fields("TransA").Value)
                                                End If
                                            Case 13
                                                errCode = 25
                                                If IsNumeric(rstAbrechnungsdaten.Fields(varLei).Value) Then
                                                    sngBetrag = rstAbrechnungsdaten.Fields(varLei).Value * System.Math.Sign(rstAlg.Fields("TransA").Value)
                                                End If
                                            ' For booking keys 0 and 4 the line is still written,
                                            ' but with the amount 0.
                                            Case 0, 4
                                                errCode = 26
                                                'Bypass
                                                sngBetrag = 0

                                            ' An unknown booking key is reported, yet a line with
                                            ' amount 0 is still written.
                                            Case Else
                                                errCode = 27
                                                sngBetrag = 0
                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strAlg & " hat einen unbekannten Buchungsschlüssel!" & vbNewLine
                                        End Select
                                        errCode = 28
                                        ' Positive amounts in the KWert column move to the next
                                        ' wage-type number; for example, LAMand 300 is written as
                                        ' 301. lngLuG is reloaded from LAMand for each row, so the
                                        ' increment never adds up across rows.
                                        If varLei = "KWert" And sngBetrag > 0 Then
                                            lngLuG = lngLuG + 1
                                        End If
                                        errCode = 29
                                        ' Amounts are rounded to two decimals and formatted with
                                        ' no fixed pattern, so 12.345 is written as 12.35 and 12
                                        ' stays 12.
                                        strBetrag = VB6.Format(System.Math.Round(sngBetrag, 2), "")

                                        ' Line layout is staff number;;;wage type;;;amount;;;cost
                                        ' centre;0. Staff number 42, wage type 200 and cost centre
                                        ' 1234 give "00042;;;0200;;;<amount>;;;00001234;0".
                                        strBewZeile = VB6.Format(lngPersNr, "00000") & ";;;" & VB6.Format(lngLuG, "0000") & ";;;" & strBetrag & ";;;" & VB6.Format(lngKSt, "00000000") & ";0"

                                        PrintLine(lngFreeFile, strBewZeile)
                                        errCode = 30
                                    End If
                                Else
                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strAlg & " hat keine Angabe im Feld 'Multiplikator'!" & vbNewLine
                                End If
                            Else
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strAlg & " hat keine Angabe im Feld 'Lohnart Datev'!" & vbNewLine
                            End If
                            errCode = 31
                            ' DoEvents lets the form repaint the growing message text during long
                            ' exports.
                            System.Windows.Forms.Application.DoEvents()
                            rstAlg.MoveNext()
                        Loop
                    End If
                End If
                errCode = 32
                ' Sums this employee's hours for the current column in this branch, one row per
                ' pay stage. The hours table stores the plain column name as Algorithmus, without
                ' the prefix or stage suffix.
                strSQL = "SELECT Lohnstufe, SUM(Stunden) AS GesStunden FROM tblLohnZeiten WHERE (persnr=" & CStr(lngPersNr) & ") AND (Fil=" & CStr(intFil) & ") AND (Algorithmus='" & Replace(CStr(varLei), "'", "''") & "') GROUP BY Lohnstufe;"
                errCode = 33
                rstTtg.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                errCode = 34
                If Not rstTtg.EOF Then
                    Do
                        If IsNumeric(rstTtg.Fields(1).Value) Then
                            errCode = 35
                            If IsNumeric(rstTtg.Fields(0).Value) Then
                                ' A non-numeric stage falls back to 0, which leads to the same
                                ' "S0" key as the direct lookup above.
                                intStufe = CInt(rstTtg.Fields(0).Value)
                            Else
                                intStufe = 0
                            End If
                            ' The stage becomes the suffix, so stage 2 of column "Std" gives
                            ' "<prefix>/StdS2".
                            strAlg = (strTTG & "/" & varLei & "S" & VB6.Format(intStufe, ""))

                            rstAlg.Filter = "Algorithmus='" & Replace(strAlg, "'", "''") & "'"
                            If rstAlg.EOF Then
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strAlg & " ist in webOpti.PM nicht definiert!" & vbNewLine
                            Else
                                errCode = 37
                                Do Until rstAlg.EOF

                                    If IsNumeric(rstAlg.Fields("LAMand").Value) Then

                                        errCode = 38
                                        lngLuG = CInt(rstAlg.Fields("LAMand").Value)
                                        If IsNumeric(rstAlg.Fields("TransA").Value) Then
                                            If rstAlg.Fields("TransA").Value <> 0 Then

                                                errCode = 39
                                                ' Here the amount is the summed hours as stored.
                                                ' Unlike the direct lookup, TransA's sign, the
                                                ' booking key and rounding play no part.
                                                sngBetrag = CDbl(rstTtg.Fields(1).Value)
                                                strBetrag = VB6.Format(sngBetrag, "")

                                                strBewZeile = VB6.Format(lngPersNr, "00000") & ";;;" & VB6.Format(lngLuG, "0000") & ";;;" & strBetrag & ";;;" & VB6.Format(lngKSt, "00000000") & ";0"
                                                PrintLine(lngFreeFile, strBewZeile)
                                            End If
                                        End If
                                    End If

                                    rstAlg.MoveNext()
                                Loop
                            End If
                        End If

                        rstTtg.MoveNext()
                    Loop Until rstTtg.EOF
                End If
                errCode = 40
                ' rstTtg is reused by each query in this loop and by the vacation query, so it has
                ' to be closed before it can be opened again.
                rstTtg.Close()
            Next varLei
            ' The record pointer moves on before the vacation block, but that block uses the staff
            ' number and cost centre captured from the record just processed.
            rstAbrechnungsdaten.MoveNext()

            If frmLohnEx1.ExKomplett.Checked Then
                '----------------------------------- Urlaubstage Export ---------------------------------------------------------

                errCode = 41
                ' The vacation wage-type number comes from the INI section "Lohnarten". If the
                ' value there is missing or non-numeric, no vacation line is written.
                varTemp = UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.GetIniKey("Lohnarten", "Urlaubstage", (My.Application.Info.DirectoryPath & "\LuG.INI"))
                If IsNumeric(varTemp) Then
                    lngLuG = CInt(varTemp)
                    strSql2 = "SELECT UMonat FROM tblStd WHERE (persnr=" & CStr(lngPersNr) & ") AND (Fil=" & CStr(intFil) & ");"

                    errCode = 42
                    rstTtg.Open(strSql2, mdb.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    ' Only the first tblStd row for this employee and branch is used. A
                    ' non-numeric UMonat is written as 0.
                    If Not rstTtg.EOF Then
                        If IsNumeric(rstTtg.Fields(0).Value) Then
                            sngBetrag = CDbl(rstTtg.Fields(0).Value)
                        Else
                            sngBetrag = 0
                        End If

                        strBetrag = VB6.Format(sngBetrag, "")
                        errCode = 43

                        strBewZeile = VB6.Format(lngPersNr, "00000") & ";;;" & VB6.Format(lngLuG, "0000") & ";;;" & strBetrag & ";;;" & VB6.Format(lngKSt, "00000000") & ";0"

                        PrintLine(lngFreeFile, strBewZeile)

                    End If
                    rstTtg.Close()

                End If
            End If

        Loop

        ' The file is closed before the success message is shown, so the reported file is
        ' complete.
        FileClose(lngFreeFile)

        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Die Übernahmedatei " & strFile & " (Datev L&G Bewegungsdaten) wurde bereitgestellt." & vbNewLine
        rstAlg.Close()
        fktAbrBSyncLuG = 0
        Exit Function
errTrap:
        ' The result is the error ID, so the return value shows that the export failed.
        FileClose(lngFreeFile)
        ' The file is closed first so that a failed export does not leave it open. The message and
        ' the result both carry the step number in errCode.
        varTemp = MsgBox(Err.Description & vbCr & "Fehler-ID=" & CStr(errCode), MsgBoxStyle.Exclamation, strVersion)
        fktAbrBSyncLuG = errCode

    End Function
End Class
