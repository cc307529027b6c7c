' Builds two semicolon-separated interface text files from the payroll database: a master-data
' file with a block of lines for each person, and a monthly posting file. Both exports read their
' column layout from tblLODAS. They first write one Satzbeschreibung line per record number, then
' data lines whose columns follow the same tblLODAS row order. Client and adviser numbers come
' from LODAS.INI next to the program, under the six-digit location as section, and the last output
' folder is remembered in the current user's registry. Progress and notices go to frmLohnEx1, and
' steps set an error ID that the error handler shows.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports Microsoft.Win32

Module mdlLodas

''' <summary>
''' Used only for date columns whose value is the letter U, which are then written as 31 December of
''' this year.
''' </summary>
Private Const conMaxJahr As Integer = 2050 ' Maximales Jahr für unbefristete Enddaten.

''' <summary>
''' Header lines of the [Allgemein] block, written in this order by both exports. The master-data
''' export writes the StammdatenGueltigAb line itself, and the posting export leaves it out. The
''' data lines use the ';' separator and the single-quote string delimiter declared here.
''' </summary>
Private Const conDATEVLODASASCIIAllg1 As String = "[Allgemein]"
Private Const conDATEVLODASASCIIAllg2 As String = "Ziel=LODAS"
Private Const conDATEVLODASASCIIAllg3 As String = "Version_DB=8.6"
Private Const conDATEVLODASASCIIAllg4 As String = "BeraterNr="
Private Const conDATEVLODASASCIIAllg5 As String = "MandantenNr="
Private Const conDATEVLODASASCIIAllg6 As String = "Feldtrennzeichen=;"
Private Const conDATEVLODASASCIIAllg7 As String = "Zahlenkomma=,"
Private Const conDATEVLODASASCIIAllg8 As String = "Stringbegrenzer='"
Private Const conDATEVLODASASCIIAllg9 As String = "Datumsformat=TT.MM.JJJJ"
Private Const conDATEVLODASASCIIAllg10 As String = "StammdatenGueltigAb="
Private Const conDATEVLODASASCIIAllg11 As String = "[Satzbeschreibung]"

''' <summary>
''' First column of every posting line. The posting layout's description lines also start at this
''' number.
''' </summary>
Private Const conDatevSatznummerBewegungsdaten As Short = 20

''' <summary>
''' Returns 0 after a finished export, after an empty database or after a cancelled save dialog. A
''' missing month or year, or any runtime error, leaves the result unset (Nothing). When an error
''' stops the export part-way, the lines printed so far stay in the file.
''' </summary>
Public Function fktStOutputDtvLodas() As Object
    'Exportiert Stammdaten in eine LODAS-ASCII-Schnittstellendatei.

    Dim mdb As New PayrollDatabase ' MDB-Handler.
    ' Holds one output line while it is assembled: the record number, then each column followed by
    ' ';'. It is printed once all tblLODAS rows of that record number have been consumed.
    Dim strTMP As String ' Objekt zum temporären Zwischenspeichern von Werten, die zuerst gelesen, analysiert und erst dann evtl. verwendet werden.
    ' Receives OPTITabelle of the current layout row, which decides whether the value comes from
    ' tblPTemp, from the exit record or from neither.
    Dim objTMP As Object
    Dim rst As New Recordset ' Recordset mit den Auswertungsergebnissen.
    ' Opened for each person and closed after that person's lines. It is empty when the person has
    ' no exit record, and then the exit columns stay blank.
    Dim rstPersAustritt As New Recordset ' Recordset enthält Info über Austritt einer Person
    ' Shared by the two vacation columns, which both read tblStd. Each case opens and closes it
    ' again.
    Dim rstKndFreibetrag As New Recordset
    ' Layout rows sorted by record number and LODASID. Filter selects one record number at a time,
    ' so LODASID order within a number is the column order.
    Dim rstLODAS As New ADODB.Recordset
    Dim intSatznummer As Short
    Dim intP As Integer ' Zähler der Personen.
    ' Starts as the master-data location for the INI lookups, then is overwritten with each
    ' person's Fil.
    Dim intStandort As Integer
    Dim strDateiname As String ' Name der Übergabedatei.
    Dim intTexthandle As Integer
    Dim MyDir As String ' für das Auslesen der Verzeichnisseinträge
    Dim intMonat As Integer
    Dim intJahr As Integer
    ' Counts the tblPTemp rows processed, for the progress bar and the closing message.
    Dim intIndex As Integer ' nicht reservierten Begriff "Index" verwenden!

    Dim intStammAnzahl As Integer
    Dim varTest As Object
    Dim strBerater As String
    Dim strMandant As String

    Dim reg As Microsoft.Win32.RegistryKey

    Dim re As RegExp.Engine
    ' Used only to post-process the text returned by the save dialog.
    re = New RegExp.EngineClass
    Dim sngProzent As Double

    Dim strSQL As String ' Das auszuwertende SQL-Statement.
    ' Set before each step to an ID in the 19000 range. The handler at L1 shows the last value
    ' set, which points to the step that failed.
    Dim intErrVerbose As Short ' Fehlervariable, mit genauerer Info.
    Dim strFeld As String = ""
    Dim strTEMP As String = "" ' Temporäres Objekt.

    ' From here on, any runtime error jumps to L1, which closes the output file and reports the
    ' ID.
    On Error GoTo L1

    intErrVerbose = 19000

    ' Verbindung zur MDB herstellen.
    mdb.ConInit(strMDBFile, "<DB_PASSWORD>")

    intErrVerbose = 19001

    ' Cleared so that the notices of this run start from an empty message area.
    frmLohnEx1.ctlMsg.Text = "" ' Meldungen löschen.

    intErrVerbose = 19002

    ' Location of the master data. It selects the LODAS.INI section for the client and adviser
    ' numbers before the person loop replaces it.
    intStandort = mdb.StammFil

    intErrVerbose = 19003

    ' Übergabedatei zum Schreiben öffnen.
    intStammAnzahl = mdb.StammCount ' Ermitteln, wieviele Stammdaten-Datensätze in der MDB vorliegen.
    ' An empty import ends with 0 before any dialog, registry access or file is touched.
    If intStammAnzahl = 0 Then
        varTest = MsgBox("Es sind keine Daten eingelesen worden.", MsgBoxStyle.Information, strVersion)
        fktStOutputDtvLodas = 0
        Exit Function
    Else

        intErrVerbose = 19004

        ' Prüfen, ob MONAT angegeben wurde (Applikationsebene).
        varTest = frmLohnEx1.ctlMonat.Text
        ' Any text that IsNumeric accepts is taken as the month. The month is used only in the
        ' StammdatenGueltigAb header line.
        If IsNumeric(varTest) Then
            intMonat = varTest
        Else
            ' Leaving here returns without setting the function result.
            varTest = MsgBox("Bitte geben Sie den Monat an!", MsgBoxStyle.Information, strVersion)
            Exit Function
        End If

        intErrVerbose = 19005

        ' Prüfen, ob JAHR angegeben wurde (Applikationsebene).
        varTest = frmLohnEx1.ctlJahr.Text
        ' The year goes only into the header line, formatted to four digits.
        If IsNumeric(varTest) Then
            intJahr = varTest
        Else
            varTest = MsgBox("Bitte geben Sie das Jahr an!", MsgBoxStyle.Information, strVersion)
            Exit Function
        End If

        intErrVerbose = 19006

        'Mandantennummer ermitteln
        varTest = Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(intStandort, "000000"), "Mandantennummer", My.Application.Info.DirectoryPath & "\LODAS.INI")

        ' A missing or empty INI key shows an error but does not stop the export. strMandant
        ' becomes 0, which the header formats as 00000.
        If varTest & "" = "" Then
            varTest = MsgBox("Die Mandantennummer für '" & VB6.Format(intStandort, "000000") & "' ist nicht festgelegt." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\LODAS.INI).", MsgBoxStyle.Critical, strVersion)
            strMandant = 0
        Else
            strMandant = varTest
        End If

        intErrVerbose = 19007

        'Beraternummer ermitteln
        varTest = Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(intStandort, "000000"), "Beraternummer", My.Application.Info.DirectoryPath & "\LODAS.INI")

        ' The same rule applies to the adviser number: a missing key is reported, and the header
        ' then carries 0000000.
        If varTest & "" = "" Then
            varTest = MsgBox("Die Beraternummer für '" & VB6.Format(intStandort, "000000") & "' ist nicht festgelegt." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\LODAS.INI).", MsgBoxStyle.Critical, strVersion)
            strBerater = 0
        Else
            strBerater = varTest
        End If

        intErrVerbose = 19008

        ' Opened read-only. When the settings key does not exist yet, the dialog starts in a fixed
        ' temp folder.
        reg = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", False)
        If reg Is Nothing Then
            MyDir = "C:\TEMP"
        Else
            MyDir = reg.GetValue("LastOutputDir")
            reg.Close()
        End If

        'File-Speichern-Dialog aufrufen
        varTest = Pit_COM_DLL_1Dialogs_definst.FileSaveDialog(0, False, "TXT", "Stammdatenexport Datev Lodas", MyDir, "LODAS_STAMM.TXT")
        varTest = re.Replace(varTest, "*.", "\1")
        ' An empty result means the dialog was cancelled. The function then returns 0, and only a
        ' note in ctlMsg shows it.
        If varTest & "" = "" Then
            frmLohnEx1.ctlMsg.Text = "Stammdatenexport (Datev LODAS) abgebrochen."
            fktStOutputDtvLodas = 0
            Exit Function
        End If
        frmLohnEx1.ctlMsg.Text = "Stammdatenexport" & " (Datev LODAS)" & vbCrLf & vbCrLf
        strDateiname = Trim(varTest)

        ' Opened writable, or created on first use. The part of the chosen path that SplitPath(5,
        ' ...) returns is stored as LastOutputDir, and the next dialog of either export opens
        ' there.
        reg = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", True)
        If reg Is Nothing Then
            reg = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\\LohnEx")
        End If
        reg.SetValue("LastOutputDir", Pit_COM_DLL_1FileSystem_definst.SplitPath(5, strDateiname))
        reg.Close()

        ' An existing file of that name is deleted first, so nothing from an earlier export
        ' remains in it.
        If Pit_COM_DLL_1FileSystem_definst.FileExists(strDateiname) Then
            Kill(strDateiname)
        End If

        intErrVerbose = 19009

        ' FreeFile gives an unused file number. The handler at L1 closes this same number.
        intTexthandle = FreeFile()

        FileOpen(intTexthandle, strDateiname, OpenMode.Output)

        intErrVerbose = 19010

        PrintLine(intTexthandle, conDATEVLODASASCIIAllg1)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg2)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg3)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg4 & VB6.Format(strBerater, "0000000"))
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg5 & VB6.Format(strMandant, "00000"))
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg6)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg7)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg8)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg9)
        ' Validity starts on the first of the chosen month. For example, month 3 writes 01.03.
        ' followed by the four-digit year.
        PrintLine(intTexthandle, "StammdatenGueltigAb=" & "01." & VB6.Format(intMonat, "00") & "." & VB6.Format(intJahr, "0000"))
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg11)

        ' Die Feldnamen auslesen.
        strSQL = "SELECT * FROM tblLODAS WHERE (StammBew='S') ORDER BY LODASSatznummer, LODASID;"

        intErrVerbose = 19011

        ' This one open recordset serves both the description block and every person, re-filtered
        ' by record number each time.
        rstLODAS.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        intErrVerbose = 19012

        ' Reihenfolge der Felder des Datensatzes.
        intSatznummer = 1
        With rstLODAS
            Do
                ' Record numbers must run 1, 2, 3 … without gaps, because the first number with no
                ' rows ends the loop. For example, layout rows numbered 1, 1, 2, 4 produce lines
                ' for 1 and 2 only.
                .Filter = "LODASSatznummer=" & intSatznummer
                If .EOF Then Exit Do

                ' Satzbeschreibung.
                intErrVerbose = 19013
                ' The table name comes from the first row of each record number. For example, two
                ' rows for number 1 with table T and fields a and b give 1;T;a;b;.
                strTMP = VB6.Format(intSatznummer, "") & ";" & .Fields("LODASTabelle").Value & ";"
                ' The body runs at least once, which is fine because EOF was tested just after
                ' filtering. It appends each LODASFeld and a separator until the filtered set is
                ' used up.
                Do
                    intErrVerbose = 19014
                    strTMP = strTMP & .Fields("LODASFeld").Value & ";"
                    .MoveNext()
                Loop Until .EOF

                intErrVerbose = 19015
                PrintLine(intTexthandle, strTMP)
                intErrVerbose = 19016
                intSatznummer = intSatznummer + 1

            Loop
        End With

        intErrVerbose = 19017
        ' The section marker separates the layout description from the person lines that follow.
        PrintLine(intTexthandle, "[Stammdaten]")

        strSQL = "SELECT * FROM tblPTemp;"

        intErrVerbose = 19018
        ' Every row of tblPTemp becomes one person block. The query has no WHERE or ORDER BY, so
        ' persons appear in the order the database returns them.
        rst.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        intErrVerbose = 19019
        ' Kleine Grafik zum Anzeigen des Fortschritts.
        frmLohnEx1.ProgressBar1.Maximum = intStammAnzahl
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True

        intErrVerbose = 19020
        intIndex = 0
        Do While Not rst.EOF

            intErrVerbose = 19021
            ' intP and the person's Fil taken from this row are the keys for the exit record and
            ' for tblStd. From here on intStandort also selects the INI section for Betriebsnummer
            ' and Umlage. After the loop, the [Hinweisdaten] Mandant line therefore shows the Fil
            ' of the last person.
            intP = rst.Fields("persnr").Value

            ' Ermitteln des Standorts der Person anhand der Personalnummer
            ' aktuellsten Standort ermitteln.
            intStandort = rst.Fields("Fil").Value

            'Ermitteln des Austrittsdatums
            strSQL = "SELECT * FROM tblPAustritt WHERE persnr=" & intP & " AND Fil=" & intStandort & ";"
            intErrVerbose = 19018
            ' The same recordset object is reopened for every person, so it must be closed before
            ' the next person. That close follows all of this person's lines.
            rstPersAustritt.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            ' Reihenfolge der Felder des Datensatzes.
            intSatznummer = 1
            With rstLODAS

                ' Schleife über alle Feldpositionen des Datensatz-Aufbaus.
                Do
                    ' Setting Filter again moves back to the first layout row of the number, so
                    ' every person walks the full layout. The gapless numbering rule of the
                    ' description block applies here too.
                    .Filter = "LODASSatznummer=" & intSatznummer
                    If .EOF Then Exit Do

                    intErrVerbose = 19022
                    ' Data lines carry only the record number before the values, without the table
                    ' name that the description line has.
                    strTMP = VB6.Format(intSatznummer, "") & ";"

                    ' Schleife über alle Datenfelder.
                    Do

                        intErrVerbose = 19023
                        ' Layout rows with an OPTIFeld copy a column by name from tblPTemp or from
                        ' the exit record. Rows without one are computed in the Select Case below,
                        ' keyed by LODASFeld.
                        If Not .Fields("OPTIFeld").Value & "" = "" Then
                            strFeld = .Fields("OPTIFeld").Value
                            objTMP = .Fields("OPTITabelle").Value
                            ' The value is formatted by the layout's Typ. An unknown Typ leaves
                            ' the column empty, but its separator is still written.
                            If objTMP = "tblPTemp" Then

                                varTest = .Fields("Typ").Value
                                If varTest = "T" Then

                                    intErrVerbose = 19024
                                    If Not rst.Fields(strFeld).Value & "" = "" Then
                                        ' Text is trimmed, cut to Laenge characters and wrapped in
                                        ' single quotes. For example, ' Hauptstr ' with Laenge 4
                                        ' gives 'Haup'. Empty or null text writes nothing.
                                        strTMP = strTMP & "'" & Left(Trim(rst.Fields(strFeld).Value), .Fields("Laenge").Value) & "'"
                                    End If

                                ElseIf varTest = "N" Then

                                    intErrVerbose = 19025
                                    If IsNumeric(rst.Fields(strFeld).Value) Then
                                        ' N values are appended exactly as stored, without any
                                        ' formatting.
                                        strTMP = strTMP & rst.Fields(strFeld).Value
                                    End If

                                ElseIf varTest = "N4" Then

                                    intErrVerbose = 19026
                                    If IsNumeric(rst.Fields(strFeld).Value) Then
                                        ' N4 keeps at most four characters. A longer value such as
                                        ' 123456 is cut to its last four, 3456, and a notice
                                        ' replaces the current ctlMsg text, so only the latest
                                        ' notice stays visible.
                                        If Len(rst.Fields(strFeld).Value.ToString) > 4 Then

                                            frmLohnEx1.ctlMsg.Text = "HINWEIS: PNr=" & intP & " Feld=" & strFeld & " enthält den ungültigen Wert " & rst.Fields(strFeld).Value.ToString & "."

                                            strTMP = strTMP & Right(rst.Fields(strFeld).Value.ToString, 4)
                                        Else
                                            strTMP = strTMP & rst.Fields(strFeld).Value
                                        End If

                                    End If


                                ElseIf varTest = "NN" Then

                                    intErrVerbose = 19027
                                    If IsNumeric(rst.Fields(strFeld).Value) Then
                                        ' NN writes only positive numbers, with one decimal. Zero
                                        ' or a negative value leaves the column empty.
                                        If rst.Fields(strFeld).Value > 0 Then
                                            strTMP = strTMP & Format(rst.Fields(strFeld).Value, "0.0")
                                        End If
                                    End If

                                ElseIf varTest = "F1" Then

                                    intErrVerbose = 19028
                                    If IsNumeric(rst.Fields(strFeld).Value) Then
                                        ' F1 writes any numeric value with one decimal, including
                                        ' zero.
                                        strTMP = strTMP & Format(rst.Fields(strFeld).Value, "0.0")
                                    End If

                                ElseIf varTest = "F2" Then

                                    intErrVerbose = 19029
                                    If IsNumeric(rst.Fields(strFeld).Value) Then
                                        ' F2 writes any numeric value with two decimals. For
                                        ' example, 3.456 is rounded to two places.
                                        strTMP = strTMP & Format(rst.Fields(strFeld).Value, "0.00")
                                    End If

                                ElseIf varTest = "B" Then

                                    intErrVerbose = 19030
                                    If IsNumeric(rst.Fields(strFeld).Value) Then
                                        ' Flag: numeric 0 gives 0, any other number gives 1, and a
                                        ' non-numeric or null value also gives 0. This column is
                                        ' therefore never left empty.
                                        If rst.Fields(strFeld).Value = 0 Then
                                            strTMP = strTMP & "0"
                                        Else
                                            strTMP = strTMP & "1"
                                        End If
                                    Else
                                        strTMP = strTMP & "0"
                                    End If

                                ElseIf varTest = "D" Then

                                    intErrVerbose = 19031
                                    If IsDate(rst.Fields(strFeld).Value) Then
                                        ' The date is assembled from day, month and year, so the
                                        ' output is DD.MM.YYYY whatever the culture's date order.
                                        ' For example, day 5 of month 9 gives 05.09. followed by
                                        ' the year.
                                        strTMP = strTMP & Format(Day(rst.Fields(strFeld).Value), "00") & "." & VB6.Format(Month(rst.Fields(strFeld).Value), "00") & "." & VB6.Format(Year(rst.Fields(strFeld).Value), "0000")
                                    Else
                                        If Not rst.Fields(strFeld).Value & "" = "" Then
                                            ' Für unbefristete Enddaten (31.12.9999) wird
                                            ' das Datum 31.12.2050 hinterlegt. Abfangen des Maximums
                                            If UCase(rst.Fields(strFeld).Value) = "U" Then
                                                ' Only the letter U, in either case, maps to this
                                                ' fixed end date. Any other non-date text leaves the
                                                ' column empty.
                                                strTMP = strTMP & "31.12." & Format(conMaxJahr, "0000")
                                            End If
                                        End If
                                    End If

                                End If

                            Else

                                ' A person without an exit record leaves these columns empty.
                                If objTMP = "tblPAustritt" AndAlso Not rstPersAustritt.EOF Then

                                    ' Exit columns follow the same Typ rules as the tblPTemp
                                    ' branch, but read rstPersAustritt. An OPTITabelle other than
                                    ' these two tables yields an empty column.
                                    varTest = .Fields("Typ").Value
                                    If varTest = "T" Then

                                        intErrVerbose = 19032
                                        If Not rstPersAustritt.Fields(strFeld).Value & "" = "" Then
                                            strTMP = strTMP & "'" & Left(Trim(rstPersAustritt.Fields(strFeld).Value), .Fields("Laenge").Value) & "'"
                                        End If

                                    ElseIf varTest = "N" Then

                                        intErrVerbose = 19033
                                        If IsNumeric(rstPersAustritt.Fields(strFeld).Value) Then
                                            strTMP = strTMP & rstPersAustritt.Fields(strFeld).Value
                                        End If

                                    ElseIf varTest = "N4" Then

                                        intErrVerbose = 19034
                                        If IsNumeric(rstPersAustritt.Fields(strFeld).Value) Then
                                            ' As in the tblPTemp branch, an over-long N4 value
                                            ' keeps its last four characters and replaces the
                                            ' message text with a notice.
                                            If Len(rstPersAustritt.Fields(strFeld).Value.ToString) > 4 Then

                                                frmLohnEx1.ctlMsg.Text = "HINWEIS: PNr=" & intP & " Feld=" & strFeld & " enthält den ungültigen Wert " & rstPersAustritt.Fields(strFeld).Value.ToString & "."

                                                strTMP = strTMP & Right(rstPersAustritt.Fields(strFeld).Value.ToString, 4)
                                            Else
                                                strTMP = strTMP & rstPersAustritt.Fields(strFeld).Value
                                            End If

                                        End If


                                    ElseIf varTest = "NN" Then

                                        intErrVerbose = 19035
                                        If IsNumeric(rstPersAustritt.Fields(strFeld).Value) Then
                                            If rstPersAustritt.Fields(strFeld).Value > 0 Then
                                                strTMP = strTMP & Format(rstPersAustritt.Fields(strFeld).Value, "0.0")
                                            End If
                                        End If

                                    ElseIf varTest = "F1" Then

                                        intErrVerbose = 19036
                                        If IsNumeric(rstPersAustritt.Fields(strFeld).Value) Then
                                            strTMP = strTMP & Format(rstPersAustritt.Fields(strFeld).Value, "0.0")
                                        End If

                                    ElseIf varTest = "F2" Then

                                        intErrVerbose = 19037
                                        If IsNumeric(rstPersAustritt.Fields(strFeld).Value) Then
                                            strTMP = strTMP & Format(rstPersAustritt.Fields(strFeld).Value, "0.00")
                                        End If

                                    ElseIf varTest = "B" Then

                                        intErrVerbose = 19038
                                        If IsNumeric(rstPersAustritt.Fields(strFeld).Value) Then
                                            If rstPersAustritt.Fields(strFeld).Value = 0 Then
                                                strTMP = strTMP & "0"
                                            Else
                                                strTMP = strTMP & "1"
                                            End If
                                        Else
                                            strTMP = strTMP & "0"
                                        End If

                                    ElseIf varTest = "D" Then

                                        intErrVerbose = 19039
                                        ' Exit dates follow the same DD.MM.YYYY rule, and U again
                                        ' stands for the fixed end date.
                                        If IsDate(rstPersAustritt.Fields(strFeld).Value) Then
                                            strTMP = strTMP & Format(Day(rstPersAustritt.Fields(strFeld).Value), "00") & "." & VB6.Format(Month(rstPersAustritt.Fields(strFeld).Value), "00") & "." & VB6.Format(Year(rstPersAustritt.Fields(strFeld).Value), "0000")
                                        Else
                                            If Not rstPersAustritt.Fields(strFeld).Value & "" = "" Then
                                                ' Für unbefristete Enddaten (31.12.9999) wird
                                                ' das Datum 31.12.2050 hinterlegt. Abfangen des Maximums
                                                If UCase(rstPersAustritt.Fields(strFeld).Value) = "U" Then
                                                    strTMP = strTMP & "31.12." & Format(conMaxJahr, "0000")
                                                End If
                                            End If
                                        End If

                                    End If

                                End If

                            End If

                        Else

                            ' LODASFeld is matched exactly, including its #psd suffix. A name not
                            ' listed here falls through to Case Else and leaves the column empty.
                            Select Case .Fields("LODASFeld").Value.ToString

                                Case "av_schluessel#psd"

                                    intErrVerbose = 19040
                                    If Not rst.Fields("sv").Value & "" = "" Then 'v4.0.7
                                        ' The four-character sv key is split by position: 1 for
                                        ' kv, 2 for rv, 3 for av and 4 for pv. For example, 3124
                                        ' gives kv 3, rv 1, av 2 and pv 4. Any other length leaves
                                        ' all four columns empty.
                                        If Len(CStr(rst.Fields("sv").Value)) = 4 Then
                                            strTMP = strTMP & Mid(rst.Fields("sv").Value, 3, 1)
                                        End If
                                    End If

                                Case "pv_schluessel#psd"

                                    intErrVerbose = 19041
                                    If Not rst.Fields("sv").Value & "" = "" Then 'v4.0.7
                                        If Len(CStr(rst.Fields("sv").Value)) = 4 Then
                                            strTMP = strTMP & Mid(rst.Fields("sv").Value, 4, 1)
                                        End If
                                    End If

                                Case "kv_schluessel#psd"

                                    intErrVerbose = 19042
                                    If Not rst.Fields("sv").Value & "" = "" Then 'v4.0.7
                                        If Len(CStr(rst.Fields("sv").Value)) = 4 Then
                                            strTMP = strTMP & Mid(rst.Fields("sv").Value, 1, 1)
                                        End If
                                    End If

                                Case "rv_schluessel#psd"

                                    intErrVerbose = 19043
                                    If Not rst.Fields("sv").Value & "" = "" Then 'v4.0.7
                                        If Len(CStr(rst.Fields("sv").Value)) = 4 Then
                                            strTMP = strTMP & Mid(rst.Fields("sv").Value, 2, 1)
                                        End If
                                    End If

                                Case "uv_schluessel_1#psd"

                                    intErrVerbose = 19044
                                    varTest = rst.Fields("tber").Value & ""
                                    ' Only tber "k" gives 0020. Every other value, including an
                                    ' empty one, gives 0021.
                                    If varTest = "k" Then
                                        strTMP = strTMP & "0020"
                                    Else
                                        strTMP = strTMP & "0021"
                                    End If

                                Case "uv_prozentsatz_1#psd"

                                    ' Written as the literal text 100,00 with a comma, independent
                                    ' of the culture that Format would use.
                                    intErrVerbose = 19045
                                    ' Wahrscheinlich Umlagesatz, der vom Land abhängt.
                                    strTMP = strTMP & "100,00"

                                Case "taetigkeitsmerkmal#psd"

                                    intErrVerbose = 19046
                                    'In Datev Lodas die elfstellige statistische Gebührenverzeichnisnummer (sgv), davon ersten 3 Stellen ergeben die ausgeübte Tätigkeit.
                                    If Not Len(rst.Fields("kz").Value & "") < 3 Then
                                        ' Only the first three characters of kz are written; for
                                        ' example, 12345678901 gives 123. A kz shorter than three
                                        ' characters, or an empty one, leaves the column empty.
                                        strTMP = strTMP & Left(rst.Fields("kz").Value, 3)
                                    End If

                                Case "ma_bank_zahlungsart#psd"

                                    intErrVerbose = 19047
                                    ' Netto Zahlart (Auszahlungstyp):
                                    ' 0 = Check, 1 = Kasse, 2 = Bank
                                    ' Lodas:
                                    ' 1 = Zahlung
                                    ' 2 = Scheck
                                    ' 4 = Kasse
                                    varTest = rst.Fields("ausz").Value
                                    ' ausz 0 gives "2", 1 gives "4" and 2 gives "1". Any other value
                                    ' leaves the column empty.
                                    If varTest = 0 Then
                                        strTMP = strTMP & "2"
                                    ElseIf varTest = 1 Then
                                        strTMP = strTMP & "4"
                                    ElseIf varTest = 2 Then
                                        ' Wenn Zahlungsart = Bank, dann 1 = Zahlung.
                                        strTMP = strTMP & "1"
                                    End If

                                Case "konf#psd"

                                    intErrVerbose = 19048
                                    ' [*=evangelisch; ?=christlicher Andersgläubiger; A=andere]
                                    varTest = rst.Fields("konfess").Value & ""
                                    ' Mapping: * gives 0, A gives 1, B gives 2 and ? leaves the
                                    ' column empty. Every other value, including an empty konfess,
                                    ' gives 3.
                                    If varTest = "*" Then
                                        strTMP = strTMP & "0"       ' 0 evangelisch
                                    ElseIf varTest = "A" Then
                                        strTMP = strTMP & "1"
                                    ElseIf varTest = "B" Then
                                        strTMP = strTMP & "2"
                                    ElseIf varTest = "?" Then
                                        strTMP = strTMP & ""        ' undefiniert: darf nicht gefüllt werden!
                                    Else
                                        strTMP = strTMP & "3"       ' Konfession
                                    End If

                                Case "vertg_sonstige_kist_st_pfl#psd"

                                    intErrVerbose = 19049
                                    ' The same konfess field feeds this column with its own table,
                                    ' compared as text. For example, konfess 13 writes 5 here and
                                    ' 3 in konf#psd. * writes 0 in both columns, and any value not
                                    ' listed leaves this column empty.
                                    varTest = rst.Fields("konfess").Value & ""
                                    If varTest = "*" Then
                                        strTMP = strTMP & "0"       ' 0 evangelisch
                                    ElseIf varTest = "7" Then
                                        strTMP = strTMP & "1"
                                    ElseIf varTest = "J" Then
                                        strTMP = strTMP & "2"
                                    ElseIf varTest = "9" Then
                                        strTMP = strTMP & "3"
                                    ElseIf varTest = "10" Then
                                        strTMP = strTMP & "4"
                                    ElseIf varTest = "13" Then
                                        strTMP = strTMP & "5"
                                    ElseIf varTest = "11" Then
                                        strTMP = strTMP & "6"
                                    ElseIf varTest = "3" Then
                                        strTMP = strTMP & "7"
                                    ElseIf varTest = "6" Then
                                        strTMP = strTMP & "8"
                                    ElseIf varTest = "12" Then
                                        strTMP = strTMP & "9"
                                    End If

                                Case "geschlecht#psd"

                                    intErrVerbose = 19050
                                    varTest = rst.Fields("geschl").Value & ""
                                    ' M or m gives 0 and W or w gives 1. Anything else, including
                                    ' an empty value, leaves the column empty.
                                    If varTest = "M" Or varTest = "m" Then
                                        strTMP = strTMP & "0"
                                    ElseIf varTest = "W" Or varTest = "w" Then
                                        strTMP = strTMP & "1"
                                    End If

                                Case "vorweg_abr_abruf_termin_kz#psd"

                                    intErrVerbose = 19051
                                    'In Lodas gibt es folgende Ausprägungen
                                    '0 = voreilend
                                    '1 = nacheilend
                                    '2 = automatisch
                                    strTMP = strTMP & "2"

                                Case "betr_nr_ag#psd"

                                    intErrVerbose = 19052
                                    ' Read from LODAS.INI for every line, under the section of the
                                    ' person's Fil padded to six digits; for example, Fil 42 reads
                                    ' section 000042. The returned text is appended unquoted and
                                    ' unchecked.
                                    strTMP = strTMP & Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(intStandort, "000000"), "Betriebsnummer", My.Application.Info.DirectoryPath & "\LODAS.INI")


                                Case "familienstand#psd"

                                    intErrVerbose = 19053
                                    ' Lodas Familienstand: 0 = verheiratet, 1 = ledig, 2 = sonstiges
                                    varTest = rst.Fields("famstand").Value
                                    ' famstand 0 gives 0 and 1 gives 1, and any other value also
                                    ' falls to 0.
                                    If varTest = 0 Then
                                        strTMP = strTMP & "0"
                                    ElseIf varTest = 1 Then
                                        strTMP = strTMP & "1"
                                    Else
                                        strTMP = strTMP & "0"
                                    End If


                                Case "url_tage_jhrl#psd"

                                    intErrVerbose = 19054
                                    ' Reads the yearly vacation value for the same person and Fil.
                                    ' Only the first row returned is used, and a numeric 0 is
                                    ' still written, as zero with two decimals.
                                    strSQL = "SELECT kto_url FROM tblStd WHERE (persnr=" & intP & ") AND (Fil=" & intStandort & ");"
                                    rstKndFreibetrag.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                    If Not rstKndFreibetrag.EOF Then
                                        If IsNumeric(rstKndFreibetrag.Fields(0).Value) Then
                                            sngProzent = CSng(rstKndFreibetrag.Fields(0).Value)
                                            strTMP = strTMP & VB6.Format(sngProzent, "0.00")
                                        End If
                                    End If
                                    ' Closed inside the case so the shared recordset can be
                                    ' reopened by the next vacation column or person.
                                    rstKndFreibetrag.Close()


                                Case "url_tage_rest_vj#psd"

                                    intErrVerbose = 19055
                                    ' Same lookup as above, on kto_urlvj. The value passes through
                                    ' CSng and is formatted to two decimals; for example, 2.5 is
                                    ' written with two places.
                                    strSQL = "SELECT kto_urlvj FROM tblStd WHERE (persnr=" & intP & ") AND (Fil=" & intStandort & ");"
                                    rstKndFreibetrag.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                    If Not rstKndFreibetrag.EOF Then
                                        If IsNumeric(rstKndFreibetrag.Fields(0).Value) Then
                                            sngProzent = CSng(rstKndFreibetrag.Fields(0).Value)
                                            ' Nur Werte exportieren, die <> 0 sind:
                                            If sngProzent <> 0 Then
                                                strTMP = strTMP & VB6.Format(sngProzent, "0.00")
                                            End If
                                        End If
                                    End If
                                    rstKndFreibetrag.Close()

                                Case "uml_schluessel#psd"

                                    intErrVerbose = 19056
                                    ' Like the Betriebsnummer, the Umlage value comes unchecked
                                    ' from the INI section of the person's Fil.
                                    strTMP = strTMP & Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(intStandort, "000000"), "Umlage", My.Application.Info.DirectoryPath & "\LODAS.INI")

                                Case "adresse_plz#psd"

                                    intErrVerbose = 19057
                                    ' plz goes into exactly one of two columns: this one when
                                    ' Land1 is exactly D or empty, and adresse_plz_ausland for any
                                    ' other Land1. The test is case-sensitive, so Land1 d counts
                                    ' as foreign.
                                    If rst.Fields("Land1").Value.ToString = "D" Then

                                        strTMP = strTMP & Trim(rst.Fields("plz").Value.ToString)

                                    ElseIf rst.Fields("Land1").Value & "" = "" Then

                                        strTMP = strTMP & Trim(rst.Fields("plz").Value.ToString)

                                    End If


                                Case "adresse_plz_ausland#psd"

                                    intErrVerbose = 19058
                                    ' Außer Deutschland.
                                    If Not rst.Fields("Land1").Value & "" = "" Then
                                        If Not rst.Fields("Land1").Value.ToString = "D" Then
                                            strTMP = strTMP & Trim(rst.Fields("plz").Value.ToString)
                                        End If
                                    End If


                                Case "adresse_strassenname#psd"

                                    intErrVerbose = 19059
                                    If Not rst.Fields("adresse").Value & "" = "" Then
                                        ' StrName and HsNr both receive the whole adresse text,
                                        ' and their results are trimmed and quoted. An empty
                                        ' adresse leaves both columns empty.
                                        strTMP = strTMP & "'" & Trim(StrName(rst.Fields("adresse").Value.ToString)) & "'"
                                    End If


                                Case "adresse_strasse_nr#psd"

                                    intErrVerbose = 19060
                                    If Not rst.Fields("adresse").Value & "" = "" Then
                                        strTMP = strTMP & "'" & Trim(HsNr(rst.Fields("adresse").Value.ToString)) & "'"
                                    End If


                                Case "kz_abmahnung_voran#psd"

                                    intErrVerbose = 19061
                                    ' "0"= keine Abmahnung vorherig
                                    ' "1"= Abmahnung liegt vor
                                    If Not rstPersAustritt.EOF AndAlso Not rstPersAustritt.Fields("DatumAbmahnung").Value & "" = "" Then
                                        ' 1 as soon as DatumAbmahnung holds any value. Without an
                                        ' exit record the column is 0, and AndAlso keeps the field
                                        ' from being read on an empty recordset.
                                        strTMP = strTMP & "1"
                                    Else
                                        strTMP = strTMP & "0"
                                    End If

                                Case "entlassungsanlass_1#psd"

                                    intErrVerbose = 19062
                                    ' VertrwirdVerh is spread over five columns of 40 characters:
                                    ' 1–40, 41–80, 81–120, 121–160 and 161–200. For example, a
                                    ' 95-character text fills parts 1 and 2 fully and part 3 with
                                    ' characters 81–95, and leaves parts 4 and 5 empty. Text
                                    ' beyond character 200 is not exported.
                                    If Not rstPersAustritt.EOF AndAlso Not rstPersAustritt.Fields("VertrwirdVerh").Value & "" = "" Then
                                        ' Together with the emptiness test above, this first part
                                        ' is written whenever any text exists.
                                        If Len(rstPersAustritt.Fields("VertrwirdVerh").Value) > 0 Then
                                            strTMP = strTMP & "'" & Mid(rstPersAustritt.Fields("VertrwirdVerh").Value, 1, 40) & "'"
                                        End If
                                    End If

                                Case "entlassungsanlass_2#psd"

                                    intErrVerbose = 19063
                                    ' Grundlage für die Beendigung
                                    ' (Freifeld mit 40 Stellen)
                                    If Not rstPersAustritt.EOF AndAlso Not rstPersAustritt.Fields("VertrwirdVerh").Value & "" = "" Then
                                        ' Each later part first checks that the text reaches into
                                        ' its range before cutting it with Mid.
                                        If Len(rstPersAustritt.Fields("VertrwirdVerh").Value) > 40 Then
                                            strTMP = strTMP & "'" & Mid(rstPersAustritt.Fields("VertrwirdVerh").Value, 41, 40) & "'"
                                        End If
                                    End If
                                Case "entlassungsanlass_3#psd"

                                    intErrVerbose = 19064
                                    If Not rstPersAustritt.EOF AndAlso Not rstPersAustritt.Fields("VertrwirdVerh").Value & "" = "" Then
                                        If Len(rstPersAustritt.Fields("VertrwirdVerh").Value) > 80 Then
                                            strTMP = strTMP & "'" & Mid(rstPersAustritt.Fields("VertrwirdVerh").Value, 81, 40) & "'"
                                        End If
                                    End If

                                Case "entlassungsanlass_4#psd"

                                    intErrVerbose = 19065
                                    If Not rstPersAustritt.EOF AndAlso Not rstPersAustritt.Fields("VertrwirdVerh").Value & "" = "" Then
                                        If Len(rstPersAustritt.Fields("VertrwirdVerh").Value) > 120 Then
                                            strTMP = strTMP & "'" & Mid(rstPersAustritt.Fields("VertrwirdVerh").Value, 121, 40) & "'"
                                        End If
                                    End If

                                Case "entlassungsanlass_5#psd"

                                    intErrVerbose = 19066
                                    If Not rstPersAustritt.EOF AndAlso Not rstPersAustritt.Fields("VertrwirdVerh").Value & "" = "" Then
                                        If Len(rstPersAustritt.Fields("VertrwirdVerh").Value) > 160 Then
                                            strTMP = strTMP & "'" & Mid(rstPersAustritt.Fields("VertrwirdVerh").Value, 161, 40) & "'"
                                        End If
                                    End If

                                Case "adresse_nation_kz#psd"

                                    intErrVerbose = 19067
                                    ' Kennziffer für die Nationalität,
                                    '                d.h. für Deutschland bleibt dieses Feld leer
                                    If Not rst.Fields("Land1").Value.ToString = "D" Then
                                        ' Any Land1 other than exactly D is quoted and written. An
                                        ' empty Land1 also passes this test and writes an empty
                                        ' quoted pair.
                                        strTMP = strTMP & "'" & Trim(rst.Fields("Land1").Value.ToString) & "'"
                                    End If


                                ' Unlisted computed fields still get their separator below, so the
                                ' column count stays aligned.
                                Case Else

                            End Select

                        End If

                        ' Every layout row adds one separator, filled or not. Each data line
                        ' therefore has as many columns as its description line has fields.
                        strTMP = strTMP & ";"

                        intErrVerbose = 19068
                        .MoveNext()

                    Loop Until .EOF

                    intErrVerbose = 19069
                    ' One line per record number per person; a layout with numbers 1 to 3 gives
                    ' each person three lines.
                    PrintLine(intTexthandle, strTMP)
                    intSatznummer = intSatznummer + 1

                Loop

            End With

            intErrVerbose = 19070

            ' Closed before moving on so the next person can reopen the same object.
            rstPersAustritt.Close()

            intErrVerbose = 19071
            intIndex = intIndex + 1
            ' Counts every tblPTemp row, whether or not its lines hold any values.
            frmLohnEx1.ProgressBar1.Value = intIndex
            intErrVerbose = 19072
            rst.MoveNext()
        Loop

        intErrVerbose = 19073
        rst.Close()

        intErrVerbose = 19074
        rstLODAS.Close()

        intErrVerbose = 19075
        PrintLine(intTexthandle, "[Hinweisdaten]")
        PrintLine(intTexthandle, "'Mandant: " & intStandort & "'")
        ' Today and TimeOfDay are turned into text by the current culture.
        PrintLine(intTexthandle, "'Die Schnittstellendatei wurde am " & Today & " um " & TimeOfDay & " erzeugt mit " & strVersion & "'")

        intErrVerbose = 19076
        FileClose(intTexthandle)

        frmLohnEx1.ProgressBar1.Visible = False

        ' Appended after the header text written when the dialog closed and after any N4 notice
        ' that replaced it.
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & intIndex & " Datensätze erfolgreich exportiert."

        System.Windows.Forms.Application.DoEvents()

        fktStOutputDtvLodas = 0

    End If
    Exit Function

' Reached from any step after On Error. The message shows Err.Description and the last error ID.
' The function result stays unset, so the caller gets Nothing rather than 0.
L1:

    ' Closes the file number taken from FreeFile, so lines printed before the error remain in the
    ' file.
    FileClose(intTexthandle)
    varTest = MsgBox(strTEMP & vbCr & Err.Description & vbCr & "Fehler-ID=" & intErrVerbose, MsgBoxStyle.Exclamation, strVersion)

End Function

''' <summary>
''' Writes one wage posting file for the month. For every row of rstAbrechnungsdaten and every
''' column named in strLeistung, it writes postings from the column sum and from tblLohnZeiten.
''' Returns 0, or the error ID after an error has been reported through a message box.
''' </summary>
Public Function fktAbrBSyncLodas(ByRef mdb As PayrollDatabase, ByRef rstAbrechnungsdaten As Recordset, ByVal strTTG As String, ByRef strLeistung() As String, ByVal lngJahr As Integer, ByVal intMonat As Short) As Short
    ' Datev Lodas Schnittstelle.
    Dim strTEMP As String ' Temporäres Objekt.
    ' Receives the quantity column of a posting line, formatted to two decimals just before the
    ' line is printed.
    Dim strTransA_String As String ' Formatierter Wert der Lohnart für die Übergabedatei
    ' This field and strTTGStunden are set only to empty text, so the last two columns of every
    ' posting line are blank.
    Dim strDATEVStunden As String
    Dim strTTGStunden As String
    Dim strDATEVBetrag As String ' Formatierter Betrag für die Übergabedatei
    ' Signed quantity: the source value times the sign of TransA. For example, 7.5 hours with
    ' TransA -2 gives -7.5.
    Dim dblTransB As Double ' <Haben>B-Wert.
    ' Only its sign, and whether it is zero, matter; its size never scales the quantity.
    Dim dblTransA As Double ' <Haben>A-Wert.
    ' Amount column; an amount of 0 is written as an empty column.
    Dim dblBetrag As Double
    ' Key 1, 2 or 3, derived from the wage type's BS code.
    Dim intBuchungsschluessel As Short
    ' One column name of strLeistung at a time. It is used as a field name in rstAbrechnungsdaten,
    ' inside the Algorithmus pattern and in the tblLohnZeiten query.
    Dim strLohnart As Object
    ' Used first for the StdCount check, then for the progress maximum from StammCount, and
    ' finally reset to count the rows processed.
    Dim intStammAnzahl As Integer ' Für Kontrollzwecke: Anzahl der Datensätze.
    Dim intP As Integer ' Zähler der Personen.
    ' Holds mdb.StdFil for the whole run. It picks the INI section and restricts the tblLohnZeiten
    ' lookups.
    Dim intStandort As Integer
    Dim intSatznummer As Integer
    Dim intKG As Short
    Dim strDateiname As String ' Name der Übergabedatei.
    Dim intTexthandle As Integer
    Dim strMandant As String
    Dim strBerater As String
    Dim MyDir As String ' für das Auslesen der Verzeichnisseinträge
    Dim strTMP As String
    Dim varTest As Object
    ' Used first for the license lookup, then for all of tblLohnarten, which is filtered per
    ' column by Algorithmus.
    Dim rst As New Recordset
    Dim rstLODAS As New ADODB.Recordset
    ' Reopened for every column of every person, and closed after it.
    Dim rstPersLohnZeiten As New Recordset

    Dim strLizenz As String = ""

    Dim reg As Microsoft.Win32.RegistryKey
    Dim re As RegExp.Engine
    re = New RegExp.EngineClass()
    Dim intI As Integer

    Dim strSQL As String ' Das auszuwertende SQL-Statement.
    Dim intErrVerbose As Short ' Fehlervariable, mit genauerer Info.
    Dim strTTGEuro As String

    intI = 0

    ' From here on, errors jump to L0 with the current ID in the 18000 range.
    On Error GoTo L0

    intErrVerbose = 18000

    'Kontrolle der Kundenberechtigung über webOpti.PM
    strSQL = "SELECT Algorithmus FROM tblLohnarten WHERE LaBez='Lizenz';"

    ' The license value is the Algorithmus text of the tblLohnarten row named Lizenz. Without such
    ' a row it is treated as 0.
    rst.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
    If rst.EOF Then
        strLizenz = "0"
    Else
        strLizenz = rst.Fields(0).Value.ToString
    End If
    rst.Close()
    intErrVerbose = 18001
    If IsNumeric(strLizenz) Then
        ' A non-numeric license text is passed to fktPermission as 0.
        intI = fktPermission(strLizenz)
    Else ' internes Datensatzformat mit Lizenz#0
        intI = fktPermission(0)
    End If
    ' A positive fktPermission result ends with 0 and writes no file, so the return value alone
    ' does not separate this case from a finished export.
    If intI > 0 Then
        fktAbrBSyncLodas = 0
        Exit Function
    End If

    ' The location comes from mdb.StdFil here, not from StammFil as in the master-data export.
    intErrVerbose = 18002
    ' Ermitteln des Mandanten.
    intStandort = mdb.StdFil()

    intErrVerbose = 18003

    ' Same INI handling as the master-data export: a missing number is reported, and the export
    ' continues with 0.
    varTest = Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(intStandort, "000000"), "Mandantennummer", My.Application.Info.DirectoryPath & "\LODAS.INI")

    intErrVerbose = 18004

    If varTest & "" = "" Then
        varTest = MsgBox("Die Mandantennummer für '" & VB6.Format(intStandort, "000000") & "' ist nicht festgelegt." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\LODAS.INI).", MsgBoxStyle.Critical, strVersion)
        strMandant = 0
    Else
        strMandant = varTest
    End If

    intErrVerbose = 18005

    'Beraternummer ermitteln
    varTest = Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(intStandort, "000000"), "Beraternummer", My.Application.Info.DirectoryPath & "\LODAS.INI")

    If varTest & "" = "" Then
        varTest = MsgBox("Die Beraternummer für '" & VB6.Format(intStandort, "000000") & "' ist nicht festgelegt." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\LODAS.INI).", MsgBoxStyle.Critical, strVersion)
        strBerater = 0
    Else
        strBerater = varTest
    End If

    intErrVerbose = 18006

    ' With no personnel data the function returns 0 before any dialog or file.
    intStammAnzahl = mdb.StdCount ' Ermitteln, wieviele Personaldaten-Datensätze in der MDB vorliegen.
    If intStammAnzahl = 0 Then
        varTest = MsgBox("Es sind keine Daten eingelesen worden.", MsgBoxStyle.Information, strVersion)
        fktAbrBSyncLodas = 0
        Exit Function
    Else
        intErrVerbose = 18007
        reg = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", False)
        If reg Is Nothing Then
            MyDir = "C:\TEMP"
        Else
            MyDir = reg.GetValue("LastOutputDir")
            reg.Close()
        End If
        ' Unlike the master-data export, the remembered folder is created when it no longer
        ' exists.
        If Dir(MyDir, FileAttribute.Directory) = "" Then
            Pit_COM_DLL_1FileSystem_definst.MakeDir(MyDir)
        End If

        intErrVerbose = 18008
        ' The suggested file name joins the four-digit year and two-digit month after LODAS_BEW;
        ' for example, month 3 ends in 03.TXT.
        varTest = Pit_COM_DLL_1Dialogs_definst.FileSaveDialog(0, False, "TXT", "Bewegungsdatenexport (Datev Lodas)", MyDir, "LODAS_BEW" & VB6.Format(lngJahr, "0000") & VB6.Format(intMonat, "00") & ".TXT")
        varTest = re.Replace(varTest, "*.", "\1")
        ' Falls der Benutzer im Datei-Speichern-Dialog abgebrochen hat, dann die Funktion beenden.
        If varTest & "" = "" Then
            ' The cancel note is appended to existing messages. The function returns 0 and writes
            ' no file.
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Bewegungsdatenexport (Datev Lodas) abgebrochen."
            fktAbrBSyncLodas = 0
            Exit Function
        End If
        ' Replaces the message area with the export title, and later error notices are appended
        ' below it.
        frmLohnEx1.ctlMsg.Text = "Bewegungsdatenexport (Datev Lodas)" & vbCrLf
        strDateiname = Trim(varTest)


        reg = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx", True)
        If reg Is Nothing Then
            reg = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\\LohnEx")
        End If
        ' The chosen file's folder is stored as LastOutputDir, which both exports read for their
        ' next dialog.
        reg.SetValue("LastOutputDir", Pit_COM_DLL_1FileSystem_definst.SplitPath(5, strDateiname))
        reg.Close()

        If Pit_COM_DLL_1FileSystem_definst.FileExists(strDateiname) Then
            Kill(strDateiname)
        End If

        intErrVerbose = 18009
        intTexthandle = FreeFile()

        intErrVerbose = 18010
        ' The header matches the master-data export except that no StammdatenGueltigAb line is
        ' written.
        FileOpen(intTexthandle, strDateiname, OpenMode.Output)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg1)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg2)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg3)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg4 & VB6.Format(strBerater, "0000000"))
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg5 & VB6.Format(strMandant, "00000"))
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg6)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg7)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg8)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg9)
        PrintLine(intTexthandle, conDATEVLODASASCIIAllg11)

        ' Die Lohnarten lesen.
        intErrVerbose = 18011

        strSQL = "SELECT * FROM tblLohnarten;"
        ' All wage types are loaded once. Each column later narrows them with Filter instead of
        ' running a new query.
        rst.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        intErrVerbose = 18012

        strSQL = "SELECT * FROM tblLODAS WHERE (StammBew='B') ORDER BY LODASSatznummer, LODASID;"
        ' Posting layout rows. Their description lines start at record number 20, so the layout
        ' needs rows for 20, 21 and so on without gaps.
        rstLODAS.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        intErrVerbose = 18013
        ' Reihenfolge der Felder des Datensatzes.
        intSatznummer = 20 'conDatevSatznummerBewegungsdaten
        With rstLODAS
            Do
                .Filter = "LODASSatznummer=" & intSatznummer
                If .EOF Then Exit Do

                intErrVerbose = 18014
                strTMP = VB6.Format(intSatznummer, "") & ";" & .Fields("LODASTabelle").Value & ";"
                Do
                    intErrVerbose = 18015
                    strTMP = strTMP & .Fields("LODASFeld").Value & ";"
                    .MoveNext()
                Loop Until .EOF

                intErrVerbose = 18016
                PrintLine(intTexthandle, strTMP)
                intErrVerbose = 18017
                intSatznummer = intSatznummer + 1

            Loop
        End With


        PrintLine(intTexthandle, "[Bewegungsdaten]")

        intErrVerbose = 18018
        ' The maximum comes from StammCount while the loop walks rstAbrechnungsdaten, so the value
        ' is clamped with Math.Min further down.
        intStammAnzahl = mdb.StammCount
        ' Kleine Grafik zum Anzeigen des Fortschritts.
        frmLohnEx1.ProgressBar1.Maximum = intStammAnzahl
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True
        intStammAnzahl = 0

        ' Starts at the first row whatever the caller's position was, and leaves the caller's
        ' recordset at EOF on return.
        rstAbrechnungsdaten.MoveFirst()
        Do While Not rstAbrechnungsdaten.EOF
            intErrVerbose = 18019
            intP = rstAbrechnungsdaten.Fields("persnr").Value

            intErrVerbose = 18020
            ' Each person is processed against every column of strLeistung, in array order. A name
            ' that is not a field of rstAbrechnungsdaten raises an ADO error and ends the export
            ' through L0.
            For Each strLohnart In strLeistung

                intErrVerbose = 18021
                ' intKG takes the last two characters when they are numeric; for example, a name
                ' ending in 12 gives 12. Otherwise it is 0.
                If IsNumeric(Right(strLohnart, 2)) Then
                    intKG = Right(strLohnart, 2)
                Else
                    intKG = 0
                End If

                intErrVerbose = 18022
                ' First pass: only a non-zero column value leads to a wage-type lookup. The
                ' tblLohnZeiten pass below runs for every column, whatever the value.
                If rstAbrechnungsdaten.Fields(strLohnart).Value <> 0 Then

                    intErrVerbose = 18023
                    ' Wage types are matched by Algorithmus text of the form strTTG/column S0. For
                    ' example, strTTG T1 with column ST gives T1/STS0.
                    strTTGEuro = strTTG & "/" & strLohnart & "S0"

                    rst.Filter = "Algorithmus='" & strTTGEuro & "'"

                    ' Without a match the error is reported, and the column gives no first-pass
                    ' posting.
                    If rst.EOF Then
                        ' hier Lohnart.
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strTTGEuro & " ist in webOpti.PM nicht definiert!" & vbCrLf
                    Else
                        intErrVerbose = 18024
                        ' Several wage types may share one Algorithmus. Each one that passes the
                        ' checks writes its own line.
                        Do While Not rst.EOF

                            intErrVerbose = 18025
                            ' LAMand must be numeric, because it becomes the wage-type number in
                            ' the posting line.
                            If IsNumeric(rst.Fields("LAMand").Value) Then

                                If IsNumeric(rst.Fields("TransA").Value) Then

                                    intErrVerbose = 18026
                                    ' A wage type with TransA 0 is skipped without a message.
                                    If rst.Fields("TransA").Value <> 0 Then

                                        intErrVerbose = 18027
                                        strDATEVStunden = ""
                                        strTTGStunden = ""
                                        dblBetrag = 0

                                        If rst.Fields("TransA").Value & "" = "" Then
                                            dblTransA = 0
                                        Else
                                            dblTransA = NZD(rst.Fields("TransA").Value, 0)
                                        End If

                                        ' BS decides the quantity source and the key. The listed
                                        ' codes take the column value with key 1. Codes 8 and 13
                                        ' take ProdStunden or UnprodStunden as quantity and the
                                        ' column value as amount. Codes 2 and 3 give keys 2 and 3.
                                        ' Code 0 and unknown codes give quantity 0, and so no
                                        ' line.
                                        Select Case rst.Fields("BS").Value

                                            Case 1, 5, 6, 7, 9, 10, 11, 12, 14, 15, 16, 17, 18, 19, 4

                                                intErrVerbose = 18028
                                                If Not dblTransA = 0 Then
                                                    dblTransB = rstAbrechnungsdaten.Fields(strLohnart).Value * Math.Sign(dblTransA) ' der Quelldatensatz enthält Anzahl
                                                Else
                                                    dblTransB = 0
                                                End If
                                                intBuchungsschluessel = 1

                                            Case 8

                                                intErrVerbose = 18029
                                                If Not dblTransA = 0 Then
                                                    ' Example for code 8: column value 250, ProdStunden
                                                    ' 20 and TransA 1 give quantity 20, amount 250 and
                                                    ' key 1.
                                                    dblTransB = rstAbrechnungsdaten.Fields("ProdStunden").Value * Math.Sign(dblTransA) ' der Quelldatensatz enthält Anzahl
                                                Else
                                                    dblTransB = 0
                                                End If
                                                dblBetrag = NZD(rstAbrechnungsdaten.Fields(strLohnart).Value, 0)
                                                intBuchungsschluessel = 1

                                            Case 13

                                                intErrVerbose = 18030
                                                If Not dblTransA = 0 Then
                                                    ' Code 13 works like code 8 but takes UnprodStunden
                                                    ' as the quantity.
                                                    dblTransB = rstAbrechnungsdaten.Fields("UnprodStunden").Value * Math.Sign(dblTransA) ' der Quelldatensatz enthält Anzahl
                                                Else
                                                    dblTransB = 0
                                                End If
                                                dblBetrag = NZD(rstAbrechnungsdaten.Fields(strLohnart).Value, 0)
                                                intBuchungsschluessel = 1

                                            Case 2

                                                intErrVerbose = 18031
                                                If Not dblTransA = 0 Then
                                                    dblTransB = rstAbrechnungsdaten.Fields(strLohnart).Value * Math.Sign(dblTransA) ' der Quelldatensatz enthält Anzahl
                                                Else
                                                    dblTransB = 0
                                                End If
                                                intBuchungsschluessel = 2

                                            Case 3

                                                intErrVerbose = 18032
                                                If Not dblTransA = 0 Then
                                                    dblTransB = rstAbrechnungsdaten.Fields(strLohnart).Value * Math.Sign(dblTransA) ' der Quelldatensatz enthält Anzahl
                                                Else
                                                    dblTransB = 0
                                                End If
                                                intBuchungsschluessel = 3

                                            Case 0

                                                dblTransB = 0
                                                intBuchungsschluessel = 1

                                            Case Else

                                                dblTransB = 0
                                                ' An unknown BS is reported. The zero quantity then
                                                ' suppresses the line, and the key keeps whatever
                                                ' value it had before.
                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strTTGEuro & " hat einen unbekannten Buchungsschlüssel!" & vbCrLf

                                        End Select

                                        intErrVerbose = 18033
                                        ' transB formatieren
                                        strTransA_String = IIf(dblTransB >= 0, "+", "") & CStr(CInt(dblTransB * 100))

                                        intErrVerbose = 18034
                                        ' Betrag formatieren
                                        If dblBetrag = 0 Then
                                            ' In this pass only BS 8 and 13 set an amount; every
                                            ' other code leaves the amount column empty.
                                            strDATEVBetrag = ""
                                        Else
                                            strDATEVBetrag = VB6.Format(dblBetrag, "0.00")
                                        End If

                                        intErrVerbose = 18035
                                        ' A zero quantity writes nothing; only a non-zero one
                                        ' produces a posting line.
                                        If dblTransB = 0 Then
                                            ' Dient der Unterbindung von Fehlermeldungen, damit der Anwender nicht verwirrt wird.
                                        Else
                                            ' Two decimals, with a minus sign for negatives and no
                                            ' plus sign; for example, -7.5 gets two decimal
                                            ' places.
                                            strTransA_String = VB6.Format(dblTransB, "0.00")
                                            ' Line layout: 20; personnel number; the date from
                                            ' fktMonatBeg(lngJahr, intMonat) as DD.MM.YYYY;
                                            ' quantity; key; LAMand; amount; and two empty
                                            ' columns, each followed by ';'.
                                            PrintLine(intTexthandle, conDatevSatznummerBewegungsdaten & ";" & VB6.Format(intP, "") & ";" & VB6.Format(Day(fktMonatBeg(lngJahr, intMonat)), "00") & "." & VB6.Format(Month(fktMonatBeg(lngJahr, intMonat)), "00") & "." & VB6.Format(Year(fktMonatBeg(lngJahr, intMonat)), "0000") & ";" & strTransA_String & ";" & VB6.Format(intBuchungsschluessel, "") & ";" & VB6.Format(rst.Fields("LAMand").Value, "") & ";" & strDATEVBetrag & ";" & strDATEVStunden & ";" & strTTGStunden & ";")
                                            intErrVerbose = 18036
                                        End If
                                    End If
                                Else
                                    intErrVerbose = 18037
                                    ' A non-numeric TransA is reported under the label
                                    ' Multiplikator.
                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strTTGEuro & " hat keine Angabe im Feld 'Multiplikator'!" & vbCrLf
                                End If
                            Else
                                ' A non-numeric LAMand is reported under the label Lohnart extern.
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strTTGEuro & " hat keine Angabe im Feld 'Lohnart extern'!" & vbCrLf
                            End If

                            intErrVerbose = 18038
                            rst.MoveNext()

                        Loop

                    End If
                End If

                intErrVerbose = 18039
                ' Second pass: the person's hours for this column and location, summed per
                ' Lohnstufe and Basislohn. Apostrophes in the column name are doubled to keep the
                ' SQL literal intact. For example, rows (A, 12.00, 6 h), (A, 12.00, 4 h) and (B,
                ' 14.00, 5 h) give two groups: 10 h at 12.00 and 5 h at 14.00.
                strSQL = "SELECT Lohnstufe, SUM(Stunden) AS GesStunden, Basislohn FROM tblLohnZeiten WHERE (persnr=" & intP & ") AND (Fil=" & intStandort & ") AND (Algorithmus='" & Replace(CStr(strLohnart), "'", "''") & "') GROUP BY Lohnstufe, Basislohn;"

                intErrVerbose = 18040
                ' Opened for every column and closed at the end of that column, so the same object
                ' can be reused.
                rstPersLohnZeiten.Open(strSQL, mdb.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                intErrVerbose = 18041
                ' This guard is needed because the Do … Loop Until below runs its body once before
                ' testing EOF.
                If Not rstPersLohnZeiten.EOF Then
                    Do
                        ' Fields(1) is GesStunden. A group whose sum is not numeric, such as a
                        ' null sum, is skipped.
                        If IsNumeric(rstPersLohnZeiten.Fields(1).Value) Then

                            intErrVerbose = 18042
                            strTTGEuro = strTTG & "/" & strLohnart & "S0"
                            ' Same wage-type lookup as in the first pass. Setting Filter again
                            ' returns rst to the first match after an earlier loop left it at EOF.
                            rst.Filter = "Algorithmus='" & strTTGEuro & "'"

                            If rst.EOF Then
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strTTGEuro & " ist in Opti.PM nicht definiert!" & vbCrLf
                            Else
                                intErrVerbose = 18043
                                Do While Not rst.EOF
                                    ' Here a non-numeric LAMand skips the wage type without a
                                    ' message.
                                    If IsNumeric(rst.Fields("LAMand").Value) Then
                                        intErrVerbose = 18044
                                        If IsNumeric(rst.Fields("TransA").Value) Then

                                            intErrVerbose = 18045
                                            If rst.Fields("TransA").Value <> 0 Then

                                                intErrVerbose = 18046
                                                strDATEVStunden = ""
                                                strTTGStunden = ""
                                                dblBetrag = 0
                                                intErrVerbose = 18047
                                                If rst.Fields("TransA").Value & "" = "" Then
                                                    dblTransA = 0
                                                Else
                                                    dblTransA = NZD(rst.Fields("TransA").Value, 0)
                                                End If

                                                intErrVerbose = 18048
                                                If Not dblTransA = 0 Then
                                                    ' The quantity is the group's hour sum, signed by
                                                    ' TransA.
                                                    dblTransB = rstPersLohnZeiten.Fields(1).Value * Math.Sign(dblTransA) ' der Quelldatensatz enthält Anzahl
                                                Else
                                                    dblTransB = 0
                                                End If

                                                intErrVerbose = 18049
                                                ' In this pass BS only chooses the key. Code 0 and
                                                ' unknown codes zero the quantity, so no line
                                                ' follows.
                                                Select Case rst.Fields("BS").Value
                                                    Case 1, 5, 6, 7, 9, 10, 11, 12, 14, 15, 16, 17, 18, 19, 4
                                                        intBuchungsschluessel = 1
                                                    Case 8
                                                        intBuchungsschluessel = 1
                                                    Case 13
                                                        intBuchungsschluessel = 1
                                                    Case 2
                                                        intBuchungsschluessel = 2
                                                    Case 3
                                                        intBuchungsschluessel = 3
                                                    Case 0
                                                        dblTransB = 0
                                                        intBuchungsschluessel = 1
                                                    Case Else
                                                        dblTransB = 0
                                                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strTTGEuro & " hat einen unbekannten Buchungsschlüssel!" & vbCrLf
                                                End Select

                                                intErrVerbose = 18050
                                                ' The amount is the group's Basislohn, so each wage
                                                ' level becomes its own line. For example, 10 h at
                                                ' 12.00 writes quantity 10 and amount 12.00.
                                                dblBetrag = NZD(rstPersLohnZeiten.Fields(2).Value, 0)

                                                intErrVerbose = 18051
                                                ' transB formatieren
                                                strTransA_String = IIf(dblTransB >= 0, "+", "") & CStr(CInt(dblTransB * 100))

                                                intErrVerbose = 18052
                                                ' Betrag formatieren
                                                If dblBetrag = 0 Then
                                                    strDATEVBetrag = ""
                                                Else
                                                    strDATEVBetrag = VB6.Format(dblBetrag, "0.00")
                                                End If

                                                intErrVerbose = 18053
                                                strTransA_String = VB6.Format(dblTransB, "0.00")
                                                ' As in the first pass, a zero quantity writes no line.
                                                If dblTransB <> 0 Then PrintLine(intTexthandle, conDatevSatznummerBewegungsdaten & ";" & VB6.Format(intP, "") & ";" & VB6.Format(Day(fktMonatBeg(lngJahr, intMonat)), "00") & "." & VB6.Format(Month(fktMonatBeg(lngJahr, intMonat)), "00") & "." & VB6.Format(Year(fktMonatBeg(lngJahr, intMonat)), "0000") & ";" & strTransA_String & ";" & VB6.Format(intBuchungsschluessel, "") & ";" & VB6.Format(rst.Fields("LAMand").Value, "") & ";" & strDATEVBetrag & ";" & strDATEVStunden & ";" & strTTGStunden & ";")
                                                intErrVerbose = 18054
                                            End If
                                        Else
                                            intErrVerbose = 18055
                                            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strTTGEuro & " hat keine Angabe im Feld 'Multiplikator'!" & vbCrLf
                                        End If
                                    End If
                                    rst.MoveNext()
                                Loop '.EOF
                            End If
                        End If
                        rstPersLohnZeiten.MoveNext()
                    Loop Until rstPersLohnZeiten.EOF
                End If

                intErrVerbose = 18056
                rstPersLohnZeiten.Close()
            Next

            intErrVerbose = 18057
            intStammAnzahl = intStammAnzahl + 1
            ' Clamped because the loop may see more rows than StammCount, and the ProgressBar
            ' refuses a value above its Maximum.
            frmLohnEx1.ProgressBar1.Value = Math.Min(intStammAnzahl, frmLohnEx1.ProgressBar1.Maximum)
            rstAbrechnungsdaten.MoveNext()
        Loop

        frmLohnEx1.ProgressBar1.Visible = False

        intErrVerbose = 18058
        rstLODAS.Close()

        intErrVerbose = 18059
        rst.Close()


        intErrVerbose = 18060
        PrintLine(intTexthandle, "[Hinweisdaten]")
        ' Shows mdb.StdFil here, because intStandort is not changed during this export.
        PrintLine(intTexthandle, "'Mandant: " & intStandort & "'")
        PrintLine(intTexthandle, "'Die Übergabedatei (Bewegungsdaten) wurde am " & Today & " um " & TimeOfDay & " erzeugt mit " & strVersion & "'")

        FileClose(intTexthandle)

        ' Appended to the error notices collected during the run, so any FEHLER lines stay visible
        ' above it.
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Die Übernahmedatei " & strDateiname & " (Datev LODAS Bewegungsdaten) wurde bereitgestellt." & vbCrLf

        fktAbrBSyncLodas = 0

    End If
    Exit Function

L0:

    ' Errors return the error ID, so the return value tells the caller that the export failed.
    FileClose(intTexthandle)
    varTest = MsgBox(strTEMP & vbCr & Err.Description & vbCr & "Fehler-ID=" & intErrVerbose, MsgBoxStyle.Exclamation, strVersion)
    fktAbrBSyncLodas = intErrVerbose

End Function

End Module
