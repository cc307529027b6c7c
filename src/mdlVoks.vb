' Copies payroll data from the local Access database, read through ADO with PayrollDatabase, into
' a second Access database written through the module field dbDAO, which ConInitDAO opens with a
' password. fktStOutputVoks writes one VO_Pers row per tblPTemp employee for the month and year
' entered on frmLohnEx1. fktAbrBSyncSVoks turns tblSAbr hour totals into VO_Abr headers,
' VO_AbrDetails items and VO_PersZeiten rows, and fktAbrBSyncVoks books a caller's result columns
' the same way, adding time-off figures, print flags and VWL items. Each export reads month and
' year from the form, calls fktVoksConnect with True before opening any DAO recordset and with
' False once done, and reports progress and validation messages in ctlMsg. Runtime errors jump to
' a local ErrorProc whose message box shows intCount, a step number updated before each step that
' can fail.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Module mdlVoks

    ' Database for DAO-Functions
    Private dbDAO As dao.Database

    ' creates a Database-Connection via DAO for record-deletions
    Function ConInitDAO(ByVal strMDB As String) As Object

        ' Sub to initiate an Access MDB-connection
        Dim strPwD As String
        ' The password is the 14-character slice of this literal that starts at its third
        ' character. Mid returns fewer characters if the literal is shorter, and any characters
        ' after the slice are ignored.
        strPwD = Mid("<DB_PASSWORD>", 3, 14)
        ' The database is opened shared (exclusive False) and writable (read-only False), with the
        ' password passed in the Access connect string. The handle is kept in the module field
        ' dbDAO, from which the export functions open all their DAO recordsets and temporary query
        ' definitions. There is no error handler here, so a wrong path or password raises to the
        ' caller and dbDAO keeps whatever it held before.
        dbDAO = DAODBEngine_definst.OpenDatabase(strMDB, False, False, "MS Access;PWD=" & strPwD)

        ' 0 is the only value this function returns; a failed open is signalled only by the raised
        ' error.
        ConInitDAO = 0

    End Function

    ''' <summary>
    ''' Writes one VO_Pers row per tblPTemp row for the form's month and year, converting each
    ''' source field and listing problems in ctlMsg without stopping the loop. Returns 0 after a
    ''' complete pass. The early exits for a missing month or year and the ErrorProc path never
    ''' assign the result, so the caller then receives Nothing.
    ''' </summary>
    Function fktStOutputVoks() As Object

        Dim lngPersNr As Integer
        ' DAO variables
        Dim rstPersonalstamm As dao.Recordset
        ' ADO variables
        Dim rstSLohnDat As ADODB.Recordset
        ' ConInit opens conMDB, the ADO connection that every source recordset in this function
        ' uses; StammFil and StammCount are read from the same object right after.
        Dim mdb As PayrollDatabase = New PayrollDatabase
        Dim rstPers As ADODB.Recordset = New ADODB.Recordset
        Dim rstVWL As ADODB.Recordset = New ADODB.Recordset
        ' Holds the value returned by each of the two INI lookups inside the loop; both lookups
        ' write into it one after the other.
        Dim varKeyValue As Object
        Dim lngStammFil As Integer
        Dim lngStammCount As Integer
        ' Label of the employee being processed, shown as the first line of the ErrorProc message
        ' box so a failure can be traced to its tblPTemp row. It stays empty if the error happens
        ' before the loop starts.
        Dim strDS As String
        Dim strSQL As String
        Dim lngI, lngMonat, lngJahr As Integer
        Dim blnError As Boolean

        Dim varStr As Object
        Dim strTmpMsg As String
        Dim strBLZ As String
        ' Step marker shown as Fehler-ID by ErrorProc. ErrorProc also compares it with fixed
        ' bounds to decide which ADO recordsets are open, so the values must keep rising in the
        ' order the code runs: 5 and 6 are set just before the two opens, 5136 and 5137 just
        ' before the two closes.
        Dim intCount As Short
        Dim intVWLNr As Short
        ' ErrorProc does not resume. The first runtime error ends the whole export, and VO_Pers
        ' rows already saved with Update stay written.
        On Error GoTo ErrorProc

        ' Rueckmeldung • Ausgabe
        frmLohnEx1.ctlMsg.Text = ""

        ' The connection is opened before month and year are checked, so both early exits below
        ' have to close it again.
        intCount = 1
        ' connect to Access-Database
        Call mdb.ConInit(strMDBFile, "<DB_PASSWORD>")
        ' get actual Stammfil
        intCount = 2
        ' StammFil narrows the tblVWL rows inside the loop, names the INI section for both
        ' lookups, and is passed to fktVoksConnect for connect and disconnect.
        lngStammFil = mdb.StammFil
        ' recordcount of tblPTemp
        intCount = 3
        ' Used only as the progress bar maximum; the loop itself runs over every tblPTemp row,
        ' whatever this count is.
        lngStammCount = mdb.StammCount

        ' State month
        intCount = 4
        ' The month is read as text from the form. IsNumeric admits any number, so there is no
        ' range check: 0 or 13 passes and is written into the VO_Pers key as it is.
        varStr = frmLohnEx1.ctlMonat.Text
        If IsNumeric(varStr) Then
            lngMonat = CInt(varStr)
        Else
            ' Without a numeric month nothing is exported: the connection is closed and the
            ' function leaves with its result unassigned.
            varStr = MsgBox("Bitte geben Sie den Monat an!", vbInformation, strVersion)
            mdb.ConClose()
            Exit Function
        End If
        ' state year
        varStr = frmLohnEx1.ctlJahr.Text
        ' Same check for the year. The year becomes part of the VO_Pers search key and is also
        ' handed to both fktVoksConnect calls.
        If IsNumeric(varStr) Then
            lngJahr = CInt(varStr)
        Else
            varStr = MsgBox("Bitte geben Sie das Jahr an!", vbInformation, strVersion)
            mdb.ConClose()
            Exit Function
        End If

        ' Tabelle Personalstamm
        intCount = 5
        ' Every column is selected because the loop reads many tblPTemp fields by name; a column
        ' that is missing raises an error at its first read and ends the run through ErrorProc.
        strSQL = "SELECT * FROM tblPTemp;"
        ' With a static cursor the rows are read once at open, so the employee loop sees
        ' tblPTemp as it was at this point.
        rstPers.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

        ' Tabelle VWL
        intCount = 6
        strSQL = "SELECT * FROM tblVWL;"
        ' tblVWL is read once for all employees; the loop narrows it per employee with Filter
        ' instead of running one query per employee.
        rstVWL.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

        ' Establish connection to Voks-Lohn (DAO)
        intCount = 7
        ' Nothing is written unless fktVoksConnect returns True. If it does not, the
        ' recordsets are still closed after the loop and the summary reports 0 records.
        If fktVoksConnect(lngStammFil, True, lngJahr) Then
            ' Personalstamm-Tabelle
            intCount = 8
            ' VO_Pers is opened as a dynaset over the whole table, not a query for the month,
            ' because the loop locates each employee's row itself with FindFirst and edits or
            ' appends it.
            rstPersonalstamm = dbDAO.OpenRecordset("VO_Pers", dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
            ' Rueckmeldung • ProgressBar
            intCount = 9
            ' Maximum is StammCount while Value counts tblPTemp rows. Once more rows are processed
            ' than StammCount, setting Value above Maximum throws, and ErrorProc ends the export
            ' at that employee.
            frmLohnEx1.ProgressBar1.Maximum = lngStammCount
            frmLohnEx1.ProgressBar1.Value = 0
            frmLohnEx1.ProgressBar1.Visible = True

            '####  Schleife Personalstamm  ####
            ' loop: all employee
            intCount = 5075
            ' lngI counts rows saved to VO_Pers. It feeds the progress bar and the closing
            ' message, so when fktVoksConnect does not return True the message reports 0.
            lngI = 0
            ' Every row of tblPTemp is exported; only the VWL lookup is limited to the
            ' current StammFil.
            Do While Not rstPers.EOF
                ' persnr is read into an Integer, so a Null or non-numeric persnr raises an error
                ' here and ends the run.
                lngPersNr = rstPers.Fields("persnr").Value
                ' Format with an empty pattern gives the plain digits, e.g. 4711 yields
                ' "Personalnummer = 4711" in the error box.
                strDS = "Personalnummer = " & Format(lngPersNr, "")

                intCount = 5076
                ' rstSLohnDat is a second reference to the same rstPers object, not a copy.
                ' Every field read below comes from the current tblPTemp row, and setting it
                ' to Nothing at the end of the loop leaves rstPers open for its MoveNext.
                rstSLohnDat = rstPers
                intCount = 5077
                ' Update Personaldatensatz
                If rstPersonalstamm.EOF Then
                    ' A dynaset standing at EOF at this point has no current record, as for an
                    ' empty VO_Pers, so the employee is appended without a search.
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Mitarbeiter " & lngPersNr & " wird angelegt." & vbNewLine
                    rstPersonalstamm.AddNew()
                    rstPersonalstamm.Fields("Personal-Nr").Value = lngPersNr
                Else
                    ' Personal-Nr, Jahr and Monat form the search key, so each employee gets one
                    ' VO_Pers row per exported month, and exporting the same month again edits
                    ' that row instead of adding a second one.
                    rstPersonalstamm.FindFirst("[Personal-Nr] = " & CStr(lngPersNr) & " AND [Jahr]=" & CStr(lngJahr) & " AND [Monat]=" & CStr(lngMonat))
                    If rstPersonalstamm.NoMatch Then
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Mitarbeiter " & lngPersNr & " wird angelegt." & vbNewLine
                        rstPersonalstamm.AddNew()
                        rstPersonalstamm.Fields("Personal-Nr").Value = lngPersNr
                    Else
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Mitarbeiter " & lngPersNr & " wird übernommen." & vbNewLine
                        ' On an edited row every field assigned unconditionally below is
                        ' overwritten, but fields set only under a condition, such as Anrede,
                        ' BefristetBis, Finanzamt, Steuerklasse, Namenszusatz, the bank columns
                        ' and the VWL slots, keep their old values when the source is empty or
                        ' rejected.
                        rstPersonalstamm.Edit()
                    End If
                End If
                intCount = 5078
                ' Vorname, Name und Geschlecht, Anrede
                rstPersonalstamm.Fields("Vorname").Value = Left(rstSLohnDat.Fields("Vorname").Value.ToString, 30)
                ' Text fields are cut with Left to their column widths, 30 characters here.
                ' ToString turns a database Null into an empty string, so a missing name is stored
                ' as empty text instead of raising an error.
                rstPersonalstamm.Fields("Nachname").Value = Left(rstSLohnDat.Fields("Name").Value.ToString, 30)
                ' Only w/W and m/M are mapped; any other value leaves Anrede and Geschlecht
                ' untouched. Geschlecht stores -1 (True) for w and 0 (False) for m.
                Select Case rstSLohnDat.Fields("geschl").Value
                    Case "w", "W"
                        rstPersonalstamm.Fields("Anrede").Value = "Frau"
                        rstPersonalstamm.Fields("Geschlecht").Value = -1
                    Case "m", "M"
                        rstPersonalstamm.Fields("Anrede").Value = "Herr"
                        rstPersonalstamm.Fields("Geschlecht").Value = 0
                End Select
                ' Straße
                rstPersonalstamm.Fields("Strasse").Value = Left(rstSLohnDat.Fields("adresse").Value.ToString, 30)
                ' PLZ
                rstPersonalstamm.Fields("Postleitzahl").Value = rstSLohnDat.Fields("PLZ").Value.ToString
                ' Ort
                rstPersonalstamm.Fields("Wohnort").Value = Left(rstSLohnDat.Fields("Ort").Value.ToString, 30)
                ' Telefon
                rstPersonalstamm.Fields("Telefon-Nr").Value = Left(rstSLohnDat.Fields("tel").Value.ToString, 16)
                ' Fax
                rstPersonalstamm.Fields("Fax-Nr").Value = Left(rstSLohnDat.Fields("fax").Value.ToString, 16)
                ' Geburtsdatum
                rstPersonalstamm.Fields("Geburtsdatum").Value = rstSLohnDat.Fields("geb").Value.ToString
                ' The birth date above is written as text without a date check; Geburtsname here
                ' and Geburtsort below are cut to 20 characters.
                rstPersonalstamm.Fields("Geburtsname").Value = Left(rstSLohnDat.Fields("gebname").Value.ToString, 20)
                ' NameVorsatz
                intCount = 5079
                ' Vorsatzwort takes at most 30 characters of NameVorsatz.
                rstPersonalstamm.Fields("Vorsatzwort").Value = Left(rstSLohnDat.Fields("NameVorsatz").Value.ToString, 30)
                ' adrbei is cut to 28 characters and wrapped in parentheses, so the result stays
                ' within 30, e.g. "Nebenhaus" becomes "(Nebenhaus)". An empty adrbei writes
                ' nothing, so an edited row keeps its former Namenszusatz.
                If rstSLohnDat.Fields("adrbei").Value & "" <> "" Then
                    rstPersonalstamm.Fields("Namenszusatz").Value = "(" & Left(rstSLohnDat.Fields("adrbei").Value.ToString, 28) & ")"
                End If
                ' Geburtsort
                rstPersonalstamm.Fields("Geburtsort").Value = Left(rstSLohnDat.Fields("gebort").Value.ToString, 20)
                ' Eintritt
                rstPersonalstamm.Fields("Eintrittsdatum").Value = rstSLohnDat.Fields("ein").Value
                ' Austritt
                rstPersonalstamm.Fields("Austrittsdatum").Value = rstSLohnDat.Fields("aus").Value
                ' Befristet Bis
                intCount = 5080
                ' The four end dates are tried from BefristetBis4 down to BefristetBis, and the
                ' first one IsDate accepts is stored, e.g. an empty BefristetBis4 with a valid
                ' BefristetBis3 stores BefristetBis3. If none is a date, BefristetBis is left as
                ' it was.
                If IsDate(rstSLohnDat.Fields("BefristetBis4").Value) Then
                    rstPersonalstamm.Fields("BefristetBis").Value = rstSLohnDat.Fields("BefristetBis4").Value
                Else
                    If IsDate(rstSLohnDat.Fields("BefristetBis3").Value) Then
                        rstPersonalstamm.Fields("BefristetBis").Value = rstSLohnDat.Fields("BefristetBis3").Value
                    Else
                        If IsDate(rstSLohnDat.Fields("BefristetBis2").Value) Then
                            rstPersonalstamm.Fields("BefristetBis").Value = rstSLohnDat.Fields("BefristetBis2").Value
                        Else
                            If IsDate(rstSLohnDat.Fields("BefristetBis").Value) Then
                                rstPersonalstamm.Fields("BefristetBis").Value = rstSLohnDat.Fields("BefristetBis").Value
                            End If
                        End If
                    End If
                End If
                ' Kostenstelle
                intCount = 5081
                ' KSt here and wostd below are copied unchanged, without checks of width or type.
                rstPersonalstamm.Fields("KOSTENSTELLE").Value = rstSLohnDat.Fields("KSt").Value
                ' Wochen-Arbeitszeit [hh:mm]
                rstPersonalstamm.Fields("WoArbz").Value = rstSLohnDat.Fields("wostd").Value
                ' Lohnzahlungsart (Text: [Jahreslohn; Monatslohn; Stundenlohn]; numerisch: [0 bis 2]
                Select Case rstSLohnDat.Fields("ausz").Value
                    ' Source 2 is stored as 9, not 2. Any value outside 0 to 2 leaves
                    ' LohnzahlungArt as it was; ausz is read again for the bank check further
                    ' down.
                    Case 0 '  = JahresBetrag
                        rstPersonalstamm.Fields("LohnzahlungArt").Value = 0
                    Case 1 '  = MonatsLohn
                        rstPersonalstamm.Fields("LohnzahlungArt").Value = 1
                    Case 2 '  = Stundenlohn
                        rstPersonalstamm.Fields("LohnzahlungArt").Value = 9
                End Select
                ' Arbeitnehmerstatus <ag_ttg>
                Select Case rstSLohnDat.Fields("ttg").Value.ToString
                    ' The comparison is case-sensitive: only upper-case L, A and G are mapped, and
                    ' A gives 3 while G gives 2. Other values, including lower-case letters, leave
                    ' ANStatus unchanged.
                    Case "L" ' = Lohnempfänger;  nur Lohndaten
                        rstPersonalstamm.Fields("ANStatus").Value = 1
                    Case "A" ' = Azubi;          Lohn- und Lerndaten
                        rstPersonalstamm.Fields("ANStatus").Value = 3
                    Case "G" ' = Geschäftsführer; kein Lohnempfänger; nur Lerndaten
                        rstPersonalstamm.Fields("ANStatus").Value = 2
                End Select
                ' tber is upper-cased before matching, so g and k count as well. Only these two
                ' letters set BGGefahrenklasse and BGFaktor, always as a pair; any other code
                ' leaves both as they were.
                If (rstSLohnDat.Fields("tber").Value.ToString & "") <> "" Then
                    Select Case UCase(rstSLohnDat.Fields("tber").Value)
                        Case "G" ' Bau=BGNummer 001; 821 und Faktor versteckt
                            rstPersonalstamm.Fields("BGGefahrenklasse").Value = 21
                            rstPersonalstamm.Fields("BGFaktor").Value = CSng(8.54)
                        Case "K"
                            rstPersonalstamm.Fields("BGGefahrenklasse").Value = 20
                            rstPersonalstamm.Fields("BGFaktor").Value = CSng(0.86)
                    End Select
                End If
                ' 3531 oder 4531 Zahlung vom 15. jeden Monats
                rstPersonalstamm.Fields("Zahlung15").Value = False
                ' Finanzamt-Nr • 5 Stellen
                intCount = 5082
                ' fa_nr must be numeric and, as a number, have at most four digits. Val drops
                ' leading zeros before the length test: "0815" becomes 815, three digits, and the
                ' original "0815" is stored, while 12345 has five digits and is only reported. A
                ' rejected value leaves Finanzamt as it was.
                If IsNumeric(rstSLohnDat.Fields("fa_nr").Value) Then
                    If Len(VB6.Format(Val(rstSLohnDat.Fields("fa_nr").Value))) > 4 Then
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Dem Mitarbeiter " & lngPersNr & " ist keine gültige Finanzamt-Nummer zugeordnet: " & rstSLohnDat.Fields("fa_nr").Value & vbCr & vbLf
                    Else
                        rstPersonalstamm.Fields("Finanzamt").Value = rstSLohnDat.Fields("fa_nr").Value
                    End If
                Else
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Dem Mitarbeiter " & lngPersNr & " ist keine gültige Finanzamt-Nummer zugeordnet: " & rstSLohnDat.Fields("fa_nr").Value & vbCr & vbLf
                End If
                ' Steuerklasse
                intCount = 5083
                ' An empty stklasse skips the whole block. 0 stores the flat-rate variant with a
                ' rate of 20, 1 to 6 store the class itself, and any other value changes nothing.
                If VB6.Format(rstSLohnDat.Fields("stklasse").Value) <> "" Then
                    Select Case rstSLohnDat.Fields("stklasse").Value
                        Case 0 ' = pauschal SteuerSatzHAupt
                            rstPersonalstamm.Fields("Steuerkarte oder pauschal").Value = 2
                            rstPersonalstamm.Fields("Allgemeine LSt-Tabelle").Value = 0
                            rstPersonalstamm.Fields("Steuerklasse").Value = 0
                            rstPersonalstamm.Fields("Pauschalsteuer-Satz").Value = 20
                        ' Classes 1 to 6 set Pauschalsteuer-Satz back to 0, so moving an employee
                        ' from 0 to a class clears the rate written by an earlier export of that
                        ' month.
                        Case 1, 2, 3, 4, 5, 6
                            rstPersonalstamm.Fields("Steuerkarte oder pauschal").Value = 1
                            rstPersonalstamm.Fields("Allgemeine LSt-Tabelle").Value = 0
                            rstPersonalstamm.Fields("Steuerklasse").Value = CByte(rstSLohnDat.Fields("stklasse").Value)
                            rstPersonalstamm.Fields("Pauschalsteuer-Satz").Value = 0
                        Case Else
                            ' nothing to do here
                    End Select
                End If
                ' Freibetrag für Jahr
                intCount = 5084
                ' Empty allowances leave the fields as they were. A non-empty value that CDec
                ' cannot convert raises an error and ends the run through ErrorProc.
                If VB6.Format(rstSLohnDat.Fields("fb_jahr").Value) <> "" Then
                    rstPersonalstamm.Fields("LSt-Freibetrag Jahr").Value = CDec(rstSLohnDat.Fields("fb_jahr").Value)
                End If
                If VB6.Format(rstSLohnDat.Fields("fb_monat").Value) <> "" Then
                    rstPersonalstamm.Fields("LSt-Freibetrag Monat").Value = CDec(rstSLohnDat.Fields("fb_monat").Value)
                End If
                ' Kinderfreibetrag
                If VB6.Format(rstSLohnDat.Fields("kinder").Value) = "" Then
                    ' Unlike the allowances above, an empty kinder value is written as 0 rather
                    ' than left unchanged.
                    rstPersonalstamm.Fields("Kinderfreibetrag").Value = 0
                Else
                    rstPersonalstamm.Fields("Kinderfreibetrag").Value = rstSLohnDat.Fields("kinder").Value
                End If
                ' Like Zahlung15 above, Versorgungsfreibetrag is a fixed value written on every
                ' export, whatever the source holds.
                rstPersonalstamm.Fields("Versorgungsfreibetrag").Value = False
                ' Konfession
                intCount = 5085
                ' Letters A, B and * map to 1, 2 and 0; F, J and R store 0 and add a message. Any
                ' other value must be numeric and below 100 to be stored as a byte, e.g. "12"
                ' stores 12, while 150 or a letter such as X is reported and leaves konfession as
                ' it was.
                Select Case rstSLohnDat.Fields("konfess").Value.ToString
                    Case "A" ' = alle
                        rstPersonalstamm.Fields("konfession").Value = 1
                    Case "B" ' = Bayern
                        rstPersonalstamm.Fields("konfession").Value = 2
                    Case "*" ' = keine
                        rstPersonalstamm.Fields("konfession").Value = 0
                    Case "F", "J", "R"
                        rstPersonalstamm.Fields("konfession").Value = 0
                        strTmpMsg = "Für Mitarbeiter " & lngPersNr & " ist die Konfession '" & rstSLohnDat.Fields("konfess").Value & "' angegeben. Diese Konfession ist in Voks-Lohn unbekannt. Bitte wenden Sie sich an die Voks-Hotline." & vbCr & vbLf
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & strTmpMsg
                    Case Else
                        If IsNumeric(rstSLohnDat.Fields("konfess").Value) Then
                            If rstSLohnDat.Fields("konfess").Value < 100 Then
                                rstPersonalstamm.Fields("konfession").Value = CByte(rstSLohnDat.Fields("konfess").Value)
                            Else
                                ' unknown konfess-code
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist keine gültige Konfession angegeben!" & vbCr & vbLf
                                blnError = True
                            End If
                        Else
                            ' unknown konfess-code
                            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist keine Konfession angegeben!" & vbCr & vbLf
                            blnError = True
                        End If
                End Select
                ' Konfession Ehegatte
                intCount = 5086
                ' Same mapping for the spouse with one difference: a value that is neither a
                ' listed letter nor numeric, an empty one included, is skipped without a message.
                Select Case rstSLohnDat.Fields("konfesse").Value.ToString
                    Case "A" ' = alle
                        rstPersonalstamm.Fields("Konfession Ehegatte").Value = 1
                    Case "B" ' = Bayern
                        rstPersonalstamm.Fields("Konfession Ehegatte").Value = 2
                    Case "*" ' = keine
                        rstPersonalstamm.Fields("Konfession Ehegatte").Value = 0
                    Case "F", "J", "R"
                        rstPersonalstamm.Fields("Konfession Ehegatte").Value = 0
                        strTmpMsg = "Für Mitarbeiter-Ehegatte " & lngPersNr & " ist die Konfession '" & rstSLohnDat.Fields("konfesse").Value & "' angegeben. Diese Konfession ist in Voks-Lohn unbekannt. Bitte wenden Sie sich an die Voks-Hotline." & vbCr & vbLf
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & strTmpMsg
                    Case Else
                        If IsNumeric(rstSLohnDat.Fields("konfesse").Value) Then
                            If rstSLohnDat.Fields("konfesse").Value < 100 Then
                                rstPersonalstamm.Fields("Konfession Ehegatte").Value = CByte(rstSLohnDat.Fields("konfesse").Value)
                            Else
                                ' unknown konfess-code
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist keine gültige Konfession des Ehegatten angegeben!" & vbCr & vbLf
                                blnError = True
                            End If
                        End If
                End Select
                ' LohnSt-Jahresausgleich durchführen
                intCount = 5087
                ' -1 is True for an Access Yes/No column. This flag and the two below are the same
                ' for every exported employee.
                rstPersonalstamm.Fields("LSt-Jahresausgleich durchführen").Value = -1
                rstPersonalstamm.Fields("Zusatztabelle anwenden").Value = False
                intCount = 5088
                rstPersonalstamm.Fields("Geringverdiener").Value = False
                ' Gleitzone is copied without conversion.
                rstPersonalstamm.Fields("SVGleitzone").Value = rstSLohnDat.Fields("Gleitzone").Value
                ' Sozialversicherungsschlüssel
                If (rstSLohnDat.Fields("sv").Value.ToString & "") <> "" Then
                    ' sv must be non-empty numeric text of exactly 3 or 4 characters; every other
                    ' value is reported and leaves the four key columns as they were.
                    If IsNumeric(rstSLohnDat.Fields("sv").Value.ToString) Then
                        Select Case Len(rstSLohnDat.Fields("sv").Value.ToString)
                            Case 3 ' SV-Schlüssel
                                ' With three digits, e.g. "321", KV, RV and AV get 3, 2 and 1.
                                rstPersonalstamm.Fields("KV-Schlüssel").Value = Mid(VB6.Format(CInt(rstSLohnDat.Fields("sv").Value), "000"), 1, 1)
                                rstPersonalstamm.Fields("RV-Schlüssel").Value = Mid(VB6.Format(CInt(rstSLohnDat.Fields("sv").Value), "000"), 2, 1)
                                rstPersonalstamm.Fields("AV-Schlüssel").Value = Mid(VB6.Format(CInt(rstSLohnDat.Fields("sv").Value), "000"), 3, 1)
                                rstPersonalstamm.Fields("PV-Schlüssel").Value = Mid(VB6.Format(CInt(rstSLohnDat.Fields("sv").Value), "000"), 1, 1)
                            Case 4 ' SV-Schlüssel
                                ' With four digits each key gets one digit. The length test uses
                                ' the source text, and the zero-padded format restores a leading
                                ' zero that CInt drops, e.g. "0110" gives 0, 1, 1 and 0.
                                rstPersonalstamm.Fields("KV-Schlüssel").Value = Mid(VB6.Format(CInt(rstSLohnDat.Fields("sv").Value), "0000"), 1, 1)
                                rstPersonalstamm.Fields("RV-Schlüssel").Value = Mid(VB6.Format(CInt(rstSLohnDat.Fields("sv").Value), "0000"), 2, 1)
                                rstPersonalstamm.Fields("AV-Schlüssel").Value = Mid(VB6.Format(CInt(rstSLohnDat.Fields("sv").Value), "0000"), 3, 1)
                                rstPersonalstamm.Fields("PV-Schlüssel").Value = Mid(VB6.Format(CInt(rstSLohnDat.Fields("sv").Value), "0000"), 4, 1)
                            Case Else
                                ' wrong length of sv-number
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist der SV-Schlüssel ungültig!" & vbCr & vbLf
                                blnError = True
                        End Select
                    Else
                        ' Error in sv-number
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist der SV-Schlüssel ungültig!" & vbCr & vbLf
                        blnError = True
                    End If
                Else
                    ' missing sv-number
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist der SV-Schlüssel ungültig!" & vbCr & vbLf
                    blnError = True
                End If
                ' PV=Elternschaft
                intCount = 5089
                ' Elternsch is copied without conversion.
                rstPersonalstamm.Fields("PVEltern").Value = rstSLohnDat.Fields("Elternsch").Value
                ' A numeric PGS is cut to its first three characters before CShort, e.g. "109"
                ' stores 109 and "1090" also stores 109; a non-numeric value leaves PGS as it was.
                If IsNumeric(rstSLohnDat.Fields("PGS").Value) Then
                    rstPersonalstamm.Fields("PGS").Value = CShort(Left(rstSLohnDat.Fields("PGS").Value.ToString, 3))
                End If
                intCount = 5090
                ' An empty kk is reported, but the kk assignments below
                ' still run and write an empty string.
                If VB6.Format(rstSLohnDat.Fields("kk").Value) = "" Then
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist keine Krankenkasse angegeben!" & vbCr & vbLf
                    blnError = True
                End If
                ' KV=Krankenkassenzuordnung
                If Len(rstSLohnDat.Fields("kk").Value) > 8 Then
                    ' Longer values are reported and then cut: the stored text is the first eight
                    ' characters upper-cased, e.g. "abcdefghij" becomes "ABCDEFGH".
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Krankenkasse " & rstSLohnDat.Fields("kk").Value & " wird umgewandelt in " & UCase(Left(rstSLohnDat.Fields("kk").Value.ToString, 8)) & vbCr & vbLf
                End If
                ' The same cut, upper-cased kk value is also written to the Versorgungskasse, PV,
                ' Umlage and AVKasse columns below, so all five stay equal.
                rstPersonalstamm.Fields("Krankenkasse für KV-Beiträge").Value = UCase(Left(rstSLohnDat.Fields("kk").Value.ToString, 8))
                ' The INI section is StammFil padded to six digits, e.g. 42 gives "000042", and
                ' the file is the INI file in the application directory. The lookup is repeated
                ' for every employee, so a missing key produces one message per employee.
                varKeyValue = Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(lngStammFil, "000000"), "Betriebsstätte", My.Application.Info.DirectoryPath & "\Voks.INI")
                If varKeyValue & "" = "" Then
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Betriebsstätte ist in Datei Voks.INI nicht festgelegt." & vbCr & vbLf
                    rstPersonalstamm.Fields("BMGKVO").Value = 0
                    rstPersonalstamm.Fields("BMGRVO").Value = 0
                Else
                    ' The value is upper-cased, so "o" counts as "O", and -1 is True. Any other
                    ' value, like a missing one, stores 0 in both columns.
                    Select Case UCase(varKeyValue)
                        Case "O"
                            rstPersonalstamm.Fields("BMGKVO").Value = -1
                            rstPersonalstamm.Fields("BMGRVO").Value = -1
                        Case Else
                            rstPersonalstamm.Fields("BMGKVO").Value = 0
                            rstPersonalstamm.Fields("BMGRVO").Value = 0
                    End Select
                End If
                intCount = 5091
                rstPersonalstamm.Fields("Abweichende Versorgungskasse").Value = UCase(Left(rstSLohnDat.Fields("kk").Value.ToString, 8))
                rstPersonalstamm.Fields("Krankenkasse für PV-Beiträge").Value = UCase(Left(rstSLohnDat.Fields("kk").Value.ToString, 8))
                ' Same section, second key. "J" in either case sets both U1 and U2; a missing or
                ' other value leaves U1 False, while U2 is True in every branch.
                varKeyValue = Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(lngStammFil, "000000"), "Umlageverfahren", My.Application.Info.DirectoryPath & "\Voks.INI")
                If varKeyValue & "" = "" Then
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Umlageverfahren ist in Datei Voks.INI nicht festgelegt." & vbCr & vbLf
                    rstPersonalstamm.Fields("U1-pflichtig").Value = False
                    rstPersonalstamm.Fields("U2-pflichtig").Value = True
                Else
                    Select Case UCase(varKeyValue)
                        Case "J"
                            rstPersonalstamm.Fields("U1-pflichtig").Value = True
                            rstPersonalstamm.Fields("U2-pflichtig").Value = True
                        Case Else
                            rstPersonalstamm.Fields("U1-pflichtig").Value = False
                            rstPersonalstamm.Fields("U2-pflichtig").Value = True
                    End Select
                End If
                rstPersonalstamm.Fields("Abweichende KV für Umlage").Value = UCase(Left(rstSLohnDat.Fields("kk").Value.ToString, 8))
                ' Sozialversicherungsnummer (Rentenversicherung)
                intCount = 5092
                ' rv_nr is stored only when it has exactly 12 characters; an empty or other-length
                ' value, e.g. one of 11 characters, is reported and leaves Versicherungs-Nr
                ' unchanged.
                If (rstSLohnDat.Fields("rv_nr").Value.ToString & "") = "" Then
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist keine Versicherungsnummer angegeben!" & vbCr & vbLf
                    blnError = True
                Else
                    If Len(rstSLohnDat.Fields("rv_nr").Value.ToString) = 12 Then
                        rstPersonalstamm.Fields("Versicherungs-Nr").Value = rstSLohnDat.Fields("rv_nr").Value.ToString
                    Else
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist keine gültige Versicherungsnummer angegeben!" & vbCr & vbLf
                        blnError = True
                    End If
                End If
                ' Tätigkeitsschlüssel A • KldB88
                intCount = 5093
                ' Only the first three characters of kz are kept.
                rstPersonalstamm.Fields("Tätigkeitsschlüssel A").Value = Left(rstSLohnDat.Fields("kz").Value.ToString, 3)
                ' Tätigkeitsschlüssel B • KldB92
                If IsDBNull(rstSLohnDat.Fields("B1").Value) Then
                    ' A Null B1 becomes "1" and a Null B2 becomes "7", and the two parts are
                    ' joined, e.g. B1 Null and B2 "3" give "13", both Null give "17". An empty
                    ' string is not Null and adds nothing. strTmpMsg only serves as a buffer here.
                    strTmpMsg = "1"
                Else
                    strTmpMsg = rstSLohnDat.Fields("B1").Value.ToString
                End If
                If IsDBNull(rstSLohnDat.Fields("B2").Value) Then
                    strTmpMsg = strTmpMsg & "7"
                Else
                    strTmpMsg = strTmpMsg & rstSLohnDat.Fields("B2").Value.ToString
                End If
                rstPersonalstamm.Fields("Tätigkeitsschlüssel B").Value = strTmpMsg
                ' Staatsangehörigkeit
                If Len(VB6.Format(rstSLohnDat.Fields("staat").Value)) > 3 Then
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Mitarbeiter " & lngPersNr & " ist keine gültige Staatsangehörigkeit angegeben! (" & rstSLohnDat.Fields("staat").Value & ")" & vbCr & vbLf
                    blnError = True
                Else
                    ' Values of up to three characters are zero-padded with the pattern "000",
                    ' e.g. 4 becomes "004"; longer ones are reported above and leave Nationalität
                    ' as it was.
                    rstPersonalstamm.Fields("Nationalität").Value = VB6.Format(rstSLohnDat.Fields("staat").Value, "000")
                End If
                ' Familienstand
                If rstSLohnDat.Fields("famstand").Value = 1 Then
                    ' Only famstand equal to 1 sets Verheiratet; every other value writes False.
                    rstPersonalstamm.Fields("Verheiratet").Value = True
                Else
                    rstPersonalstamm.Fields("Verheiratet").Value = False
                End If
                ' Mehrfachbeschäftigter
                rstPersonalstamm.Fields("Mehrfachbeschäftigter").Value = False
                ' ------------------------------------------------------------------------'
                '   Personalstamm
                '   Bankverbindung
                ' ------------------------------------------------------------------------'
                ' BLZ
                strBLZ = Left(rstSLohnDat.Fields("blz").Value.ToString, 8)
                intCount = 5094
                ' An empty BLZ writes no bank data and is reported only when ausz is 1, the value
                ' mapped to LohnzahlungArt 1 above. On an edited row the old bank columns then
                ' remain.
                If VB6.Format(strBLZ) = "" Then
                    If rstSLohnDat.Fields("ausz").Value = 1 Then
                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Dem Mitarbeiter " & lngPersNr & " ist keine gültige Bankleitzahl zugeordnet, obwohl Auszahlung über Bank." & vbCr & vbLf
                    End If
                Else
                    intCount = 5110
                    ' With a BLZ present, bank name and account are cut to 27 and 20 characters.
                    ' Abw_Emp is written only when inhaber has text, so an earlier Abw_Emp
                    ' survives an empty inhaber.
                    rstPersonalstamm.Fields("blz").Value = strBLZ
                    ' Bankname
                    rstPersonalstamm.Fields("Bankname").Value = Left(rstSLohnDat.Fields("Bank").Value.ToString, 27)
                    ' Kontonummer
                    rstPersonalstamm.Fields("KtoNr").Value = Left(rstSLohnDat.Fields("kto").Value.ToString, 20)
                    If (rstSLohnDat.Fields("inhaber").Value & "") <> "" Then
                        intCount = 5111
                        rstPersonalstamm.Fields("Abw_Emp").Value = Left(rstSLohnDat.Fields("inhaber").Value.ToString, 27)
                    End If
                End If
                ' ------------------------------------------------------------------------'
                '   VWL
                ' ------------------------------------------------------------------------'
                intCount = 5112
                ' Each Filter assignment replaces the previous one on the static tblVWL recordset,
                ' so no reset is needed between employees. Only contracts with the current
                ' StammFil and persnr are visible, and the filter moves to the first of them, or
                ' to EOF when none match.
                rstVWL.Filter = "Fil=" & lngStammFil & " AND persnr=" & lngPersNr
                If Not rstVWL.EOF Then
                    intCount = 5113
                    intVWLNr = 1
                    ' intVWLNr is the target slot (1 or 2) and advances only after a contract
                    ' with a number was written. Contracts without a number or with a
                    ' non-numeric amount do not use up a slot. Every contract beyond the
                    ' second adds its own message.
                    Do '3061 & 3062
                        ' A contract whose vwl_betr is not numeric is skipped before the slot
                        ' check, so it neither writes anything nor counts towards the two slots.
                        If IsNumeric(rstVWL.Fields("vwl_betr").Value) Then
                            Select Case intVWLNr
                                Case Is > 2 ' mehr als 2 VWL
                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Dem Mitarbeiter " & lngPersNr & " sind mehr als 2 VWL-Verträge zugeordnet, es können aber nur bis zu 2 nach Voks-Lohn übernommen werden." & vbCr & vbLf
                                Case Else
                                    If rstVWL.Fields("vwl_vertr").Value & "" = "" Then
                                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Dem Mitarbeiter " & lngPersNr & " soll VWL gezahlt werden, aber die Vertragsnummer fehlt." & vbCr & vbLf
                                    Else
                                        intCount = 5114
                                        ' Column names are built from the slot number: slot 1
                                        ' writes "Vertrags-Nr Vwl 1" and "Empfänger Vwl 1" with a
                                        ' space, while the bank columns below use "BLZ VWL1",
                                        ' "Bankname VWL1" and "KtoNr VWL1" without one; the
                                        ' spelling must match the target columns exactly.
                                        rstPersonalstamm.Fields("Vertrags-Nr Vwl " & CStr(intVWLNr)).Value = Left(rstVWL.Fields("vwl_vertr").Value.ToString, 27)
                                        intCount = 5115
                                        ' A missing recipient still uses up the slot, because the
                                        ' slot advances once the contract number is written; the
                                        ' bank columns of that slot are then not written.
                                        If rstVWL.Fields("vwl_empf").Value & "" = "" Then
                                            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Dem Mitarbeiter " & lngPersNr & " soll VWL gezahlt werden, aber der Empfänger fehlt." & vbCr & vbLf
                                        Else
                                            intCount = 5116
                                            rstPersonalstamm.Fields("Empfänger Vwl " & CStr(intVWLNr)).Value = Left(rstVWL.Fields("vwl_empf").Value.ToString, 27)
                                            ' vwl_blz must be numeric for any bank data of the
                                            ' slot to be written; the BLZ is cut to 8 characters,
                                            ' the bank name to 30 and the account number to 12.
                                            If IsNumeric(rstVWL.Fields("vwl_blz").Value) Then
                                                strBLZ = Left(rstVWL.Fields("vwl_blz").Value.ToString, 8)
                                                intCount = 5117
                                                intCount = 5123
                                                rstPersonalstamm.Fields("BLZ VWL" & CStr(intVWLNr)).Value = strBLZ
                                                rstPersonalstamm.Fields("Bankname VWL" & CStr(intVWLNr)).Value = Left(rstVWL.Fields("vwl_bank").Value.ToString, 30)
                                                intCount = 5124
                                                If rstVWL.Fields("vwl_kto").Value & "" = "" Then
                                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Dem Mitarbeiter " & lngPersNr & " soll VWL gezahlt werden, aber die Kontonummer fehlt." & vbCr & vbLf
                                                Else
                                                    rstPersonalstamm.Fields("KtoNr VWL" & CStr(intVWLNr)).Value = Left(rstVWL.Fields("vwl_kto").Value.ToString, 12)
                                                End If
                                            Else
                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Dem Mitarbeiter " & lngPersNr & " soll VWL gezahlt werden, aber die Bankleitzahl fehlt." & vbCr & vbLf
                                            End If
                                        End If
                                        intVWLNr = intVWLNr + 1
                                    End If
                            End Select
                        End If
                        ' MoveNext stays within the filtered view, so the loop ends after this
                        ' employee's last contract.
                        rstVWL.MoveNext()
                    Loop Until rstVWL.EOF
                End If
                ' set create/change info
                intCount = 5125
                ' The creation stamp is set on new rows (EditMode 2, dbEditAdd), the change stamp
                ' on every export.
                If rstPersonalstamm.EditMode = 2 Then
                    rstPersonalstamm.Fields("AngelegtAm").Value = Today
                    rstPersonalstamm.Fields("Angelegtvon").Value = strVersion
                End If
                rstPersonalstamm.Fields("GeaendertAm").Value = Today
                rstPersonalstamm.Fields("GeaendertVon").Value = strVersion
                intCount = 5126
                ' AVKasse gets the same cut, upper-cased kk value as the other columns filled from
                ' kk.
                rstPersonalstamm.Fields("AVKasse").Value = UCase(Left(rstSLohnDat.Fields("kk").Value.ToString, 8))
                ' Eindeutiger Personalnachweis
                intCount = 5127
                ' These three identifiers are copied as text; a Null source becomes an empty
                ' string through ToString.
                rstPersonalstamm.Fields("LStKartenHerkunft").Value = rstSLohnDat.Fields("gem_nr").Value.ToString & ""
                rstPersonalstamm.Fields("eTin").Value = rstSLohnDat.Fields("eTin").Value.ToString & ""
                rstPersonalstamm.Fields("StIDNr").Value = rstSLohnDat.Fields("SteuerID").Value.ToString & ""
                ' Jahr und Monat generieren
                intCount = 5128
                ' Jahr and Monat are set on edited rows as well. Together with Personal-Nr
                ' they form the key searched by FindFirst.
                rstPersonalstamm.Fields("Jahr").Value = lngJahr
                rstPersonalstamm.Fields("Monat").Value = lngMonat
                intCount = 5129
                ' Update with Force False saves the row without overriding changes another user
                ' made meanwhile; such a conflict raises an error and ends the run through
                ' ErrorProc.
                rstPersonalstamm.Update(, False)
                intCount = 5130
                ' After Update the current record is the one that was current before AddNew,
                ' so on an empty VO_Pers the cursor would stay at EOF. MoveLast puts it on a
                ' record, so the next employee takes the FindFirst path instead of the
                ' direct AddNew.
                rstPersonalstamm.MoveLast()
                intCount = 5131
                ' This releases only the alias set at the start of the loop; rstPers stays open
                ' and is advanced below.
                rstSLohnDat = Nothing
                intCount = 5132
                lngI = lngI + 1
                frmLohnEx1.ProgressBar1.Value = lngI
                intCount = 5133
                rstPers.MoveNext()
            Loop
            ' close recordset and disconnect
            intCount = 5134
            ' VO_Pers is closed before the disconnect call, which uses the same StammFil and year
            ' as the connect.
            rstPersonalstamm.Close()
            intCount = 5135
            Call fktVoksConnect(lngStammFil, False, lngJahr)
        End If
        ' close database
        intCount = 5136
        ' The two ADO recordsets are closed on both paths, connected or not, because they were
        ' opened before fktVoksConnect was called.
        rstVWL.Close()
        intCount = 5137
        rstPers.Close()
        intCount = 5138
        frmLohnEx1.ProgressBar1.Visible = False
        ' The count covers every row saved with Update; reported validation problems do not reduce
        ' it, so it can include employees whose rows have messages above.
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & lngI & " Datensätze erfolgreich exportiert."
        ' DoEvents lets the form repaint the final message and the hidden progress bar before
        ' control returns to the caller.
        System.Windows.Forms.Application.DoEvents()

        fktStOutputVoks = 0
        Exit Function

' The box shows the employee label, the error text and the step number. The result is never
' assigned on this path, so the caller receives Nothing.
ErrorProc:
        varStr = MsgBox(strDS & vbCr & Err.Description & vbCr & "Fehler-ID=" & intCount, MsgBoxStyle.Exclamation, strVersion)
        ' The bounds follow the order of the opens and closes: an error at step 5 (opening
        ' rstPers) closes neither recordset, step 6 closes only rstPers, a step inside the loop
        ' such as 5080 closes both, 5136 closes only rstPers, and 5137 closes neither.
        If intCount > 6 And intCount < 5136 Then rstVWL.Close()
        If intCount > 5 And intCount < 5137 Then rstPers.Close()
        ' The disconnect is called whatever step failed, including errors raised before or during
        ' the connect itself.
        Call fktVoksConnect(lngStammFil, False, lngJahr)
    End Function

    ''' <summary>
    ''' Exports the tblSAbr hour totals for the month, year and StammFil on the form into
    ''' VO_Abr, VO_AbrDetails and VO_PersZeiten. Each employee with hours gets a settlement
    ''' header, twelve monthly time rows and one detail row per matching wage type. Returns 0,
    ''' Nothing without a month or year, or the step number after an error.
    ''' </summary>
    Function fktAbrBSyncSVoks() As Object
        ' Declared Short; a four-digit year fits, and lngJahr * 10 is computed as Integer because
        ' the literal 10 is an Integer.
        Dim lngJahr As Short
        Dim intMonat As Short
        Dim intMonth As Short
        Dim strErrMsg As String
        Dim lngStammFil As Integer
        Dim intCount As Short
        ' Holds the Abgerechnet value of an existing header, or 0 for a newly created one, and is
        ' tested right after the header is saved.
        Dim intCount02 As Short
        Dim strSQL As String
        Dim varStr As Object
        Dim mdb As PayrollDatabase = New PayrollDatabase
        Dim rstLohnarten As ADODB.Recordset = New ADODB.Recordset
        Dim rstAbrDat As ADODB.Recordset = New ADODB.Recordset
        Dim rstQuery As ADODB.Recordset = New ADODB.Recordset
        Dim rstVO_Abr, rstVO_AbrDetails, rstVO_PersZeiten, rstQuery2 As dao.Recordset
        Dim qdfMax As dao.QueryDef
        ' The handler is set after the declarations. The early exits for month and year return
        ' Nothing, while errors return the step number.
        On Error GoTo ErrorProc

        ' Monat
        varStr = frmLohnEx1.ctlMonat.Text
        ' No range check on the month; any numeric text is used. Both checks run before ConInit,
        ' so their early exits have no connection to close.
        If IsNumeric(varStr) Then
            intMonat = CShort(varStr)
        Else
            varStr = MsgBox("Bitte geben Sie den Monat an!", vbInformation, strVersion)
            Exit Function
        End If
        ' Jahr
        varStr = frmLohnEx1.ctlJahr.Text
        If IsNumeric(varStr) Then
            lngJahr = CInt(varStr)
        Else
            varStr = MsgBox("Bitte geben Sie das Jahr an!", vbInformation, strVersion)
            Exit Function
        End If
        ' connect to Access-Database
        Call mdb.ConInit(strMDBFile, "<DB_PASSWORD>")
        ' get actual Stammfil
        lngStammFil = mdb.StammFil
        ' Rueckmeldung • Ausgabe
        frmLohnEx1.ctlMsg.Text = ""
        intCount = 5200
        ' The result is kept in varStr and compared with True; only then are tables opened and
        ' written.
        varStr = fktVoksConnect(lngStammFil, True, lngJahr)
        intCount = 5201
        If varStr = True Then
            ' Rueckmeldung • Ausgabe
            intCount = 5202
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Schätzdatenexport (Voks Lohn)" & vbCr & vbLf
            intCount = 5203
            ' connect to dbase-tables
            strSQL = "SELECT * FROM tblLohnarten;"
            ' tblLohnarten is opened once and narrowed with Filter for each wage-type key inside
            ' the loops.
            rstLohnarten.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' Tabelle Abr Leistung
            intCount = 5204
            ' The three target tables are opened whole as dynasets; rows are located with
            ' FindFirst and appended with AddNew.
            rstVO_Abr = dbDAO.OpenRecordset("VO_Abr", dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
            ' Tabelle Abr Details
            intCount = 5205
            rstVO_AbrDetails = dbDAO.OpenRecordset("VO_AbrDetails", dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
            ' Tabelle PersZeiten
            intCount = 5206
            rstVO_PersZeiten = dbDAO.OpenRecordset("VO_PersZeiten", dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)

            intCount = 5207
            ' Kopfdaten einer Abrechnung prüfen/aufbauen
            intCount = 5208
            ' The join keeps only tblSAbr rows whose employee also exists in tblPTemp with the
            ' same Fil. Grouping gives one row per persnr and ttg, and ttg becomes the first
            ' part of the wage-type key.
            strSQL = "SELECT tblSAbr.persnr, tblPTemp.ttg" & " FROM tblPTemp INNER JOIN tblSAbr" & " ON (tblPTemp.Fil = tblSAbr.Fil) AND (tblPTemp.persnr = tblSAbr.persnr)" & " WHERE (tblSAbr.Jahr=" & lngJahr & ") AND (tblSAbr.Monat=" & intMonat & ") AND (tblSAbr.Fil=" & lngStammFil & ")" & " GROUP BY tblSAbr.persnr, tblPTemp.ttg;"
            intCount = 5209
            ' Forward-only is enough because the loop reads once from the start. EOF is tested
            ' before the first read, so the Do…Loop Until cannot read past the end.
            rstAbrDat.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            intCount = 5210
            ' Without matching hours the run only reports it; the recordsets are still closed, the
            ' disconnect still runs below, and the result is 0.
            If rstAbrDat.EOF Then
                ' Rueckmeldung • Missing data
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Es liegen keine Stundendaten für Mandant " & lngStammFil & " vor."
            Else
                ' Rueckmeldung • ProgressBar
                Dim lngStammCount As Integer
                ' Maximum comes from SAbrCount, while Value counts rows of rstAbrDat. More
                ' rows than SAbrCount make the Value assignment throw into ErrorProc.
                lngStammCount = mdb.SAbrCount
                frmLohnEx1.ProgressBar1.Maximum = lngStammCount
                frmLohnEx1.ProgressBar1.Value = 0
                frmLohnEx1.ProgressBar1.Visible = True

                Dim lngPersNr, lngI As Integer
                Dim strALAnzahl, strALWert As String
                Dim lngVO_AbrLfdNr As Integer
                Dim intPos As Short

                ' 1st loop reading all data out of Voks-Lohn
                lngI = 0 ' count loops for ctlMsg and ProgressBar
                Do 'loop all DS
                    intCount = 5211
                    ' Field 0 is persnr and field 1 is the employee's ttg from tblPTemp;
                    ' strALAnzahl holds that ttg, which becomes the first part of every wage-type
                    ' key for this employee.
                    lngPersNr = rstAbrDat.Fields(0).Value
                    strALAnzahl = rstAbrDat.Fields(1).Value & ""
                    ' Rueckmeldung • Ausgabe
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Stundendaten für " & lngPersNr & " werden übertragen..."
                    ' All of the employee's tblSAbr rows for the month are read in LA order; each
                    ' row is looked up as a wage type below.
                    strSQL = "SELECT * FROM tblSAbr WHERE (Jahr=" & lngJahr & ") AND (Monat=" & intMonat & ") AND (Fil=" & lngStammFil & ") AND (persnr=" & lngPersNr & ") ORDER BY LA;"
                    intCount = 5212
                    ' rstQuery is reused for every employee, so it must be closed at the end of
                    ' each pass before this Open can run again.
                    rstQuery.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                    intCount = 5213
                    ' An empty result writes nothing for the employee, but the OK line and the
                    ' progress step still follow.
                    If Not rstQuery.EOF Then
                        ' Abrechnungsköpfe füllen und öffnen/anlegen
                        intCount = 5214
                        ' All twelve month rows of the year are ensured in VO_PersZeiten with only
                        ' their key columns; rows that already exist are not changed.
                        For intMonth = 1 To 12
                            ' EOF here means the dynaset has no current record, as on an empty
                            ' table; the month row is then added without a search.
                            If rstVO_PersZeiten.EOF Then
                                intCount = 5215
                                rstVO_PersZeiten.AddNew()
                                rstVO_PersZeiten.Fields("Personal-Nr").Value = lngPersNr
                                rstVO_PersZeiten.Fields("Monat").Value = intMonth
                                rstVO_PersZeiten.Fields("Jahr").Value = lngJahr
                                rstVO_PersZeiten.Update()
                            Else
                                rstVO_PersZeiten.FindFirst("[Personal-Nr] = " & lngPersNr & " AND [Jahr] = " & lngJahr & " AND [Monat] = " & intMonth)
                                intCount = 5216
                                If rstVO_PersZeiten.NoMatch Then
                                    rstVO_PersZeiten.AddNew()
                                    rstVO_PersZeiten.Fields("Personal-Nr").Value = lngPersNr
                                    rstVO_PersZeiten.Fields("Monat").Value = intMonth
                                    rstVO_PersZeiten.Fields("Jahr").Value = lngJahr
                                    intCount = 5217
                                    rstVO_PersZeiten.Update()
                                End If
                            End If
                        Next intMonth
                        intCount = 5218
                        ' DAO reports RecordCount 0 only for a dynaset with no rows, so the very
                        ' first header gets year × 10 + 1, e.g. 20241 for 2024.
                        If rstVO_Abr.RecordCount = 0 Then
                            intCount = 5219
                            rstVO_Abr.AddNew()
                            lngVO_AbrLfdNr = lngJahr * 10 + 1
                            rstVO_Abr.Fields("Lfd Nr").Value = lngVO_AbrLfdNr
                            rstVO_Abr.Fields("Personal-Nr").Value = lngPersNr
                            rstVO_Abr.Fields("Jahr").Value = lngJahr
                            rstVO_Abr.Fields("Monat").Value = intMonat
                            intCount02 = 0
                        Else
                            intCount = 5220
                            ' The header key is employee, year and month, so one header per
                            ' employee and month is reused on later runs.
                            rstVO_Abr.FindFirst("[Personal-Nr] = " & lngPersNr & " AND [Jahr] = " & lngJahr & " AND [Monat] = " & intMonat)
                            If rstVO_Abr.NoMatch Then
                                intCount = 5221
                                rstVO_Abr.AddNew()
                                ' letzte vergebene Lfd-Nr. für Abr bestimmen
                                qdfMax = dbDAO.CreateQueryDef("", "PARAMETERS pJahr Short; SELECT MAX([Lfd Nr]) FROM VO_Abr WHERE [Jahr]=[pJahr];")
                                qdfMax.Parameters("pJahr").Value = lngJahr
                                rstQuery2 = qdfMax.OpenRecordset(dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
                                ' MAX over the year's headers is Null when the year has none yet,
                                ' which the next line replaces.
                                varStr = rstQuery2.Fields(0).Value
                                ' The year's first header follows year × 10, so it gets
                                ' year × 10 + 1.
                                If IsDBNull(varStr) Then varStr = lngJahr * 10
                                ' The highest Lfd Nr of the year must be at least year × 10.
                                ' A lower value is treated as an inconsistent database, and
                                ' the jump to ErrorProc ends the whole run, not just this
                                ' employee.
                                If CInt(varStr) < lngJahr * 10 Then
                                    ' Rueckmeldung • Ausgabe
                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Lohndatenbank inkonsistent (Lfd Nr)."
                                    GoTo ErrorProc
                                End If
                                rstQuery2.Close()
                                ' The first four characters are kept and the rest is increased
                                ' by one and appended, e.g. 20001 becomes 20002 and 200012
                                ' becomes 200013. MAX is taken over the year's headers.
                                lngVO_AbrLfdNr = CInt(Left(varStr, 4) & (CInt(Mid(varStr, 5)) + 1))
                                intCount = 5222
                                rstVO_Abr.Fields("Lfd Nr").Value = lngVO_AbrLfdNr
                                rstVO_Abr.Fields("Personal-Nr").Value = lngPersNr
                                rstVO_Abr.Fields("Jahr").Value = lngJahr
                                rstVO_Abr.Fields("Monat").Value = intMonat
                                intCount02 = 0
                            Else
                                intCount = 5223
                                lngVO_AbrLfdNr = rstVO_Abr.Fields("Lfd Nr").Value
                                ' Abgerechnet decides whether old details are replaced. Only
                                ' an unsettled header (0) or a newly created one has its
                                ' details deleted below. A settled month keeps its details,
                                ' and the new rows are added to them.
                                intCount02 = CShort(rstVO_Abr.Fields("Abgerechnet").Value)
                                ' Edit comes after the header's values have been read; of the
                                ' header columns only Gesperrt is changed on an existing header.
                                rstVO_Abr.Edit()
                            End If
                        End If
                        intCount = 5224
                        ' Every header touched by this export, new or existing, is unlocked.
                        rstVO_Abr.Fields("Gesperrt").Value = False
                        rstVO_Abr.Update()
                        intCount = 5225
                        ' MoveLast leaves the recordset on a record after the Update, so the next
                        ' employee's RecordCount test and FindFirst start from a defined position.
                        rstVO_Abr.MoveLast()
                        intCount = 5226
                        ' Deletion covers only details of this header with Sperren and Vortrag
                        ' both 0; locked or carried-forward rows stay and the new items are added
                        ' after them.
                        If intCount02 = 0 Then
                            ' Vorherige Abrechnungsdetails löschen
                            If Not rstVO_AbrDetails.EOF Then
                                Do 'loop all DS
                                    intCount = 5227
                                    ' FindFirst searches from the first record each time, and
                                    ' MoveNext leaves the deleted row. The loop stops when no row
                                    ' matches or the recordset reaches EOF, e.g. three matching
                                    ' rows take three deletes and end on the fourth search.
                                    rstVO_AbrDetails.FindFirst("[Lfd-Nr Abrechnung]=" & lngVO_AbrLfdNr & " AND [Sperren]=0 AND [Vortrag]=0")
                                    If rstVO_AbrDetails.NoMatch Then Exit Do 'Verlassen, wenn keine Datensätze mehr gefunden werden
                                    rstVO_AbrDetails.Delete()
                                    intCount = 5228
                                    rstVO_AbrDetails.MoveNext()
                                    intCount = 5229
                                Loop Until rstVO_AbrDetails.EOF = True
                            End If
                        End If
                        intCount = 5230
                        Do ' loop: to create the DataSet for one employee
                            intCount = 5231
                            ' The wage-type key is the ttg, a slash, the LA code and "S0", e.g.
                            ' ttg "L" and LA "12" give "L/12S0".
                            strALWert = strALAnzahl & "/" & rstQuery.Fields("LA").Value & "S0"
                            ' Each Filter replaces the previous one, and every tblLohnarten row
                            ' with this Algorithmus yields its own detail row below.
                            rstLohnarten.Filter = "Algorithmus='" & strALWert & "'"
                            If rstLohnarten.EOF Then
                                ' A missing key only adds a message, so that tblSAbr row is not
                                ' exported.
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Lohnart " & strALWert & " nicht gefunden. Diese Lohnart wird nicht abgerechnet."
                            Else
                                Do While Not rstLohnarten.EOF '                          <tblLohnarten.algorithmus> in tblLohnart
                                    ' Rows without a Kurzel are reported and skipped; the others
                                    ' get the next free position of the header.
                                    If VB6.Format(rstLohnarten.Fields("Kurzel").Value) = "" Then
                                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Lohnart " & strALWert & " hat keine Voks-Lohnart. Diese Lohnart wird nicht abgerechnet."
                                    Else
                                        ' nächste Lfd-Nr (Position) generieren
                                        If rstVO_AbrDetails.RecordCount = 0 Then
                                            intCount = 5232
                                            ' With an empty details table the first position is 1
                                            ' and no query is needed.
                                            intPos = 1
                                        Else
                                            intCount = 5233
                                            'letzte vergebene Lfd-Nr. für Abr-Details bestimmen
                                            intCount = 5235
                                            ' The next Position comes from the highest Position
                                            ' of this settlement, as in fktAbrBSyncVoks. A Null
                                            ' MAX starts at 1.
                                            qdfMax = dbDAO.CreateQueryDef("", "PARAMETERS pLfdNr Long; SELECT MAX([position]) FROM VO_AbrDetails WHERE [Lfd-Nr Abrechnung]=[pLfdNr];")
                                            ' The next position is one above the highest Position
                                            ' of this header, e.g. positions 1, 2 and 5 give 6; a
                                            ' header without details yet starts at 1.
                                            qdfMax.Parameters("pLfdNr").Value = lngVO_AbrLfdNr
                                            rstQuery2 = qdfMax.OpenRecordset(dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
                                            varStr = rstQuery2.Fields(0).Value
                                            'letzte Position für Abrechnung ermitteln
                                            If IsDBNull(varStr) Then
                                                intPos = 1
                                            Else
                                                intPos = CShort(varStr) + 1
                                            End If
                                            rstQuery2.Close()
                                            intCount = 5236
                                        End If
                                        ' Datensatz anlegen
                                        intCount = 5237
                                        ' AddNew starts a new row; it is saved by the Update in
                                        ' the EditMode block below.
                                        rstVO_AbrDetails.AddNew()
                                        rstVO_AbrDetails.Fields("Position").Value = intPos
                                        rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                        rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                        rstVO_AbrDetails.Fields("Bezeichnung").Value = rstLohnarten.Fields("LABez").Value
                                        ' Anzahl • Stunden
                                        If IsNumeric(rstQuery.Fields("SAbrLAAnzahl").Value) Then
                                            ' Hours are rounded to two decimals by scaling, CInt
                                            ' and dividing, e.g. 7.456 → 745.6 → 746 → 7.46; a
                                            ' non-numeric value writes 0.
                                            rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstQuery.Fields("SAbrLAAnzahl").Value * 100) / 100
                                        Else
                                            rstVO_AbrDetails.Fields("Anzahl").Value = 0
                                        End If
                                        ' Betrag
                                        If IsNumeric(rstQuery.Fields("SAbrLAWert").Value) Then
                                            ' The amount is rounded the same way and a non-numeric
                                            ' value writes 0. Druckposition is 0 for every row
                                            ' created here.
                                            rstVO_AbrDetails.Fields("BETRAG").Value = CInt(rstQuery.Fields("SAbrLAWert").Value * 100) / 100
                                        Else
                                            rstVO_AbrDetails.Fields("BETRAG").Value = 0
                                        End If
                                        ' Druckposition
                                        rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                        intCount = 5238
                                        ' The AddNew above always leaves EditMode set here, so
                                        ' Jahr, Monat and the flags are written and the row is
                                        ' saved for every detail created in this loop.
                                        If rstVO_AbrDetails.EditMode Then
                                            ' Jahr/Monat
                                            rstVO_AbrDetails.Fields("Jahr").Value = lngJahr
                                            rstVO_AbrDetails.Fields("Monat").Value = intMonat
                                            rstVO_AbrDetails.Fields("Sperren").Value = False
                                            rstVO_AbrDetails.Fields("Vortrag").Value = False
                                            rstVO_AbrDetails.Fields("LA_Auto").Value = False
                                            rstVO_AbrDetails.Update()
                                        End If
                                        intCount = 5239
                                        ' After the Update, MoveLast puts the recordset back on a
                                        ' record before the next detail is created.
                                        rstVO_AbrDetails.MoveLast()
                                    End If
                                    intCount = 5240
                                    rstLohnarten.MoveNext()
                                Loop
                            End If
                            intCount = 5241
                            ' The inner loop ends when the employee's tblSAbr rows are exhausted.
                            rstQuery.MoveNext()
                        Loop Until rstQuery.EOF
                        intCount = 5242
                    End If
                    ' rst schließen
                    rstQuery.Close()
                    intCount = 5243
                    ' OK closes the employee's message line whether or not any wage type was
                    ' found.
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK" & vbCr & vbLf
                    lngI = lngI + 1
                    frmLohnEx1.ProgressBar1.Value = lngI
                    ' Advances to the next persnr/ttg group; the Do…Loop Until stops after the
                    ' last one.
                    rstAbrDat.MoveNext()
                Loop Until rstAbrDat.EOF
                frmLohnEx1.ProgressBar1.Visible = False
                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Datensätze erfolgreich exportiert."
                System.Windows.Forms.Application.DoEvents()
            End If
            intCount = 5244
            ' Reached only after a successful connect, so every recordset opened in this branch is
            ' closed before the disconnect.
            rstAbrDat.Close()
            rstVO_PersZeiten.Close()
            rstVO_AbrDetails.Close()
            rstVO_Abr.Close()
            rstLohnarten.Close()
            intCount = 5245
            Call fktVoksConnect(lngStammFil, False, lngJahr)
        End If
        ' 0 is also returned when fktVoksConnect did not return True; nothing was written then.
        fktAbrBSyncSVoks = 0
        Exit Function

ErrorProc:
        ' ErrorProc shows the error description and the step number, and returns the step
        ' number, so the return value reveals a failure.
        varStr = MsgBox(strErrMsg & vbCr & Err.Description & vbCr & "Fehler-ID=" & intCount, MsgBoxStyle.Exclamation, strVersion)
        fktAbrBSyncSVoks = intCount
    End Function

    ''' <summary>
    ''' Books the result columns listed in strLeistung as wage items into VO_Abr and
    ''' VO_AbrDetails. It also updates vacation and sick-day figures in VO_PersZeiten, sets the
    ''' print flag in VO_Pers and adds employee and employer VWL items. Returns 0, or the step
    ''' number after an error.
    ''' </summary>
    Function fktAbrBSyncVoks(ByRef mdb As PayrollDatabase, ByRef rstAbrechnungsdaten As ADODB.Recordset, ByRef strLeistung() As String, ByVal lngJahr As Integer, ByVal intMonat As Short) As Short
        ' uebergabe Abrechnungsdaten an Voks-Lohn
        '   In:   intMonat            Month to abr for
        '         rstAbrechnungsdaten recordset of Monatsdaten
        '         strLeistung         Criteria String for Leistung
        Dim rstLohnarten As ADODB.Recordset = New ADODB.Recordset
        ' rstQuery is reopened for every result column to read its tblLohnZeiten totals and is
        ' closed at the end of each column.
        Dim rstQuery As ADODB.Recordset = New ADODB.Recordset ' Temp-Recordset für die Lohnarten 'Überstunden'
        Dim rstVO_Abr, rstVO_AbrDetails, rstQuery2 As dao.Recordset
        Dim qdfMax As dao.QueryDef
        Dim rstLohn As ADODB.Recordset = New ADODB.Recordset
        Dim rstVO_Pers, rstVO_PersZeiten As dao.Recordset
        Dim rstPers As ADODB.Recordset = New ADODB.Recordset ' Personalstammdaten
        Dim rstVWL As ADODB.Recordset = New ADODB.Recordset ' Temp-Recordset für VWL

        ' blnUPStunden starts True per employee and is cleared when a booking case writes an item;
        ' later it is reused as the active flag for VWL amounts. blnGleicheMeldung decides whether
        ' items are booked into the employee's header.
        Dim blnUPStunden, blnGleicheMeldung As Boolean
        Dim varKeyValue As Object
        Dim strFrmCaption As String
        ' lngFil first holds StammFil for the connect and is then overwritten with each result
        ' row's Fil.
        Dim lngPersNr, lngFil, lngI, lngResult As Integer
        Dim intPos As Short ' neue Positionsnummer
        ' intDruckPos receives the trailing two digits of each result column name.
        Dim intDruckPos As Short ' Druckpositionsnr aus DetailsDB
        Dim lngLohnstufe As Integer
        Dim lngVO_AbrLfdNr As Integer
        Dim strBeschaeftigt As String
        ' intCount02 carries the answer to the overwrite question from one employee to the next.
        Dim intCount02 As Integer
        ' intVWLAG runs from 0 to 1 to choose the first or the second employer VWL column pair.
        Dim intCount, intMonth, intVWLAG As Short
        ' Single-precision working values for the employee's time figures and VWL amounts.
        Dim sngKrankTage, sngUnbezUrlTg, sngUrlTage, sngUrlaubssoll, sngResturlaubVJ, sngVWLBetrag As Single
        Dim strVWL, strVWLAb As String
        Dim strStr, strALWert, strSQL As String
        Dim varStr As Object
        Dim lngStammCount As Integer

        intCount02 = 0
        lngI = 0
        ' errorhandler
        On Error GoTo ErrorProc

        ' The licence check runs before month and year are read and before any connection is made.
        intCount = 17000
        ' The Algorithmus of the row with LaBez 'Lizenz' is the number handed to fktPermission; a
        ' missing row counts as 0.
        strSQL = "SELECT Algorithmus FROM tblLohnarten WHERE LaBez='Lizenz';"
        rstLohnarten.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        If rstLohnarten.EOF Then
            strStr = "0"
        Else
            strStr = rstLohnarten.Fields(0).Value.ToString
        End If
        rstLohnarten.Close()
        intCount = 17001
        If IsNumeric(strStr) Then
            ' A positive result from fktPermission ends the function at once, and the result keeps
            ' the Short default of 0.
            lngResult = LohnExHelpers.fktPermission(CInt(strStr))
        Else
            lngResult = LohnExHelpers.fktPermission(0)
        End If
        If lngResult > 0 Then Exit Function

        intCount = 17002
        ' strFrmCaption is the first line of the error box and stays empty.
        strFrmCaption = ""
        ' state month
        varStr = frmLohnEx1.ctlMonat.Text
        ' Month and year arrive as parameters but are replaced by the form values when these are
        ' numeric; a non-numeric entry only shows a message, and the run continues with the
        ' parameter value.
        If IsNumeric(varStr) Then
            intMonat = CShort(varStr)
        Else
            varStr = MsgBox("Bitte geben Sie den Monat an!", vbInformation, strVersion)
        End If
        ' state year
        varStr = frmLohnEx1.ctlJahr.Text
        If IsNumeric(varStr) Then
            lngJahr = CInt(varStr)
        Else
            varStr = MsgBox("Bitte geben Sie das Jahr an!", vbInformation, strVersion)
        End If
        intCount = 17003
        ' connect to Access-Database
        Call mdb.ConInit(strMDBFile, "<DB_PASSWORD>")
        ' get actual Stammfil
        lngFil = mdb.StammFil
        ' Rueckmeldung • Ausgabe
        frmLohnEx1.ctlMsg.Text = ""
        intCount = 17004
        ' The connect uses StammFil and the year; lngFil is overwritten per row later.
        varStr = fktVoksConnect(lngFil, True, lngJahr)
        If varStr = True Then
            ' Rueckmeldung • Ausgabe
            intCount = 17005
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Bewegungsdatenexport (Voks Lohn)" & vbCr & vbLf
            intCount = 17006
            strSQL = "SELECT * FROM tblLohnarten;"
            ' tblLohnarten is opened for the whole run and narrowed with Filter for each key.
            rstLohnarten.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            intCount = 17007
            strSQL = "SELECT * FROM tblLohn;"
            ' tblLohn is read once and filtered per employee and Fil inside the loop.
            rstLohn.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' Tabellen mitarbeiterindividuelle VWL
            intCount = 17008
            strSQL = "SELECT * FROM tblPTemp;"
            rstPers.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            intCount = 17009
            strSQL = "SELECT * FROM tblVWL;"
            rstVWL.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            ' Tabelle Abr Leistung
            intCount = 17010
            rstVO_Abr = dbDAO.OpenRecordset("VO_Abr", dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
            ' Tabelle Abr Details
            intCount = 17011
            rstVO_AbrDetails = dbDAO.OpenRecordset("VO_AbrDetails", dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)

            ' Tabelle PersZeiten
            intCount = 17012
            rstVO_PersZeiten = dbDAO.OpenRecordset("VO_PersZeiten", dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)

            intCount = 17013
            ' The caller's recordset is rewound, so rows the caller has already moved past are
            ' processed too; its cursor must allow MoveFirst.
            rstAbrechnungsdaten.MoveFirst()
            ' Rueckmeldung • ProgressBar
            intCount = 17014
            ' Maximum is StammCount, while Value counts rows of rstAbrechnungsdaten. More result
            ' rows than StammCount leave the bar at its maximum.
            lngStammCount = mdb.StammCount
            frmLohnEx1.ProgressBar1.Maximum = lngStammCount
            frmLohnEx1.ProgressBar1.Value = 0
            frmLohnEx1.ProgressBar1.Visible = True

            '  1st loop: calculate data
            lngI = 0 ' count loops for ctlMsg and ProgressBar
            ' Rows are taken in the caller's order; each employee goes through time figures,
            ' header, items, print flag and VWL before the next row.
            Do While Not rstAbrechnungsdaten.EOF 'loop all DS
                intCount = 17015
                ' persnr and Fil come from the caller's row; an empty ttg defaults to "L", and the
                ' ttg prefixes every wage-type key for this employee.
                lngPersNr = rstAbrechnungsdaten.Fields("persnr").Value
                lngFil = rstAbrechnungsdaten.Fields("Fil").Value
                strBeschaeftigt = rstAbrechnungsdaten.Fields("ttg").Value & ""
                If strBeschaeftigt = "" Then strBeschaeftigt = "L"
                ' get remain personal data
                rstLohn.Filter = "persnr=" & lngPersNr & " AND Fil=" & lngFil

                ' Without a tblLohn row the employee is only reported; nothing is written, but the
                ' row still counts in lngI.
                If rstLohn.EOF Then
                    ' Rückmeldung • Fehler:kein Datensatz vorhanden.
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Für Personalnummer " & lngPersNr & " liegen keine Lohndaten (Stundenlöhne) vor. Es werden keine Lohndaten nach Voks-Lohn übernommen!" & vbCr & vbLf
                Else
                    ' Reset for each employee: it stays True only if no booking case below clears
                    ' it.
                    blnUPStunden = True
                    ' Rueckmeldung • Ausgabe
                    intCount = 17016
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Stundendaten für " & lngPersNr & " werden übertragen." & vbCr & vbLf
                    ' create the main-record for all months
                    For intMonth = 1 To 12
                        ' As in fktAbrBSyncSVoks, all twelve month rows of the year are ensured
                        ' with only their key columns.
                        If rstVO_PersZeiten.EOF Then
                            intCount = 17017
                            rstVO_PersZeiten.AddNew()
                            rstVO_PersZeiten.Fields("Personal-Nr").Value = lngPersNr
                            rstVO_PersZeiten.Fields("Monat").Value = intMonth
                            rstVO_PersZeiten.Fields("Jahr").Value = lngJahr
                            rstVO_PersZeiten.Update()
                        Else
                            rstVO_PersZeiten.FindFirst("[Personal-Nr] = " & lngPersNr & " AND [Jahr] = " & lngJahr & " AND [Monat] = " & intMonth)
                            intCount = 17018
                            If rstVO_PersZeiten.NoMatch Then
                                rstVO_PersZeiten.AddNew()
                                rstVO_PersZeiten.Fields("Personal-Nr").Value = lngPersNr
                                rstVO_PersZeiten.Fields("Monat").Value = intMonth
                                rstVO_PersZeiten.Fields("Jahr").Value = lngJahr
                                intCount = 17019
                                rstVO_PersZeiten.Update()
                            End If
                        End If
                    Next intMonth
                    intCount = 17020
                    ' Non-numeric source figures count as 0; MAleist09, 08, 15, 13 and 14 feed the
                    ' VO_PersZeiten columns written below.
                    If IsNumeric(rstLohn.Fields("MAleist09").Value) Then
                        sngResturlaubVJ = CSng(rstLohn.Fields("MAleist09").Value)
                    Else
                        sngResturlaubVJ = 0
                    End If

                    intCount = 17021
                    If IsNumeric(rstLohn.Fields("MAleist08").Value) Then
                        sngUrlTage = CSng(rstLohn.Fields("MAleist08").Value)
                    Else
                        sngUrlTage = 0
                    End If

                    If IsNumeric(rstLohn.Fields("MAleist15").Value) Then
                        sngUrlaubssoll = CSng(rstLohn.Fields("MAleist15").Value)
                    Else
                        sngUrlaubssoll = 0
                    End If

                    ' Kranktage
                    intCount = 17022
                    If IsNumeric(rstLohn.Fields("MAleist13").Value) Then
                        sngKrankTage = CSng(rstLohn.Fields("MAleist13").Value)
                    Else
                        sngKrankTage = 0
                    End If
                    intCount = 17023
                    ' unbezahlte Urlaubstage
                    intCount = 17024
                    If IsNumeric(rstLohn.Fields("MAleist14").Value) Then
                        sngUnbezUrlTg = CSng(rstLohn.Fields("MAleist14").Value)
                    Else
                        sngUnbezUrlTg = 0
                    End If
                    intCount = 17025
                    ' update the main-record
                    For intMonth = 1 To intMonat
                        ' Urlaubssoll and ResturlaubVJ are written to months 1 up to the exported
                        ' month, rounded to two decimals, e.g. 25.678 gives 25.68; later months
                        ' keep their values.
                        rstVO_PersZeiten.FindFirst("[Personal-Nr] = " & lngPersNr & " AND [Jahr] = " & lngJahr & " AND [Monat] = " & intMonth)
                        If Not rstVO_PersZeiten.NoMatch Then
                            rstVO_PersZeiten.Edit()
                            ' Urlaubssoll
                            rstVO_PersZeiten.Fields("Urlaubssoll").Value = CSng(CInt(sngUrlaubssoll * 100) / 100)
                            ' ResturlaubVJ
                            rstVO_PersZeiten.Fields("ResturlaubVJ").Value = CSng(CInt(sngResturlaubVJ * 100) / 100)
                            rstVO_PersZeiten.Update()
                        End If
                    Next intMonth
                    intCount = 17026
                    ' There is no NoMatch test because the rows created above guarantee a
                    ' match for months 1 to 12. KrankTage is rounded to one decimal (2.46 →
                    ' 24.6 → 25 → 2.5); UrlTage and UnbezUrlTg are written unrounded.
                    rstVO_PersZeiten.FindFirst("[Personal-Nr] = " & lngPersNr & " AND [Jahr] = " & lngJahr & " AND [Monat] = " & intMonat)
                    rstVO_PersZeiten.Edit()
                    ' urlaubstage
                    rstVO_PersZeiten.Fields("UrlTage").Value = sngUrlTage
                    ' kranktage
                    rstVO_PersZeiten.Fields("KrankTage").Value = CInt(sngKrankTage * 10) / 10
                    ' Unbezahlte Urlaubstage
                    rstVO_PersZeiten.Fields("UnbezUrlTg").Value = sngUnbezUrlTg
                    rstVO_PersZeiten.Update()
                    intCount = 17027
                    ' Header lookup and numbering follow the same rules as in fktAbrBSyncSVoks.
                    If rstVO_Abr.RecordCount = 0 Then
                        intCount = 17028
                        rstVO_Abr.AddNew()
                        ' lfd-nr ermitteln
                        lngVO_AbrLfdNr = lngJahr * 10 + 1
                        rstVO_Abr.Fields("Lfd Nr").Value = lngVO_AbrLfdNr
                        rstVO_Abr.Fields("Personal-Nr").Value = lngPersNr
                        rstVO_Abr.Fields("Jahr").Value = lngJahr
                        rstVO_Abr.Fields("Monat").Value = intMonat
                    Else
                        intCount = 17029
                        ' A header found by employee, year and month is edited; otherwise a new
                        ' header gets the next Lfd Nr of the year.
                        rstVO_Abr.FindFirst("[Personal-Nr] = " & lngPersNr & " AND [Jahr] = " & lngJahr & " AND [Monat] = " & intMonat)
                        If rstVO_Abr.NoMatch Then
                            intCount = 17030
                            rstVO_Abr.AddNew()
                            ' letzte vergebene Lfd-Nr. für Abr bestimmen
                            qdfMax = dbDAO.CreateQueryDef("", "PARAMETERS pJahr Short; SELECT MAX([Lfd Nr]) FROM VO_Abr WHERE [Jahr]=[pJahr];")
                            qdfMax.Parameters("pJahr").Value = lngJahr
                            rstQuery2 = qdfMax.OpenRecordset(dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
                            varStr = rstQuery2.Fields(0).Value
                            rstQuery2.Close()
                            If IsDBNull(varStr) Then varStr = lngJahr * 10
                            ' Same check as in fktAbrBSyncSVoks. Here the temporary recordset is already
                            ' closed before the jump.
                            If CInt(varStr) < lngJahr * 10 Then
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Lohndatenbank inkonsistent (Lfd Nr)."
                                GoTo ErrorProc
                            End If
                            ' The part after the first four characters is increased by one and
                            ' appended, e.g. a year maximum of 20249 gives "2024" & 10 = 202410,
                            ' and the next header 202411.
                            lngVO_AbrLfdNr = CInt(Left(varStr, 4) & (CInt(Mid(varStr, 5)) + 1))
                            rstVO_Abr.Fields("Lfd Nr").Value = lngVO_AbrLfdNr
                            rstVO_Abr.Fields("Personal-Nr").Value = lngPersNr
                            rstVO_Abr.Fields("Jahr").Value = lngJahr
                            rstVO_Abr.Fields("Monat").Value = intMonat
                        Else
                            intCount = 17031
                            ' An existing header keeps its Lfd Nr; all items of this employee are
                            ' booked under it.
                            lngVO_AbrLfdNr = rstVO_Abr.Fields("Lfd Nr").Value
                            rstVO_Abr.Edit()
                        End If
                    End If
                    rstVO_Abr.Fields("Gesperrt").Value = False
                    ' The header is saved before the settled-month question, so it stays unlocked
                    ' even if its items are then skipped.
                    rstVO_Abr.Update()
                    ' After AddNew and Update DAO stands on the record before; back to this header.
                    rstVO_Abr.FindFirst("[Lfd Nr] = " & lngVO_AbrLfdNr)
                    intCount = 17032
                    ' An unsettled header, Abgerechnet 0, is booked without asking.
                    If rstVO_Abr.Fields("Abgerechnet").Value = 0 Then
                        blnGleicheMeldung = True
                    Else
                        ' intCount02 carries the answer across employees. 0 means ask, and 1
                        ' (asked, not suppressed) asks again. CShort(True) is -1, which fails
                        ' this test, so later settled months are overwritten without asking.
                        If intCount02 >= 0 Then
                            ' DefaultButton2 makes No the default answer, so pressing Enter does
                            ' not overwrite a settled month.
                            varStr = MsgBox("Der Monat " & intMonat & "/" & lngJahr & " war bereits abgerechnet!" & vbCr & "Sollen diese Daten wirklich überschrieben werden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, strVersion)
                            intCount = 17033
                            If varStr = MsgBoxResult.Yes Then
                                blnGleicheMeldung = True 'fortfahren + diese Meldung für alle weiteren Importe unterdrücken
                                varStr = MsgBox("Soll diese Meldung für weitere Mitarbeiter unterdrückt werden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.Exclamation, strVersion)
                                If varStr = MsgBoxResult.Yes Then
                                    ' CShort(True) is -1, which stops the question for the rest of
                                    ' the run.
                                    intCount02 = CShort(True)
                                Else
                                    intCount02 = 1
                                End If
                            Else
                                ' Declining skips the items for this employee; the header was
                                ' already saved with Gesperrt False.
                                blnGleicheMeldung = False
                                varStr = MsgBox("Datenübergabe abbrechen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, strVersion)
                                If varStr = MsgBoxResult.Yes Then
                                    ' Aborting closes every recordset opened here and disconnects
                                    ' with year 0; employees already processed stay written, and
                                    ' the result keeps its default 0.
                                    rstVO_Abr.Close()
                                    rstVO_AbrDetails.Close()
                                    rstVO_PersZeiten.Close()
                                    rstVWL.Close()
                                    rstPers.Close()
                                    rstLohn.Close()
                                    rstLohnarten.Close()
                                    intCount = 17134
                                    varStr = fktVoksConnect(lngFil, False, 0)
                                    Exit Function
                                End If
                            End If
                        Else
                            blnGleicheMeldung = True
                        End If
                    End If
                    If blnGleicheMeldung Then
                        ' letzte Detailposition hilfsweise ermitteln
                        rstVO_Abr.MoveLast()
                        intCount = 17035
                        ' Each name in strLeistung is a column of the caller's recordset and the
                        ' middle part of a wage-type key, e.g. ttg "L" and column "Leist01" give
                        ' "L/Leist01S0".
                        For Each varKeyValue In strLeistung
                            ' intDruckPos takes the last two characters when they are numeric,
                            ' e.g. 7 for "Leist07", and 0 otherwise.
                            If IsNumeric(Right(varKeyValue, 2)) Then
                                intDruckPos = CShort(Right(varKeyValue, 2))
                            Else
                                intDruckPos = 0
                            End If
                            ' A zero column writes no item, but the tblLohnZeiten query below
                            ' still runs for it.
                            If rstAbrechnungsdaten.Fields(varKeyValue).Value <> 0 Then
                                strALWert = strBeschaeftigt & "/" & varKeyValue & "S0"
                                rstLohnarten.Filter = "Algorithmus='" & strALWert & "'"
                                intCount = 17036
                                If rstLohnarten.EOF Then
                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strALWert & " ist in webOpti.PM nicht definiert!" & vbCr & vbLf
                                Else
                                    Do While Not rstLohnarten.EOF
                                        If rstLohnarten.Fields("Kurzel").Value & "" = "" Then
                                            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Fehler bei der Übergabe der Lohndaten. Die Lohnart " & strALWert & " ist in Opti.PM nicht definiert." & vbCr & vbLf
                                        Else
                                            ' An item is booked only when TransA and BS are both
                                            ' numeric and both non-zero; a non-numeric BS or a
                                            ' zero value is skipped without a message.
                                            If IsNumeric(rstLohnarten.Fields("TransA").Value) Then
                                                intCount = 17037
                                                If IsNumeric(rstLohnarten.Fields("BS").Value) Then
                                                    intCount = 17038
                                                    If rstLohnarten.Fields("TransA").Value <> 0 And rstLohnarten.Fields("BS").Value <> 0 Then
                                                        intCount = 17039
                                                        ' With an empty details table the first row gets
                                                        ' position 1 without deletion or search.
                                                        If rstVO_AbrDetails.RecordCount = 0 Then
                                                            intCount = 17040
                                                            intPos = 1
                                                            rstVO_AbrDetails.AddNew()
                                                            rstVO_AbrDetails.Fields("Position").Value = intPos
                                                            rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                                            rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                                        Else
                                                            intCount = 17041
                                                            ' Before booking, unlocked and non-carried rows of
                                                            ' this header with the same Kurzel are deleted, so
                                                            ' the new value replaces them. Rows with Sperren or
                                                            ' Vortrag survive.
                                                            Do ' loop: update all rst_details of one rst_abrdet
                                                                rstVO_AbrDetails.FindFirst("[Lfd-Nr Abrechnung]=" & lngVO_AbrLfdNr & " AND [Lohnart]='" & Replace(rstLohnarten.Fields("Kurzel").Value & "", "'", "''") & "' AND [Sperren]=0 AND [Vortrag]=0")
                                                                If rstVO_AbrDetails.NoMatch Then Exit Do
                                                                rstVO_AbrDetails.Delete()
                                                                rstVO_AbrDetails.MoveNext()
                                                            Loop Until rstVO_AbrDetails.EOF = True
                                                            intCount = 17042
                                                            ' A surviving row with this Kurzel is edited in
                                                            ' place; otherwise a new position is appended after
                                                            ' the highest one.
                                                            rstVO_AbrDetails.FindFirst("[Lfd-Nr Abrechnung] = " & lngVO_AbrLfdNr & " AND [Lohnart] = '" & Replace(rstLohnarten.Fields("Kurzel").Value & "", "'", "''") & "'")
                                                            If rstVO_AbrDetails.NoMatch Then
                                                                intCount = 17043
                                                                ' The next position is MAX + 1 for the header, built
                                                                ' here as SQL text.
                                                                strSQL = "SELECT MAX([position]) FROM VO_AbrDetails WHERE [Lfd-Nr Abrechnung]=" & lngVO_AbrLfdNr & ";"
                                                                rstQuery2 = dbDAO.OpenRecordset(strSQL, dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
                                                                varStr = rstQuery2.Fields(0).Value
                                                                rstQuery2.Close()
                                                                If IsDBNull(varStr) Then
                                                                    intPos = 1
                                                                Else
                                                                    intPos = CShort(varStr) + 1
                                                                End If
                                                                rstVO_AbrDetails.AddNew()
                                                                rstVO_AbrDetails.Fields("Position").Value = intPos
                                                                rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                                                rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                                            Else
                                                                intCount = 17044
                                                                rstVO_AbrDetails.Edit()
                                                            End If
                                                            intCount = 17045
                                                        End If
                                                        intCount = 17046
                                                        rstVO_AbrDetails.Fields("Bezeichnung").Value = rstLohnarten.Fields("LABez").Value
                                                        ' BETRAG is base × TransA / 100 + TransB, and BS
                                                        ' picks the base. Cases come in pairs that differ
                                                        ' only in Druckposition, 0 or 1, e.g. 6 and 7 or 9
                                                        ' and 10. Example: BS 1 with MAleist01 15.00, TransA
                                                        ' 125 and TransB 0 gives 18.75, while Anzahl is the
                                                        ' column value rounded to two decimals.
                                                        Select Case rstLohnarten.Fields("BS").Value
                                                            Case 1 ' = Multiplikation Anzahl=0
                                                                intCount = 17047
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                ' MAleist01 from tblLohn is the base for cases 1 and
                                                                ' 5, MAleist16 for cases 6 and 7.
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstLohn.Fields("MAleist01").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                ' Unproduktive Zeiten bebuchen Start
                                                                blnUPStunden = False
                                                            Case 5 ' = Multiplikation
                                                                intCount = 17048
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstLohn.Fields("MAleist01").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                                blnUPStunden = False
                                                            Case 6 ' = Multiplikation im EDV-Buch 0
                                                                intCount = 17049
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstLohn.Fields("MAleist16").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                blnUPStunden = False
                                                            Case 7 ' = Multiplikation im EDV-Buch 1
                                                                intCount = 17050
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstLohn.Fields("MAleist16").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                                blnUPStunden = False
                                                            Case 2 ' = Manuell via fester Betrag Anzahl=0
                                                                intCount = 17051
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = 1
                                                                ' Cases 2 and 3 store Anzahl 1 and use the column
                                                                ' value as base, e.g. 200 with TransA 100 and TransB
                                                                ' 0 gives 200.00. Case 3 does not clear
                                                                ' blnUPStunden.
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields(varKeyValue).Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                blnUPStunden = False
                                                            Case 3 ' = Manuell via fester Betrag Anzahl=1
                                                                intCount = 17052
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = 1
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields(varKeyValue).Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                            Case 0, 4 ' = [Vorlage] checken
                                                                intCount = 17053
                                                                ' Here the formula result goes to Anzahl and BETRAG
                                                                ' is 0, e.g. a column value of 8 with TransA 50 and
                                                                ' TransB 0 gives Anzahl 4. This case does not clear
                                                                ' blnUPStunden.
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CDec(rstAbrechnungsdaten.Fields(varKeyValue).Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = 0
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                            Case 8 ' = XML-Datum
                                                                intCount = 17054
                                                                ' With zero productive hours CancelUpdate discards
                                                                ' the pending row, so EditMode is cleared and the
                                                                ' block below saves nothing; otherwise ProdStunden
                                                                ' becomes Anzahl.
                                                                If rstAbrechnungsdaten.Fields("ProdStunden").Value = 0 Then
                                                                    rstVO_AbrDetails.CancelUpdate()
                                                                Else
                                                                    rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields("ProdStunden").Value * 100) / 100
                                                                    rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields(varKeyValue).Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                    rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                    blnUPStunden = False
                                                                End If
                                                            Case 13 ' =  Zeit aus Tabelle lesen
                                                                intCount = 17055
                                                                ' Same rule with UnprodStunden.
                                                                If rstAbrechnungsdaten.Fields("UnprodStunden").Value = 0 Then
                                                                    rstVO_AbrDetails.CancelUpdate()
                                                                Else
                                                                    rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields("UnprodStunden").Value * 100) / 100
                                                                    rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields(varKeyValue).Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                    rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                    blnUPStunden = False
                                                                End If
                                                            Case 9 ' = Zuschlagslohn; Anzahl=0
                                                                intCount = 17056
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                ' Cases 9 and 10 use the caller's Zuschlagslohn
                                                                ' column as base, 11 and 12 PGLohn, 18 and 19 azs31.
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields("Zuschlagslohn").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                blnUPStunden = False
                                                            Case 10 ' = Zuschlagslohn; Anzahl=1
                                                                intCount = 17057
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields("Zuschlagslohn").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                                blnUPStunden = False
                                                            Case 18 ' = Werte Employer-Information
                                                                intCount = 17058
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields("azs31").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                blnUPStunden = False
                                                            Case 19 ' = Werte Employer-Information
                                                                intCount = 17059
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields("azs31").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                                blnUPStunden = False
                                                            Case 11 ' = PGLohn; Anzahl=0
                                                                intCount = 17060
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields("PGLohn").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                blnUPStunden = False
                                                            Case 12 ' = PGLohn; Anzahl=1
                                                                intCount = 17061
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(rstAbrechnungsdaten.Fields("PGLohn").Value * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                                blnUPStunden = False
                                                            Case 14 ' = Zeile + T1; Anzahl=0
                                                                intCount = 17062
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                ' Cases 14 and 15 add MAleist11 to MAleist01 before
                                                                ' the formula; 16 and 17 add MAleist12 to MAleist16.
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec((rstLohn.Fields("MAleist01").Value + rstLohn.Fields("MAleist11").Value) * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                blnUPStunden = False
                                                            Case 15 ' = Zeile + T1; Anzahl=1
                                                                intCount = 17063
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec((rstLohn.Fields("MAleist01").Value + rstLohn.Fields("MAleist11").Value) * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                                blnUPStunden = False
                                                            Case 16 ' = Zeile + T2; Anzahl=0
                                                                intCount = 17064
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec((rstLohn.Fields("MAleist16").Value + rstLohn.Fields("MAleist12").Value) * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                                blnUPStunden = False
                                                            Case 17 ' = Zeile + T2; Anzahl=1
                                                                intCount = 17065
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = CInt(rstAbrechnungsdaten.Fields(varKeyValue).Value * 100) / 100
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec((rstLohn.Fields("MAleist16").Value + rstLohn.Fields("MAleist12").Value) * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                                blnUPStunden = False
                                                            Case Else
                                                                intCount = 17066
                                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Für die Lohnart " & rstLohnarten.Fields("Kurzel").Value & " ist kein Buchungsschlüssel angegeben." & vbCr & vbLf
                                                        End Select
                                                        intCount = 17067
                                                        ' EditMode is non-zero after AddNew or Edit and zero
                                                        ' after CancelUpdate, so only pending rows get Jahr,
                                                        ' Monat, the cleared flags and the Update.
                                                        If rstVO_AbrDetails.EditMode Then
                                                            ' Jahr/Monat
                                                            rstVO_AbrDetails.Fields("Jahr").Value = lngJahr
                                                            rstVO_AbrDetails.Fields("Monat").Value = intMonat
                                                            rstVO_AbrDetails.Fields("Sperren").Value = False
                                                            rstVO_AbrDetails.Fields("Vortrag").Value = False
                                                            rstVO_AbrDetails.Fields("LA_Auto").Value = False
                                                            rstVO_AbrDetails.Update()
                                                        End If
                                                        intCount = 17068
                                                        ' MoveLast restores a current record before the next
                                                        ' lookup.
                                                        rstVO_AbrDetails.MoveLast()
                                                    End If
                                                End If
                                            Else
                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Für die Lohnart " & rstLohnarten.Fields("Kurzel").Value & " ist kein Multiplikator angegeben." & vbCr & vbLf
                                            End If
                                        End If
                                        intCount = 17069
                                        rstLohnarten.MoveNext()
                                    Loop
                                    intCount = 17070
                                End If
                            End If
                            ' now check and enter Überstunden
                            strSQL = "SELECT Lohnstufe, SUM(Stunden) AS GesStunden, Basislohn" & " FROM tblLohnZeiten" & " WHERE (persnr=" & lngPersNr & ")" & " AND (Fil=" & lngFil & ")" & " AND (Algorithmus='" & varKeyValue & "')" & " GROUP BY Lohnstufe, Basislohn;"
                            ' open recordset
                            intCount = 17071
                            ' tblLohnZeiten is summed per Lohnstufe and Basislohn for this
                            ' employee, Fil and column name; each group with a numeric sum becomes
                            ' a new detail row.
                            rstQuery.Open(strSQL, mdb.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                            ' read result to rstVO_AbrDetails
                            intCount = 17072
                            If Not rstQuery.EOF Then
                                ' create record for every DS
                                Do 'loop all DS
                                    ' Groups whose hour sum is not numeric, such as a Null sum,
                                    ' are skipped.
                                    If IsNumeric(rstQuery.Fields(1).Value) Then
                                        intCount = 17073
                                        If IsNumeric(rstQuery.Fields(0).Value) Then
                                            lngLohnstufe = rstQuery.Fields(0).Value
                                        Else
                                            lngLohnstufe = 0
                                        End If
                                        strALWert = strBeschaeftigt & "/" & varKeyValue & "S0"
                                        rstLohnarten.Filter = "Algorithmus='" & strALWert & "'"
                                        intCount = 17074
                                        If rstLohnarten.EOF Then
                                            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strALWert & " ist in Opti.PM nicht definiert!" & vbCr & vbLf
                                        Else
                                            Do While Not rstLohnarten.EOF '                          <tblLohnarten.algorithmus> in tblLohnart
                                                ' Unlike the main booking, an empty Kurzel here only
                                                ' adds a message; the row is still handled by the
                                                ' TransA test that follows.
                                                If VB6.Format(rstLohnarten.Fields("Kurzel").Value) = "" Then
                                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Fehler bei der Übergabe der Lohndaten. Die Lohnart " & strALWert & " ist in Opti.PM nicht definiert." & vbCr & vbLf
                                                End If
                                                If IsNumeric(rstLohnarten.Fields("TransA").Value) Then
                                                    intCount = 17075
                                                    ' Only TransA must be non-zero here; BS plays no
                                                    ' part, and each group appends a new position
                                                    ' instead of replacing an existing row.
                                                    If rstLohnarten.Fields("TransA").Value <> 0 Then
                                                        intCount = 17076
                                                        If rstVO_AbrDetails.RecordCount = 0 Then
                                                            intCount = 17077
                                                            intPos = 1
                                                            rstVO_AbrDetails.AddNew()
                                                            rstVO_AbrDetails.Fields("Position").Value = intPos
                                                            rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                                            rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                                            intCount = 17078
                                                        Else
                                                            intCount = 17079
                                                            'letzte Position für Abrechnung ermitteln
                                                            strSQL = "SELECT MAX([position]) FROM VO_AbrDetails WHERE [Lfd-Nr Abrechnung]=" & lngVO_AbrLfdNr & ";"
                                                            rstQuery2 = dbDAO.OpenRecordset(strSQL, dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
                                                            varStr = rstQuery2.Fields(0).Value
                                                            rstQuery2.Close()
                                                            If IsDBNull(varStr) Then
                                                                intPos = 1
                                                            Else
                                                                intPos = CShort(varStr) + 1
                                                            End If
                                                            rstVO_AbrDetails.AddNew()
                                                            rstVO_AbrDetails.Fields("Position").Value = intPos
                                                            rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                                            rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                                            intCount = 17080
                                                        End If
                                                        intCount = 17081
                                                        rstVO_AbrDetails.Fields("Bezeichnung").Value = rstLohnarten.Fields("LABez").Value
                                                        intCount = 17082
                                                        ' Anzahl is the hour sum rounded to two decimals;
                                                        ' BETRAG is the group's Basislohn as it stands,
                                                        ' without the TransA/TransB formula.
                                                        rstVO_AbrDetails.Fields("Anzahl").Value = CInt(NZ(rstQuery.Fields(1).Value, 0) * 100) / 100
                                                        rstVO_AbrDetails.Fields("BETRAG").Value = CDec(NZ(rstQuery.Fields(2).Value, 0))
                                                        rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                        blnUPStunden = False
                                                        intCount = 17083
                                                        If rstVO_AbrDetails.EditMode Then
                                                            ' Jahr/Monat
                                                            rstVO_AbrDetails.Fields("Jahr").Value = lngJahr
                                                            rstVO_AbrDetails.Fields("Monat").Value = intMonat
                                                            rstVO_AbrDetails.Fields("Sperren").Value = False
                                                            rstVO_AbrDetails.Fields("Vortrag").Value = False
                                                            rstVO_AbrDetails.Fields("LA_Auto").Value = False
                                                            intCount = 17084
                                                            rstVO_AbrDetails.Update()
                                                        End If
                                                        intCount = 17085
                                                        rstVO_AbrDetails.MoveLast()
                                                    End If
                                                Else
                                                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Für die Lohnart " & rstLohnarten.Fields("Kurzel").Value & " ist kein Multiplikator angegeben." & vbCr & vbLf
                                                End If
                                                intCount = 17086
                                                rstLohnarten.MoveNext()
                                            Loop
                                        End If
                                    End If
                                    rstQuery.MoveNext()
                                Loop Until rstQuery.EOF
                            End If
                            intCount = 17087
                            ' Closing here lets the next column reopen rstQuery.
                            rstQuery.Close()
                        Next varKeyValue
                        intCount = 17088
                        ' VO_Pers is opened and closed once per employee.
                        rstVO_Pers = dbDAO.OpenRecordset("VO_Pers", dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
                        intCount = 17089
                        ' The search uses Personal-Nr, Jahr and Monat, the key of the staff
                        ' export, so the print flag is set on the exported month's row.
                        rstVO_Pers.FindFirst("[Personal-Nr]=" & lngPersNr & " AND [Jahr]=" & lngJahr & " AND [Monat]=" & intMonat)
                        intCount = 17090
                        ' blnUPStunden still True means no booking case cleared it: the print flag
                        ' is cleared and a placeholder row is written. Otherwise the print flag is
                        ' set.
                        If blnUPStunden Then
                            If Not rstVO_Pers.NoMatch Then
                                rstVO_Pers.Edit()
                                rstVO_Pers.Fields("Abrechnung drucken").Value = False
                                rstVO_Pers.Update()
                            End If
                            intCount = 17091
                            ' alle anderen LAs entfallen
                            strALWert = strBeschaeftigt & "/" & "AStundenS0"
                            rstLohnarten.Filter = "Algorithmus='" & strALWert & "'"
                            If rstLohnarten.EOF Then
                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strALWert & " ist in Opti.PM nicht definiert!" & vbCr & vbLf
                            Else
                                ' With an empty details table the placeholder becomes position 1.
                                If rstVO_AbrDetails.RecordCount = 0 Then
                                    intCount = 17092
                                    intPos = 1
                                    rstVO_AbrDetails.AddNew()
                                    rstVO_AbrDetails.Fields("Position").Value = intPos
                                    rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                    rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                Else
                                    intCount = 17093
                                    rstVO_AbrDetails.FindFirst("[Lfd-Nr Abrechnung] = " & lngVO_AbrLfdNr & " AND [Lohnart] = '" & Replace(rstLohnarten.Fields("Kurzel").Value & "", "'", "''") & "'")
                                    If rstVO_AbrDetails.NoMatch Then
                                        intCount = 17094
                                        strSQL = "SELECT MAX([position]) FROM VO_AbrDetails WHERE [Lfd-Nr Abrechnung]=" & lngVO_AbrLfdNr & ";"
                                        rstQuery2 = dbDAO.OpenRecordset(strSQL, dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
                                        varStr = rstQuery2.Fields(0).Value
                                        rstQuery2.Close()
                                        If IsDBNull(varStr) Then
                                            intPos = 1
                                        Else
                                            intPos = CShort(varStr) + 1
                                        End If
                                        rstVO_AbrDetails.AddNew()
                                        rstVO_AbrDetails.Fields("Position").Value = intPos
                                        rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                        rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                    Else
                                        intCount = 17095
                                        rstVO_AbrDetails.Edit()
                                    End If
                                    intCount = 17096
                                End If
                                intCount = 17097
                                ' New or edited, the placeholder is written as 1 × 0.01 with the
                                ' text Leerposition.
                                rstVO_AbrDetails.Fields("Jahr").Value = lngJahr
                                rstVO_AbrDetails.Fields("Monat").Value = intMonat
                                rstVO_AbrDetails.Fields("Bezeichnung").Value = "Leerposition"
                                rstVO_AbrDetails.Fields("Anzahl").Value = 1
                                rstVO_AbrDetails.Fields("BETRAG").Value = 0.01
                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                rstVO_AbrDetails.Fields("Sperren").Value = False
                                rstVO_AbrDetails.Fields("Vortrag").Value = False
                                rstVO_AbrDetails.Fields("LA_Auto").Value = False
                                rstVO_AbrDetails.Update()
                                intCount = 17098
                                rstVO_AbrDetails.MoveLast()
                            End If
                            intCount = 17099
                        Else
                            intCount = 17100
                            ' Without a VO_Pers row for the month the print flag cannot be set,
                            ' and nothing is reported.
                            If Not rstVO_Pers.NoMatch Then
                                intCount = 17101
                                rstVO_Pers.Edit()
                                rstVO_Pers.Fields("Abrechnung drucken").Value = True
                                rstVO_Pers.Update()
                            End If
                        End If
                        intCount = 17102
                        rstVO_Pers.Close()

                        intCount = 17103
                        ' Employee VWL contracts are filtered by the row's Fil, not StammFil, and
                        ' every matching contract row is looked at.
                        rstVWL.Filter = "Fil=" & lngFil & " AND persnr=" & lngPersNr
                        intCount = 17104
                        If Not rstVWL.EOF Then
                            Do 'loop all DS
                                ' A non-numeric vwl_betr skips the contract.
                                If IsNumeric(rstVWL.Fields("vwl_betr").Value) Then
                                    sngVWLBetrag = CSng(rstVWL.Fields("vwl_betr").Value)
                                    intCount = 17105
                                    ' A non-zero amount is active for the month unless vwl_von
                                    ' lies after fktMonatEnd or vwl_bis before fktMonatBeg; a
                                    ' missing date leaves that side open.
                                    If sngVWLBetrag <> 0 Then
                                        ' VWL aktiv
                                        blnUPStunden = True
                                        If IsDate(rstVWL.Fields("vwl_von").Value) Then
                                            If rstVWL.Fields("vwl_von").Value > LohnExHelpers.fktMonatEnd(lngJahr, intMonat) Then blnUPStunden = False
                                        End If
                                        If IsDate(rstVWL.Fields("vwl_bis").Value) Then
                                            If rstVWL.Fields("vwl_bis").Value < LohnExHelpers.fktMonatBeg(lngJahr, intMonat) Then blnUPStunden = False
                                        End If
                                        intCount = 17106
                                        If blnUPStunden Then
                                            ' varKeyValue is reused as the column part of the key,
                                            ' since the strLeistung loop has ended.
                                            varKeyValue = "VWL"
                                            strALWert = strBeschaeftigt & "/" & varKeyValue & "S0"
                                            rstLohnarten.Filter = "Algorithmus='" & strALWert & "'"
                                            If rstLohnarten.EOF Then
                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strALWert & " ist in Opti.PM nicht definiert!" & vbCr & vbLf
                                            Else
                                                intCount = 17107
                                                Do While Not rstLohnarten.EOF
                                                    If VB6.Format(rstLohnarten.Fields("Kurzel").Value) = "" Then
                                                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Fehler bei der Übergabe der Lohndaten. Die Lohnart " & strALWert & " ist für das Lohnprogramm nicht definiert." & vbCr & vbLf
                                                    Else
                                                        ' LABez plus the contract number, at most 100
                                                        ' characters, is both the item text and part of the
                                                        ' search key, so each contract keeps its own row and
                                                        ' a rerun edits it instead of adding another.
                                                        strVWL = Left(rstLohnarten.Fields("LABez").Value.ToString & " " & rstVWL.Fields("vwl_vertr").Value.ToString, 100)
                                                        If rstVO_AbrDetails.RecordCount = 0 Then
                                                            intCount = 17108
                                                            intPos = 1
                                                            rstVO_AbrDetails.AddNew()
                                                            rstVO_AbrDetails.Fields("Position").Value = intPos
                                                            rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                                            rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                                        Else
                                                            intCount = 17109
                                                            rstVO_AbrDetails.FindFirst("[Lfd-Nr Abrechnung]=" & lngVO_AbrLfdNr & " AND [Lohnart]='" & Replace(rstLohnarten.Fields("Kurzel").Value & "", "'", "''") & "' AND [Bezeichnung]='" & Replace(strVWL, "'", "''") & "'")
                                                            If rstVO_AbrDetails.NoMatch Then
                                                                intCount = 17110
                                                                strSQL = "SELECT MAX([position]) FROM VO_AbrDetails WHERE [Lfd-Nr Abrechnung]=" & lngVO_AbrLfdNr & ";"
                                                                rstQuery2 = dbDAO.OpenRecordset(strSQL, dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
                                                                varStr = rstQuery2.Fields(0).Value
                                                                rstQuery2.Close()
                                                                If IsDBNull(varStr) Then
                                                                    intPos = 1
                                                                Else
                                                                    intPos = CShort(varStr) + 1
                                                                End If
                                                                rstVO_AbrDetails.AddNew()
                                                                rstVO_AbrDetails.Fields("Position").Value = intPos
                                                                rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                                                rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                                                rstVO_AbrDetails.Fields("Bezeichnung").Value = strVWL
                                                            Else
                                                                intCount = 17111
                                                                rstVO_AbrDetails.Edit()
                                                            End If
                                                        End If
                                                        intCount = 17112
                                                        ' Only BS 2 and 3 are valid here: Anzahl 1 and
                                                        ' BETRAG = amount × TransA / 100 + TransB, e.g. 40
                                                        ' with TransA 100 and TransB 0 gives 40; the two
                                                        ' differ only in Druckposition.
                                                        Select Case rstLohnarten.Fields("BS").Value
                                                            Case 2 ' = Manuell via fester Betrag
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = 1
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(sngVWLBetrag * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                            Case 3 ' = Manuell via fester Betrag
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = 1
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(sngVWLBetrag * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                            Case Else
                                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Für die Lohnart " & strALWert & " ist nicht der richtige Buchungsschlüssel (2 oder 3) angegeben." & vbCr & vbLf
                                                        End Select
                                                        intCount = 17113
                                                        ' Jahr/Monat
                                                        rstVO_AbrDetails.Fields("Jahr").Value = lngJahr
                                                        rstVO_AbrDetails.Fields("Monat").Value = intMonat
                                                        rstVO_AbrDetails.Fields("Sperren").Value = False
                                                        rstVO_AbrDetails.Fields("Vortrag").Value = False
                                                        rstVO_AbrDetails.Fields("LA_Auto").Value = False
                                                        rstVO_AbrDetails.Update()
                                                        intCount = 17114
                                                        rstVO_AbrDetails.MoveLast()
                                                    End If
                                                    rstLohnarten.MoveNext()
                                                Loop
                                            End If
                                        End If
                                    End If
                                End If
                                intCount = 17115
                                rstVWL.MoveNext()
                            Loop Until rstVWL.EOF = True
                        End If
                        intCount = 17116
                        ' Employer amounts are read from the first tblVWL row of the employee
                        ' only; the loop below walks the two column pairs of that row, not further
                        ' rows.
                        rstVWL.Filter = "persnr=" & lngPersNr & " AND Fil=" & lngFil
                        If Not rstVWL.EOF Then
                            For intVWLAG = 0 To 1
                                ' intVWLAG 0 reads vwl_AG and vwl_ab, 1 reads vwl_AG2 and vwl_ab2.
                                varKeyValue = "vwl_AG" & IIf(intVWLAG = 0, "", "2")
                                strVWLAb = "vwl_ab" & IIf(intVWLAG = 0, "", "2")
                                ' A non-numeric or zero employer amount writes nothing for that
                                ' pair.
                                If IsNumeric(rstVWL.Fields(varKeyValue).Value) Then
                                    sngVWLBetrag = CSng(rstVWL.Fields(varKeyValue).Value)
                                    intCount = 17117
                                    If sngVWLBetrag <> 0 Then
                                        ' VWL aktiv
                                        blnUPStunden = True
                                        ' Only the start date is checked here; a start after the
                                        ' month end skips the item.
                                        If IsDate(rstVWL.Fields(strVWLAb).Value) Then
                                            If rstVWL.Fields(strVWLAb).Value > LohnExHelpers.fktMonatEnd(lngJahr, intMonat) Then blnUPStunden = False
                                        End If
                                        If blnUPStunden Then
                                            varKeyValue = "VWLAG"
                                            strALWert = strBeschaeftigt & "/" & varKeyValue & "S0"
                                            rstLohnarten.Filter = "Algorithmus='" & strALWert & "'"
                                            If rstLohnarten.EOF Then
                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Lohnart " & strALWert & " ist in Opti.PM nicht definiert!" & vbCr & vbLf
                                            Else
                                                intCount = 17118
                                                Do While Not rstLohnarten.EOF
                                                    If rstLohnarten.Fields("Kurzel").Value & "" = "" Then
                                                        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Fehler bei der Übergabe der Lohndaten. Die Lohnart " & strALWert & " ist für das Lohnprogramm nicht definiert." & vbCr & vbLf
                                                    Else
                                                        ' The item text is LABez followed by 1 or 2, so the
                                                        ' two employer amounts are kept apart in the search
                                                        ' below.
                                                        strVWL = Left(rstLohnarten.Fields("LABez").Value.ToString & " " & VB6.Format(intVWLAG + 1), 100)
                                                        If rstVO_AbrDetails.RecordCount = 0 Then
                                                            intCount = 17119
                                                            intPos = 1
                                                            rstVO_AbrDetails.AddNew()
                                                            rstVO_AbrDetails.Fields("Position").Value = intPos
                                                            rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                                            rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                                        Else
                                                            intCount = 17120
                                                            ' The search by header, Kurzel and text lets a rerun
                                                            ' edit the earlier employer item.
                                                            rstVO_AbrDetails.FindFirst("[Lfd-Nr Abrechnung]=" & lngVO_AbrLfdNr & " AND [Lohnart]='" & Replace(rstLohnarten.Fields("Kurzel").Value & "", "'", "''") & "' AND [Bezeichnung]='" & Replace(strVWL, "'", "''") & "'")
                                                            If rstVO_AbrDetails.NoMatch Then
                                                                intCount = 17121
                                                                strSQL = "SELECT MAX([position]) FROM VO_AbrDetails WHERE [Lfd-Nr Abrechnung]=" & lngVO_AbrLfdNr & ";"
                                                                rstQuery2 = dbDAO.OpenRecordset(strSQL, dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbSeeChanges, dao.LockTypeEnum.dbOptimistic)
                                                                varStr = rstQuery2.Fields(0).Value
                                                                rstQuery2.Close()
                                                                If IsDBNull(varStr) Then
                                                                    intPos = 1
                                                                Else
                                                                    intPos = CShort(varStr) + 1
                                                                End If
                                                                rstVO_AbrDetails.AddNew()
                                                                rstVO_AbrDetails.Fields("Position").Value = intPos
                                                                rstVO_AbrDetails.Fields("Lfd-Nr Abrechnung").Value = lngVO_AbrLfdNr
                                                                rstVO_AbrDetails.Fields("Lohnart").Value = rstLohnarten.Fields("Kurzel").Value
                                                                rstVO_AbrDetails.Fields("Bezeichnung").Value = strVWL
                                                            Else
                                                                intCount = 17122
                                                                rstVO_AbrDetails.Edit()
                                                            End If
                                                            intCount = 17123
                                                        End If
                                                        intCount = 17124
                                                        Select Case rstLohnarten.Fields("BS").Value
                                                            Case 2 ' = Manuell via fester Betrag
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = 1
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(sngVWLBetrag * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                            Case 3 ' = Manuell via fester Betrag
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = 1
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = CDec(sngVWLBetrag * rstLohnarten.Fields("TransA").Value / 100 + rstLohnarten.Fields("TransB").Value)
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 1
                                                            Case Else
                                                                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "FEHLER: Für die Lohnart " & strALWert & " ist nicht der richtige Buchungsschlüssel (2 oder 3) angegeben." & vbCr & vbLf
                                                                ' For any other BS the item is still saved, with
                                                                ' Anzahl 0 and BETRAG 1, after the message.
                                                                rstVO_AbrDetails.Fields("Anzahl").Value = 0
                                                                rstVO_AbrDetails.Fields("BETRAG").Value = 1
                                                                rstVO_AbrDetails.Fields("Druckposition").Value = 0
                                                        End Select
                                                        intCount = 17125
                                                        ' Jahr/Monat
                                                        rstVO_AbrDetails.Fields("Jahr").Value = lngJahr
                                                        rstVO_AbrDetails.Fields("Monat").Value = intMonat
                                                        rstVO_AbrDetails.Fields("Sperren").Value = False
                                                        rstVO_AbrDetails.Fields("Vortrag").Value = False
                                                        rstVO_AbrDetails.Fields("LA_Auto").Value = False
                                                        rstVO_AbrDetails.Update()
                                                        intCount = 17126
                                                        rstVO_AbrDetails.MoveLast()
                                                    End If
                                                    rstLohnarten.MoveNext()
                                                Loop
                                            End If
                                        End If
                                    End If
                                End If
                            Next intVWLAG
                        End If
                    End If
                End If 'rstLohn.EOF
                ' lngI counts every result row, including those without tblLohn data or skipped by
                ' the overwrite question.
                lngI = lngI + 1
                ' Math.Min keeps Value within Maximum, so more rows than StammCount cannot throw
                ' here.
                frmLohnEx1.ProgressBar1.Value = Math.Min(lngI, frmLohnEx1.ProgressBar1.Maximum)
                intCount = 17127
                rstAbrechnungsdaten.MoveNext()
            Loop
            ' The caller's rstAbrechnungsdaten is not closed here.
            rstVO_Abr.Close()
            rstVO_AbrDetails.Close()
            rstVO_PersZeiten.Close()
            rstVWL.Close()
            rstPers.Close()
            rstLohn.Close()
            rstLohnarten.Close()
            intCount = 17128
        End If
        intCount = 17129
        ' Runs whether or not the connect above succeeded, using the Fil of the last
        ' processed row.
        varStr = fktVoksConnect(lngFil, False, 0)
        frmLohnEx1.ProgressBar1.Visible = False
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & lngI & " Datensätze erfolgreich exportiert."
        System.Windows.Forms.Application.DoEvents()

        ' 0 is returned after a full pass and also when fktVoksConnect did not return True.
        fktAbrBSyncVoks = 0
        Exit Function

' The Lfd Nr check jumps here with no runtime error, so Err.Description is empty and only the
' message in ctlMsg and the step number explain the stop.
ErrorProc:
        ' ErrorProc does not resume. It returns the step number, so a caller can tell an error
        ' from success by the result.
        varStr = MsgBox(strFrmCaption & vbCr & Err.Description & vbCr & "Fehler-ID=" & intCount, MsgBoxStyle.Exclamation, strVersion)
        fktAbrBSyncVoks = intCount
    End Function
End Module
