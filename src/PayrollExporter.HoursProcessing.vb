' Builds one tblStdTemp row per employee listed in tblPTemp, for the month and year typed into
' frmLohnEx1, from tblPTemp, the wage master rows in tblLohn and the weekly hour rows in tblStd.
' For each employee it copies the base fields and wage values, then walks every tblStd week row
' slot by slot, keeps only days in the chosen month, marks day columns with the day's code and
' adds the hours into per-code totals. Those totals, minus hours already booked per code in
' tblLohnZeiten, are written back to the same row with the summed ANleist counts. Every recordset
' shares one PayrollDatabase connection, which must open first and is closed at the end or by the
' error handler. Option Strict Off lets field values be added, compared and assigned directly
' without casts.
Option Strict Off
Option Explicit On

Partial Friend Class PayrollExporter

    ''' <summary>
    ''' Returns 0 on success and also when month or year is missing, so a caller cannot tell those
    ''' two apart by the result; it returns an empty string when ConInit reports a positive value.
    ''' </summary>
    Function fktStdVerarbeiten()
        Dim KW1 As Double
        Dim dbZuschlagslohn As Double
        ' Per-employee sums of the tblStd columns ANleistNN_anz; ReDim gives indices 0 to 46, and
        ' only 2 to 46 are reset, filled and read.
        Dim dtMTL() As Double

        Dim X As Object
        Dim intMonat As Short
        Dim KW As Integer
        Dim intJahr As Integer
        ' Step counter set before each stage; the error handler shows it as Fehler-ID and uses its
        ' range to decide whether the connection needs closing.
        Dim i As Short
        Dim intLeist As Short
        Dim intAnzahl As Short
        Dim PersNr As Integer
        Dim FilNr As Integer
        Dim intWoTag As Short
        Dim intTag As Integer

        Dim clsMDB As New PayrollDatabase
        Dim rsTempWrite As New ADODB.Recordset
        Dim rsTempRead As New ADODB.Recordset
        Dim rsStd As New ADODB.Recordset
        Dim rsStd1 As New ADODB.Recordset
        Dim rsLohn As New ADODB.Recordset
        Dim strSQL As String
        Dim strOut As String
        Dim strCode As String
        Dim strZeit As String
        ' Sum of A and F day hours plus dtMTL(24) and dtMTL(25); it is written as ProdStunden.
        Dim dbStd22 As Double
        ' Sum of U, S, K, W, T and V day hours plus dtMTL(21), dtMTL(22) and dtMTL(42); it is
        ' written as UnprodStunden.
        Dim dbStd40 As Double
        Dim dbAStd As Double
        Dim dbUStd As Double
        Dim dbSStd As Double
        Dim dbKStd As Double
        Dim dbWStd As Double
        Dim dbPStd As Double
        Dim dbFStd As Double
        Dim dbTStd As Double
        Dim dbVStd As Double
        Dim dbBStd As Double
        Dim dbYStd As Double
        Dim dbMStd As Double
        Dim dbEStd As Double
        Dim dbXStd As Double
        Dim dbNStd As Double
        Dim dbLWert As Double
        Dim dbSchulStunden As Double
        ' Hours already booked in tblLohnZeiten for each code; each is subtracted from the
        ' matching day-code total before it is stored.
        Dim dbAZeiten As Double
        Dim dbKZeiten As Double
        Dim dbFZeiten As Double
        Dim dbVZeiten As Double
        Dim dbTZeiten As Double
        Dim dbUZeiten As Double
        Dim dbSZeiten As Double
        Dim dbWZeiten As Double
        ' Read once per employee from the first tblStd row, not summed over the week rows.
        Dim dbMonat As Double
        Dim dbZMonat As Double
        ' Hours and LWert of the single day slot being processed, reused for every slot.
        Dim dtMonat As Double
        Dim dtZMonat As Double
        Dim dbVWMonat As Double
        Dim dbVWVormonat As Double
        Dim dbKWert As Double
        Dim dbUMonat As Double
        Dim dbAnleist19 As Double
        Dim dbAnleist20 As Double
        Dim dtSumBasis As Double
        Dim dbZK1 As Double

        ReDim dtMTL(46)


        ' From here on any runtime error jumps to the handler with the current value of i; the two
        ' checks below run before the connection opens and leave through a normal Return.
        On Error GoTo err_fktStdVerarbeiten
        i = 1
        ' The month comes from the form text, not the data; a non-numeric value shows a message
        ' and ends with 0 before any database work.
        X = frmLohnEx1.ctlStdInMonat.Text
        If IsNumeric(X) Then
            intMonat = CShort(X)
        Else
            X = MsgBox("Bitte lesen Sie zuerst Daten ein!", MsgBoxStyle.Information, LohnExHelpers.strVersion)
            Return 0
        End If

        i = 2
        X = frmLohnEx1.ctlStdInJahr.Text
        If IsNumeric(X) Then
            intJahr = CInt(X)
        Else
            X = MsgBox("Bitte lesen Sie zuerst Daten ein!", MsgBoxStyle.Information, LohnExHelpers.strVersion)
            Return 0
        End If

        i = 3
        ' The message box on the form is reset here and then grows by one line per employee.
        frmLohnEx1.ctlMsg.Text = "Lohnverarbeitung wird gestartet..." & vbNewLine
        ' DoEvents lets the form repaint so the start message appears before the long loop; it is
        ' called again for every employee.
        System.Windows.Forms.Application.DoEvents()

        'MDB oeffnen
        i = 4
        ' A positive result from ConInit ends the run at once, before tblStdTemp is touched and
        ' before any recordset is opened.
        If clsMDB.ConInit(LohnExHelpers.strMDBFile, "<MDB-PASSWORD>") > 0 Then Return ""

        i = 5
        ' Runs before tblStdTemp is opened for appending, so the rows added below go into the
        ' table after this call.
        clsMDB.StdTempClear()

        i = 6
        strSQL = "SELECT * FROM tblStdTemp;"
        ' A dynamic cursor with optimistic locking supports the AddNew and repeated Update calls
        ' that build each output row.
        rsTempWrite.Open(strSQL, clsMDB.conMDB, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        strSQL = "SELECT * FROM tblLohn;"
        ' Opened once as a keyset and narrowed per employee with Filter instead of running a new
        ' query per employee.
        rsLohn.Open(strSQL, clsMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        'Personaldaten oeffnen (um Grunddaten zu uebernehmen)
        i = 7

        strSQL = "SELECT COUNT(*) FROM tblPTemp;"
        ' The count is taken with a separate query only to size the progress bar; the recordset is
        ' closed and reopened for the rows.
        rsTempRead.Open(strSQL, clsMDB.conMDB)
        i = 8

        ' CShort raises an overflow above 32767 employees, which reaches the handler with
        ' Fehler-ID 8.
        intAnzahl = CShort(rsTempRead.Fields(0).Value)
        rsTempRead.Close()

        i = 9
        'Progressbalken einschalten
        frmLohnEx1.ProgressBar1.Maximum = intAnzahl
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True

        i = 10
        strSQL = "SELECT * FROM tblPTemp;"
        rsTempRead.Open(strSQL, clsMDB.conMDB)

        i = 11

        ' Testing EOF before the Do loop is what lets the Loop Until form below assume at least
        ' one employee row.
        If rsTempRead.EOF = True Then
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Keine Personaldaten vorhanden."
        Else
            i = 12
            ' intAnzahl is reused as the progress counter once the count has been taken.
            intAnzahl = 0
            Do
                i = 13
                ' persnr and Fil together identify an employee everywhere below: in the Filter, in
                ' every tblStd and tblLohnZeiten query and in the output row.
                PersNr = CInt(rsTempRead.Fields("persnr").Value)
                FilNr = CInt(rsTempRead.Fields("Fil").Value)
                i = 14
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & PersNr & "... OK" & vbNewLine
                System.Windows.Forms.Application.DoEvents()

                i = 15
                'Neuen Datensatz anlegen
                With rsTempWrite
                    i = 16
                    ' The new row stays the current record of rsTempWrite for the whole employee,
                    ' so every later field write and Update in this pass goes to it.
                    .AddNew()
                    .Fields("persnr").Value = PersNr
                    .Fields("Fil").Value = FilNr
                    .Fields("Name").Value = rsTempRead.Fields("Name").Value
                    .Fields("Vorname").Value = rsTempRead.Fields("Vorname").Value
                    .Fields("KSt").Value = rsTempRead.Fields("KSt").Value
                    .Fields("ttg").Value = rsTempRead.Fields("ttg").Value
                    .Fields("Pfaend").Value = rsTempRead.Fields("Pfaend").Value
                    .Fields("VStrafe").Value = rsTempRead.Fields("VStrafe").Value
                    .Fields("ANLEIST19").Value = rsTempRead.Fields("MALEIST19").Value
                    .Fields("ANLEIST20").Value = rsTempRead.Fields("MALEIST20").Value
                    i = 17
                    'Stammdaten aus rsLohn lesen
                    rsLohn.Filter = "persnr=" & PersNr & " AND Fil=" & FilNr
                    If rsLohn.EOF = False Then
                        .Fields("IRMAZ").Value = rsLohn.Fields("MAleist10").Value
                        .Fields("stdlohn").Value = rsLohn.Fields("MAleist01").Value
                        ' The smaller of MAleist01 and MAleist17, plus MAleist11; for example 15
                        ' and 14 with an allowance of 1 gives 14 + 1 = 15.
                        .Fields("Zuschlagslohn").Value = IIf(rsLohn.Fields("MAleist01").Value > rsLohn.Fields("MAleist17").Value, rsLohn.Fields("MAleist17").Value, rsLohn.Fields("MAleist01").Value) + rsLohn.Fields("MAleist11").Value
                        .Fields("GLohn").Value = rsLohn.Fields("MAleist16").Value
                        .Fields("LZulage").Value = rsLohn.Fields("MAleist11").Value
                        .Fields("LZulageUP").Value = rsLohn.Fields("MAleist12").Value

                        ' azs31 holds just the smaller of MAleist01 and MAleist17, without
                        ' MAleist11; with the figures above it is 14.
                        .Fields("azs31").Value = IIf(rsLohn.Fields("MAleist01").Value > rsLohn.Fields("MAleist17").Value, rsLohn.Fields("MAleist17").Value, rsLohn.Fields("MAleist01").Value)
                        ' For example MAleist01 = 15, MAleist11 = 1, MAleist16 = 12 and MAleist12
                        ' = 0.5 give 16 - 12.5 = 3.5.
                        .Fields("PGLohn").Value = (rsLohn.Fields("MAleist01").Value + rsLohn.Fields("MAleist11").Value) - (rsLohn.Fields("MAleist16").Value + rsLohn.Fields("MAleist12").Value)
                    End If
                    .Fields("ein").Value = rsTempRead.Fields("ein").Value
                    .Fields("aus").Value = rsTempRead.Fields("aus").Value
                    i = 18
                    ' The first Update saves the base row, so the day-code writes further down
                    ' modify an existing record.
                    .Update()
                End With
                i = 19

                'Lohnverarbeitungsfelder initialisieren
                i = 20
                ' Every accumulator is reset here because the same variables are reused for each
                ' employee; without this the totals would carry over.
                dbAStd = 0
                dbUStd = 0
                dbSStd = 0
                dbKStd = 0
                dbWStd = 0
                dbPStd = 0
                dbFStd = 0
                dbLWert = 0
                dbZuschlagslohn = 0
                dbSchulStunden = 0
                dbStd22 = 0
                dbStd40 = 0
                dbTStd = 0
                dbVStd = 0
                dbBStd = 0
                dbYStd = 0
                dbMStd = 0
                dbEStd = 0
                dbXStd = 0
                dbNStd = 0
                dbAnleist19 = 0
                dbAnleist20 = 0

                i = 21
                ' dtMTL is cleared per employee for the same reason; indices 0 and 1 are never
                ' used.
                For intLeist = 2 To 46
                    dtMTL(intLeist) = 0
                Next intLeist
                dbUMonat = 0

                i = 22
                ' Each employee's tblStd rows are the week rows that the loop below walks; the
                ' recordset is closed again after the branch, whichever way it goes.
                strSQL = "SELECT * FROM tblStd WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ");"
                rsStd.Open(strSQL, clsMDB.conMDB)
                i = 23
                ' With no week rows the output row gets zeros for these fields only; the hour
                ' total fields and the ANleist counts are not written in this branch.
                If rsStd.EOF Then
                    i = 24
                    ' Leere Felder setzen
                    With rsTempWrite
                        .Fields("OTStunden").Value = 0
                        ' Overrides the MALEIST19 and MALEIST20 values copied from tblPTemp just
                        ' above; the other branch overrides them too, with values from tblStd.
                        .Fields("ANLEIST19").Value = 0
                        .Fields("ANLEIST20").Value = 0
                        .Fields("KWert").Value = 0
                        .Fields("LWert").Value = 0
                        .Update()
                    End With
                Else
                    i = 25
                    ' This and the following single values are taken from the first tblStd row
                    ' only, before the week loop moves the cursor; a Null becomes 0.
                    If IsDBNull(rsStd.Fields("ANLEIST19").Value) = True Then
                        dbAnleist19 = 0
                    Else
                        ' CSng narrows the value to Single precision before it is held in the
                        ' Double.
                        dbAnleist19 = CSng(rsStd.Fields("ANLEIST19").Value)
                    End If

                    If IsDBNull(rsStd.Fields("ANLEIST20").Value) = True Then
                        dbAnleist20 = 0
                    Else
                        dbAnleist20 = CSng(rsStd.Fields("ANLEIST20").Value)
                    End If

                    i = 26
                    If IsDBNull(rsStd.Fields("LMonat").Value) = True Then
                        dbMonat = 0
                    Else
                        dbMonat = CSng(rsStd.Fields("LMonat").Value)
                    End If
                    If IsDBNull(rsStd.Fields("ZMonat").Value) = True Then
                        dbZMonat = 0
                    Else
                        dbZMonat = CSng(rsStd.Fields("ZMonat").Value)
                    End If


                    If IsDBNull(rsStd.Fields("kto_vaz_vormonat").Value) = True Then
                        dbVWVormonat = 0
                    Else
                        dbVWVormonat = CSng(rsStd.Fields("kto_vaz_vormonat").Value)
                    End If
                    ' For example ZMonat = 12.5 and kto_vaz_vormonat = 10 give KWert = 2.5.
                    dbKWert = dbZMonat - dbVWVormonat

                    If IsDBNull(rsStd.Fields("kto_vaz").Value) = True Then
                        dbVWMonat = 0
                    Else
                        dbVWMonat = CSng(rsStd.Fields("kto_vaz").Value)
                    End If

                    If IsDBNull(rsStd.Fields("UMonat").Value) = True Then
                        dbUMonat = 0.0#
                    Else
                        dbUMonat = CSng(rsStd.Fields("UMonat").Value)
                    End If

                    i = 27
                    ' Each row is one calendar week, identified by its kw column, and every row's
                    ' days are added into the same per-employee totals.
                    Do Until rsStd.EOF
                        i = 28
                        KW = CInt(rsStd.Fields("kw").Value)

                        ' In December a week numbered 1 is looked up as week 53 with the same
                        ' intJahr.
                        If intMonat = 12 And KW = 1 Then
                            KW = 53
                        End If
                        'dtMTL uebergeben
                        For intLeist = 2 To 46
                            ' Null or non-numeric counts are skipped, so one empty column does not
                            ' stop the rest of the week from being summed.
                            If IsNumeric(rsStd.Fields("ANleist" & Format(intLeist, "00") & "_anz").Value) Then
                                dtMTL(intLeist) = dtMTL(intLeist) + rsStd.Fields("ANleist" & Format(intLeist, "00") & "_anz").Value
                            End If
                        Next intLeist

                        i = 29

                        'Tagesweise alle werte uebergeben
                        dtSumBasis = 0
                        ' Eight slots, T0d to T7d: slot 0 is looked up with weekday 1, the same as
                        ' slot 1, and is booked to the calendar day before that date.
                        For intWoTag = 0 To 7
                            i = 30
                            strZeit = "T" & Format((intWoTag), "") & "d"
                            X = LohnExHelpers.fktKW_To_Date(intJahr, KW, IIf(intWoTag = 0, 1, intWoTag))

                            ' A slot whose lookup does not yield a date is skipped entirely, both
                            ' for the day columns and for the hour totals.
                            If IsDate(X) = True Then
                                i = 31
                                ' Only slots whose date falls in the processed month count, so a
                                ' week that spans two months contributes only its days in this
                                ' month.
                                If DatePart(DateInterval.Month, CDate(LohnExHelpers.fktKW_To_Date(intJahr, KW, IIf(intWoTag = 0, 1, intWoTag)))) = intMonat Then

                                    i = 32

                                    If intWoTag = 0 Then
                                        intTag = DatePart(DateInterval.Day, CDate(LohnExHelpers.fktKW_To_Date(intJahr, KW, 1)))
                                        ' If weekday 1 of the week is the 1st of the month, the
                                        ' day before lies in the previous month, so intTag is 0
                                        ' and no tagNN column is written, though the slot's hours
                                        ' are still counted.
                                        If intTag = 1 Then
                                            intTag = 0
                                        Else
                                            ' Otherwise slot 0 goes to the day before weekday 1;
                                            ' if that date is the 15th, strOut becomes tag14.
                                            intTag = DatePart(DateInterval.Day, DateAdd(DateInterval.Day, -1, CDate(LohnExHelpers.fktKW_To_Date(intJahr, KW, 1))))
                                        End If
                                    Else
                                        intTag = DatePart(DateInterval.Day, CDate(LohnExHelpers.fktKW_To_Date(intJahr, KW, intWoTag)))
                                    End If

                                    'Tagesfeld bestimmen
                                    strOut = "tag" & Format((intTag), "00")

                                    'stunden uebergeben
                                    If rsStd.Fields(strZeit & "_code").Value.ToString & "" <> "" Then
                                        ' Only slots with a non-empty code reach the day columns
                                        ' and the totals; an empty code skips the slot's hours as
                                        ' well.
                                        i = 33
                                        strCode = rsStd.Fields(strZeit & "_code").Value.ToString

                                        i = 34
                                        If intTag > 0 Then
                                            ' A code is written only into a day column that
                                            ' already holds something: "/" becomes "?" and any
                                            ' other content is replaced by the code, while an
                                            ' empty column stays empty.
                                            If rsTempWrite.Fields(strOut).Value.ToString & "" <> "" Then
                                                If rsTempWrite.Fields(strOut).Value.ToString = "/" Then
                                                    rsTempWrite.Fields(strOut).Value = "?"
                                                Else
                                                    rsTempWrite.Fields(strOut).Value = strCode
                                                End If
                                            End If
                                            ' The day change is saved at once on the same output
                                            ' row.
                                            rsTempWrite.Update()
                                        End If

                                        i = 35
                                        dtMonat = LohnExHelpers.NZD(rsStd.Fields(strZeit).Value, 0)
                                        dtZMonat = LohnExHelpers.NZD(rsStd.Fields(strZeit & "_LWert").Value, 0)
                                        ' Codes match in both upper and lower case, and any code
                                        ' not listed adds nothing. For an A day with 8 hours and
                                        ' LWert 6, dbAStd and dbStd22 each rise by 8, dbLWert by 6
                                        ' and dtSumBasis by 8.
                                        Select Case strCode
                                            Case "A", "a"
                                                dbAStd = dbAStd + dtMonat
                                                dbLWert = dbLWert + dtZMonat
                                                dbSchulStunden = dbSchulStunden + dtMonat - dtZMonat
                                                dbStd22 = dbStd22 + dtMonat
                                                dtSumBasis = dtSumBasis + dtMonat
                                            Case "U", "u"
                                                dbUStd = dbUStd + dtMonat
                                                dbLWert = dbLWert + dtZMonat
                                                dbSchulStunden = dbSchulStunden + dtMonat - dtZMonat
                                                dbStd40 = dbStd40 + dtMonat
                                            Case "S", "s"
                                                dbSStd = dbSStd + dtMonat
                                                dbLWert = dbLWert + dtZMonat
                                                dbSchulStunden = dbSchulStunden + dtMonat - dtZMonat
                                                dbStd40 = dbStd40 + dtMonat
                                            Case "K", "k"
                                                dbKStd = dbKStd + dtMonat
                                                dbLWert = dbLWert + dtZMonat
                                                dbSchulStunden = dbSchulStunden + dtMonat - dtZMonat
                                                dbStd40 = dbStd40 + dtMonat
                                            Case "W", "w"
                                                dbWStd = dbWStd + dtMonat
                                                dbLWert = dbLWert + dtZMonat
                                                dbSchulStunden = dbSchulStunden + dtMonat - dtZMonat
                                                dtSumBasis = dtSumBasis + dtMonat
                                                dbStd40 = dbStd40 + dtMonat
                                            Case "P", "p"
                                                ' P, B, -, M, E, X and N add only to their own total
                                                ' and touch none of the shared sums.
                                                dbPStd = dbPStd + dtMonat
                                            Case "F", "f"
                                                dbFStd = dbFStd + dtMonat
                                                dbLWert = dbLWert + dtZMonat
                                                dbSchulStunden = dbSchulStunden + dtMonat - dtZMonat
                                                dbStd22 = dbStd22 + dtMonat
                                            ' Z has no total of its own; it affects only the LWert
                                            ' and dbSchulStunden sums.
                                            Case "Z", "z"
                                                dbLWert = dbLWert + dtZMonat
                                                dbSchulStunden = dbSchulStunden + dtMonat - dtZMonat
                                            Case "T", "t"
                                                dbTStd = dbTStd + dtMonat
                                                dbLWert = dbLWert + dtZMonat
                                                dbSchulStunden = dbSchulStunden + dtMonat - dtZMonat
                                                dtSumBasis = dtSumBasis + dtMonat
                                                dbStd40 = dbStd40 + dtMonat
                                            Case "V", "v"
                                                dbVStd = dbVStd + dtMonat
                                                dbLWert = dbLWert + dtZMonat
                                                dbSchulStunden = dbSchulStunden + dtMonat - dtZMonat
                                                dbStd40 = dbStd40 + dtMonat
                                            Case "B", "b"
                                                dbBStd = dbBStd + dtMonat
                                            Case "-"
                                                dbYStd = dbYStd + dtMonat
                                            Case "M", "m"
                                                dbMStd = dbMStd + dtMonat
                                            Case "E", "e"
                                                dbEStd = dbEStd + dtMonat
                                            Case "X", "x"
                                                dbXStd = dbXStd + dtMonat
                                            Case "N", "n"
                                                dbNStd = dbNStd + dtMonat
                                        End Select

                                        i = 36

                                    End If
                                    i = 37

                                End If
                            End If

                            i = 38

                        Next intWoTag

                        i = 39

                        'zuschlagslohn verrechnen (v.A.-basiert)
                        If dtSumBasis > KW1 Then
                            dbZuschlagslohn = dbZuschlagslohn + dtSumBasis - KW1
                        End If

                        i = 40

                        ' Advancing here is what ends the Do Until; the next row's days add onto
                        ' the same totals.
                        rsStd.MoveNext()

                        i = 41

                    Loop


                    i = 42

                    ' Count columns 21, 22, 24 and 42 are folded into the hour totals and the
                    ' productive or unproductive sums; these four are not written out as ANleist
                    ' columns below.
                    dbAStd = dbAStd + dtMTL(24)
                    dbWStd = dbWStd + dtMTL(21)
                    dbKStd = dbKStd + dtMTL(22)
                    dbUStd = dbUStd + dtMTL(42)
                    dbStd22 = dbStd22 + dtMTL(24) + dtMTL(25)
                    dbStd40 = dbStd40 + dtMTL(21) + dtMTL(22) + dtMTL(42)
                    i = 43
                    strSQL = "SELECT Zeitkonto1 FROM tblStd WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ");"
                    rsStd1.Open(strSQL, clsMDB.conMDB)
                    i = 44
                    dbZK1 = LohnExHelpers.NZD(rsStd1.Fields(0).Value, 0)
                    rsStd1.Close()
                    i = 45

                    i = 46

                    ' SUM over no matching rows yields Null, and NZD is passed 0 as the fallback.
                    ' The eight queries differ only in the Algorithmus value and fill the matching
                    ' booked-hours variable.
                    strSQL = "SELECT SUM(Stunden) FROM tblLohnZeiten WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ") AND (Algorithmus='AStunden');"
                    rsStd1.Open(strSQL, clsMDB.conMDB)
                    i = 47
                    dbAZeiten = LohnExHelpers.NZD(rsStd1.Fields(0).Value, 0)
                    rsStd1.Close()
                    i = 48

                    i = 49
                    strSQL = "SELECT SUM(Stunden) FROM tblLohnZeiten WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ") AND (Algorithmus='KStunden');"
                    rsStd1.Open(strSQL, clsMDB.conMDB)
                    i = 50
                    dbKZeiten = LohnExHelpers.NZD(rsStd1.Fields(0).Value, 0)
                    rsStd1.Close()
                    i = 51

                    i = 52
                    strSQL = "SELECT SUM(Stunden) FROM tblLohnZeiten WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ") AND (Algorithmus='FStunden');"
                    rsStd1.Open(strSQL, clsMDB.conMDB)
                    i = 53
                    dbFZeiten = LohnExHelpers.NZD(rsStd1.Fields(0).Value, 0)
                    rsStd1.Close()
                    i = 54

                    i = 55
                    strSQL = "SELECT SUM(Stunden) FROM tblLohnZeiten WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ") AND (Algorithmus='VStunden');"
                    rsStd1.Open(strSQL, clsMDB.conMDB)
                    i = 56
                    dbVZeiten = LohnExHelpers.NZD(rsStd1.Fields(0).Value, 0)
                    rsStd1.Close()
                    i = 57

                    i = 58
                    strSQL = "SELECT SUM(Stunden) FROM tblLohnZeiten WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ") AND (Algorithmus='TStunden');"
                    rsStd1.Open(strSQL, clsMDB.conMDB)
                    i = 59
                    dbTZeiten = LohnExHelpers.NZD(rsStd1.Fields(0).Value, 0)
                    rsStd1.Close()
                    i = 60

                    i = 61
                    strSQL = "SELECT SUM(Stunden) FROM tblLohnZeiten WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ") AND (Algorithmus='UStunden');"
                    rsStd1.Open(strSQL, clsMDB.conMDB)
                    i = 62
                    dbUZeiten = LohnExHelpers.NZD(rsStd1.Fields(0).Value, 0)
                    rsStd1.Close()
                    i = 63

                    i = 64
                    strSQL = "SELECT SUM(Stunden) FROM tblLohnZeiten WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ") AND (Algorithmus='SStunden');"
                    rsStd1.Open(strSQL, clsMDB.conMDB)
                    i = 65
                    dbSZeiten = LohnExHelpers.NZD(rsStd1.Fields(0).Value, 0)
                    rsStd1.Close()
                    i = 66

                    i = 67
                    strSQL = "SELECT SUM(Stunden) FROM tblLohnZeiten WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ") AND (Algorithmus='WStunden');"
                    rsStd1.Open(strSQL, clsMDB.conMDB)
                    i = 68
                    dbWZeiten = LohnExHelpers.NZD(rsStd1.Fields(0).Value, 0)
                    rsStd1.Close()
                    i = 69
                    With rsTempWrite
                        i = 70
                        ' Each code total is reduced by its booked hours; for example 16 U hours
                        ' with 8 already booked store UStunden = 8. B, Y, M, E, X and N are stored
                        ' unreduced.
                        .Fields("UStunden").Value = dbUStd - dbUZeiten
                        .Fields("SStunden").Value = dbSStd - dbSZeiten
                        .Fields("KStunden").Value = dbKStd - dbKZeiten
                        .Fields("WStunden").Value = dbWStd - dbWZeiten
                        .Fields("FStunden").Value = dbFStd - dbFZeiten
                        .Fields("TStunden").Value = dbTStd - dbTZeiten
                        .Fields("VStunden").Value = dbVStd - dbVZeiten
                        .Fields("BStunden").Value = dbBStd
                        .Fields("YStunden").Value = dbYStd
                        .Fields("MStunden").Value = dbMStd
                        .Fields("EStunden").Value = dbEStd
                        .Fields("XStunden").Value = dbXStd
                        .Fields("NStunden").Value = dbNStd
                        .Fields("AStunden").Value = dbAStd - dbAZeiten
                        .Fields("ANLEIST19").Value = dbAnleist19
                        .Fields("ANLEIST20").Value = dbAnleist20
                        ' AZ uses A and W totals after folding in the counts but before the booked
                        ' hours are subtracted.
                        .Fields("AZ").Value = dbAStd + dbWStd
                        ' LWert takes the LMonat value from the first tblStd row, not the
                        ' day-summed dbLWert.
                        .Fields("LWert").Value = dbMonat
                        .Fields("KWert").Value = dbKWert
                        .Fields("ZKonto").Value = dbVWMonat
                        .Fields("UMonat").Value = dbUMonat
                        ' Columns 02 to 18, 23, 25 to 41 and 43 to 46 receive their summed counts;
                        ' 19 and 20 are set above from tblStd, and 21, 22, 24 and 42 were folded
                        ' into hours.
                        .Fields("ANleist02").Value = dtMTL(2)
                        .Fields("ANleist03").Value = dtMTL(3)
                        .Fields("ANleist04").Value = dtMTL(4)
                        .Fields("ANleist05").Value = dtMTL(5)
                        .Fields("ANleist06").Value = dtMTL(6)
                        .Fields("ANleist07").Value = dtMTL(7)
                        .Fields("ANleist08").Value = dtMTL(8)
                        .Fields("ANleist09").Value = dtMTL(9)
                        .Fields("ANleist10").Value = dtMTL(10)
                        .Fields("ANleist11").Value = dtMTL(11)
                        .Fields("ANleist12").Value = dtMTL(12)
                        .Fields("ANleist13").Value = dtMTL(13)
                        .Fields("ANleist14").Value = dtMTL(14)
                        .Fields("ANleist15").Value = dtMTL(15)
                        .Fields("ANleist16").Value = dtMTL(16)
                        .Fields("ANleist17").Value = dtMTL(17)
                        .Fields("ANleist18").Value = dtMTL(18)
                        .Fields("ANleist23").Value = dtMTL(23)
                        .Fields("ANleist25").Value = dtMTL(25)
                        .Fields("ANleist26").Value = dtMTL(26)
                        .Fields("ANleist27").Value = dtMTL(27)
                        .Fields("ANleist28").Value = dtMTL(28)
                        .Fields("ANleist29").Value = dtMTL(29)
                        .Fields("ANleist30").Value = dtMTL(30)
                        .Fields("ANleist31").Value = dtMTL(31)
                        .Fields("ANleist32").Value = dtMTL(32)
                        .Fields("ANleist33").Value = dtMTL(33)
                        .Fields("ANleist34").Value = dtMTL(34)
                        .Fields("ANleist35").Value = dtMTL(35)
                        .Fields("ANleist36").Value = dtMTL(36)
                        .Fields("ANleist37").Value = dtMTL(37)
                        .Fields("ANleist38").Value = dtMTL(38)
                        .Fields("ANleist39").Value = dtMTL(39)
                        .Fields("ANleist40").Value = dtMTL(40)
                        .Fields("ANleist41").Value = dtMTL(41)
                        .Fields("ANleist43").Value = dtMTL(43)
                        .Fields("ANleist44").Value = dtMTL(44)
                        .Fields("ANleist45").Value = dtMTL(45)
                        .Fields("ANleist46").Value = dtMTL(46)
                        .Fields("ProdStunden").Value = dbStd22
                        .Fields("UnprodStunden").Value = dbStd40
                    End With
                    i = 71
                End If
                rsStd.Close()

                i = 72
                ' Runs for every employee, with or without week rows; if several tblStd rows
                ' match, only the first row's Abschlag1 is used.
                strSQL = "SELECT Abschlag1 FROM tblStd WHERE (persnr=" & PersNr & ") AND (Fil=" & FilNr & ");"
                rsStd1.Open(strSQL, clsMDB.conMDB)
                i = 73
                If rsStd1.EOF = False Then
                    ' For example ANleist06 = 40 and Abschlag1 = 15 leave 25.
                    rsTempWrite.Fields("ANleist06").Value = rsTempWrite.Fields("ANleist06").Value - rsStd1.Fields(0).Value
                End If
                rsStd1.Close()
                i = 74
                ' This final Update saves the totals, the day marks and the Abschlag1 adjustment
                ' for the current employee.
                rsTempWrite.Update()
                i = 75
                rsTempRead.MoveNext()
                i = 76
                ' The progress bar advances once per employee, reaching the maximum set from the
                ' earlier COUNT.
                intAnzahl = intAnzahl + 1
                frmLohnEx1.ProgressBar1.Value = intAnzahl
                i = 77
            Loop Until rsTempRead.EOF
            i = 78
        End If

        rsTempRead.Close()

        i = 79
        ' The recordsets are closed before the connection, which is closed once after all
        ' employees.
        rsLohn.Close()
        rsTempWrite.Close()
        'Datenbank(MDB) schliessen
        i = 80
        clsMDB.ConClose()
        i = 81
        frmLohnEx1.ProgressBar1.Visible = False
        ' The check box is set only on this success path, so it marks a complete run.
        frmLohnEx1.ctlVerarbOK.CheckState = System.Windows.Forms.CheckState.Checked
        Return 0

err_fktStdVerarbeiten:
        ' After the message, the function ends without a Return, so the caller gets Nothing rather
        ' than 0. The progress bar and ctlVerarbOK are left unchanged. Closing the connection
        ' opened at step 4 also closes its recordsets.
        If i > 4 And i < 80 Then clsMDB.ConClose()
        ' The ID is the last step assigned to i; a failure while converting the employee count,
        ' for example, shows 8.
        X = MsgBox("Fehler in fktStdVerarbeiten" & Chr(13) & "Fehler-ID=" & CStr(i) & Chr(13) & Err.Description, MsgBoxStyle.Exclamation, LohnExHelpers.strVersion)
    End Function

End Class
