Imports System.Windows.Forms

''' <summary>"Exportieren" for Datev L&amp;G, Datev LODAS, Sage KHK CL and SBS.</summary>
Public Class ExportTests

    ' Two employees of branch 1 as the staff import leaves them; Huber is a new hire (GedrucktAV 1),
    ' Maier left the religion fields blank.
    Friend Shared ReadOnly Staff As String() = {
        "INSERT INTO tblPTemp (persnr, Fil, name, vorname, geb, ein, aus, geschl, ttg, tber, kz, konfess, konfesse, sv, adresse, plz, ort, Land1, blz, kto, IBAN, fa_nr, rv_nr, SteuerID, kinder, famstand, ausz, stklasse, kk, wostd, KSt, Gleitzone, B1, B2, PLohn, GLohn, TarZulage, TarZulageUP, GedrucktAV, fb_monat, Elternsch) " &
        "VALUES (101, 1, 'Huber', 'Anna', '1980-05-17 00:00:00', '2015-04-01 00:00:00', NULL, 'W', 'L', 'k', '713', 'A', 'B', '1111', 'Musterweg 12', '80331', 'München', 'D', 10010010, '123456', 'DE02100100100006820101', '9143', '65170839J003', '12345678901', 0.5, 1, 2, 3, 'AOK', 38.5, 10, 0, '1', '2', 15.5, 12, 1.25, 0.5, 1, 100, 1)",
        "INSERT INTO tblPTemp (persnr, Fil, name, vorname, geb, ein, aus, geschl, ttg, tber, kz, konfess, konfesse, sv, adresse, plz, ort, Land1, blz, kto, IBAN, fa_nr, rv_nr, SteuerID, kinder, famstand, ausz, stklasse, kk, wostd, KSt, Gleitzone, B1, B2, PLohn, GLohn, TarZulage, TarZulageUP, GedrucktAV, fb_monat, Elternsch) " &
        "VALUES (102, 1, 'Maier', 'Ben', '1975-11-02 00:00:00', '2018-09-15 00:00:00', '2024-06-30 00:00:00', 'M', 'G', 'g', '521', NULL, NULL, '1111', 'Am Hang 3a', '1010', 'Wien', 'A', 20050550, '987654', '', '2741', '', '', 0, 0, 0, 1, 'TK', 40, 20, 1, '1', '1', 0, 2500, 0, 0, 0, 0, 0)",
        "INSERT INTO tblPAustritt (persnr, Fil, DatumAbmahnung, VertrwirdVerh) VALUES (101, 1, NULL, NULL)",
        "INSERT INTO tblPAustritt (persnr, Fil, DatumAbmahnung, VertrwirdVerh) VALUES (102, 1, '2024-05-02 00:00:00', 'Befristung endet')",
        "INSERT INTO tblLohn (persnr, Fil, MAleist01, MAleist04, MAleist08, MAleist09) VALUES (101, 1, 15.5, 120, 1, 2)",
        "INSERT INTO tblVWL (persnr, Fil, LfdNr, vwl_vertr, vwl_empf, vwl_blz, vwl_kto, vwl_betr, vwl_AG, vwl_von) VALUES (101, 1, 1, 'BS-4711', 'Bausparkasse', 37040044, '555', 40, 26.59, '2023-01-01 00:00:00')",
        "INSERT INTO tblLohnarten (LAMand, Algorithmus, Kurzel, LABez) VALUES ('200', 'L/VWL', 'VWL', 'VWL Nettoabzug')",
        "INSERT INTO tblLohnarten (LAMand, Algorithmus, Kurzel, LABez) VALUES ('201', 'L/VWLAG', 'VWLAG', 'VWL AG-Anteil')"}

    ' Maier once more as 103, with no row in tblPAustritt.
    Private Shared ReadOnly WithoutExitRecord As String = Staff(1).Replace("(102, 1,", "(103, 1,")

    ''' <summary>Runs "Exportieren" with the format and March 2024; returns the written lines (Nothing without file) and the boxes shown.</summary>
    ''' <remarks>The files are read as Windows-1252, so "München" matches only where "ü" is the one byte FC.</remarks>
    Friend Shared Function Export(ByVal format As String, ByRef shown As List(Of String), Optional ByRef log As String = Nothing, Optional ByVal pick As Boolean = True) As String()
        ' The export always goes to one fixed temporary path, so each run reuses the same file
        ' name.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "export.txt")
        Dim msg As String = Nothing
        ' Deleting the file first means a file left by an earlier test cannot satisfy the
        ' existence check at the end, so a Nothing result really means nothing was written.
        IO.File.Delete(file)
        ' A VB lambda cannot use a ByRef parameter, so the message box text is caught in the local
        ' msg and copied to log after the callback. Month 3 and year 2024 are the source of every
        ' "03/2024" and of "01.03.2024" in the expected lines. pick passes the target file, or
        ' Nothing when pick is False.
        shown = OnTab(1, Sub(form)
                             form.ctlOutputFormat.Text = format
                             form.ctlMonat.Text = "3"
                             form.ctlJahr.Text = "2024"
                             form.ctlOutput.PerformClick()
                             msg = form.ctlMsg.Text
                         End Sub, pick:=If(pick, file, Nothing))
        log = msg
        ' Reading with code page 1252 matches the single-byte encoding that PrintLine writes. A
        ' missing file returns Nothing, which the cancel, empty-staff and no-format tests check
        ' for.
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file, System.Text.Encoding.GetEncoding(1252)), Nothing)
    End Function

    <Fact>
    Public Sub DatevLuGWritesAClientAndARecordSetPerEmployee()
        Dim shown As List(Of String) = Nothing, log As String = Nothing
        ' Adding 103 gives three employees, one of them with no tblPAustritt row, so the log
        ' should count 3.
        NewDatabase(Staff.Concat({WithoutExitRecord}).ToArray())

        Dim lines As String() = Export("Datev L&G", shown, log)

        ' The header line for record type 10 may stand anywhere in the file, so only its presence
        ' is checked.
        Assert.Contains("10;Persönliche Daten;Familienname;Vorname;Geburtsdatum;Geschlecht;Strasse;Hausnummer;PLZ;Ort;Familienstand", lines)
        ' SkipWhile and Take(17) pin the exact order from "[Mandant]" on: the client line, then
        ' all of Huber's records, then the start of Maier's record. Only ST01 and ST02 get
        ' amounts, 15,50 and 120,00, which are tblLohn's MAleist01 and MAleist04. The 200 and 201
        ' on the VWL line are the LAMand values of the two tblLohnarten rows.
        Assert.Equal({"[Mandant]", "2;12345", "[Mitarbeiter]", "3;101;'Huber';'Anna';01.04.2015;04/2015",
                      "10;'Huber';'Anna';17.05.1980;'w';'Musterweg';'12';'80331';'München';'verheiratet'",
                      "11;03/2024;3;03/2024;'ev';0,5;'9143';'12345678901'",
                      "12;1;1;1;1;'AOK';'65170839J003';713;'0020';1",
                      "13;10010010;'123456';'DE02100100100006820101';'S'",
                      "14;01.04.2015;;03/2024;03/2024;'Stundenlohn';16,75;38,50;'N';5;1;'N';",
                      "70;'ST01';15,50;03/2024", "70;'ST02';120,00;03/2024", "70;'ST03';0,00;03/2024", "70;'ST04';0,00;03/2024", "70;'ST05';0,00;03/2024",
                      "80;03/2024;'BS-4711';'Bausparkasse';37040044;'555';40,00;200;M;0;J;26,59;201",
                      "[Mitarbeiter]", "4;102"}, lines.SkipWhile(Function(l) l <> "[Mandant]").Take(17))
        ' Maier's values come from his row as it stands: tax class 1, blank religion as empty
        ' fields, 0 children as 0,0, office 2741, and nothing after the last semicolon because
        ' SteuerID is empty.
        Assert.Contains("11;03/2024;1;;;0,0;'2741';", lines)
        ' The Maier line (102) has a tblPAustritt row with VertrwirdVerh set, so it ends in 'J'
        ' and that text.
        Assert.Contains("14;15.09.2018;30.06.2024;03/2024;03/2024;'Gehalt';0,00;40,00;'J';5;1;'J';'Befristung endet'", lines)
        ' The 103 line has no tblPAustritt row; it is still written, with 'N' and an empty last
        ' field.
        Assert.Contains("14;15.09.2018;30.06.2024;03/2024;03/2024;'Gehalt';0,00;40,00;'J';5;1;'N';", lines)
        ' 103 is the last employee written, which is why its OK line comes right before the count.
        Assert.EndsWith("Personalnummer: 103 (Bestand)...OK" & vbCrLf & "3 Datensätze erfolgreich exportiert.", log)
    End Sub

    <Fact>
    Public Sub DatevLodasWritesOneLinePerRecordAndEmployee()
        Dim shown As List(Of String) = Nothing, log As String = Nothing
        NewDatabase(Staff.Concat({WithoutExitRecord}).ToArray())

        Dim lines As String() = Export("Datev LODAS", shown, log)

        ' The fourth and fifth lines carry the adviser number and the client number.
        Assert.Equal({"BeraterNr=1234567", "MandantenNr=12345"}, lines.Skip(3).Take(2))
        Assert.Contains("StammdatenGueltigAb=01.03.2024", lines)
        Assert.Contains("4;u_lod_psd_ma_bank;pnr#psd;ma_bank_zahlungsart#psd;ma_bank_blz#psd;ma_bank_kto_nr#psd;ma_iban#psd;", lines)
        ' Within [Stammdaten], Huber's record types 1 to 5 come before Maier's. Each street is
        ' split at its last space, so "Am Hang 3a" becomes 'Am Hang';'3a'. Huber's postcode 80331
        ' (Land1 D) and Maier's 1010 (Land1 A) land in different columns, and only Maier carries a
        ' country.
        Assert.Equal({"[Stammdaten]",
                      "1;101;'Huber';'Anna';17.05.1980;1;1;'Musterweg';'12';80331;;'München';;01.04.2015;;",
                      "2;101;1;1;1;1;0020;100,00;12345678;713;'65170839J003';1;'AOK';",
                      "3;101;1;;3;0,5;9143;'12345678901';",
                      "4;101;1;10010010;'123456';'DE02100100100006820101';",
                      "5;101;;;38,50;0;2;0;;;;",
                      "1;102;'Maier';'Ben';02.11.1975;0;0;'Am Hang';'3a';;1010;'Wien';'A';15.09.2018;30.06.2024;",
                      "2;102;1;1;1;1;0021;100,00;12345678;521;;1;'TK';",
                      "3;102;3;;1;;2741;;"}, lines.SkipWhile(Function(l) l <> "[Stammdaten]").Take(9))
        ' Maier's empty IBAN leaves an empty field before the final semicolon.
        Assert.Contains("4;102;2;20050550;'987654';;", lines)
        ' 103 is exported even without an exit row, with 40 weekly hours and Gleitzone 1.
        Assert.Contains("5;103;;;40,00;1;2;0;;;;", lines)
        Assert.EndsWith("3 Datensätze erfolgreich exportiert.", log)
    End Sub

    <Fact>
    Public Sub SageKhkClWritesItsRecordTypesPerEmployee()
        Dim shown As List(Of String) = Nothing, log As String = Nothing
        NewDatabase(Staff)

        Dim lines As String() = Export("Sage KHK CL", shown, log)

        ' The whole file is compared, so the KHK CL output has no header lines. Fields are quoted,
        ' personnel numbers are padded to six digits, dates are written as ddMMyyyy and decimals
        ' use a point. Zero values appear without a leading zero, as ".0" and ".00".
        Assert.Equal({"""PERS"",""000101"",""Huber"",""Anna"",""17051980"",""VH"",""EV"",""RK"",""5.0"",""71312"",""S"",""1"",""01042015"","""",""0""",
                      """SV"",""000101"",""1"",""1"",""1"",""1"",""1"",""AOK"",""65170839J003""",
                      """BANK"",""000101"",""10010010"",""123456"",""38.5"",""100.00"",""""",
                      """PERS"",""000102"",""Maier"",""Ben"",""02111975"",""NV"","""","""","".0"",""52111"",""M"",""1"",""15092018"",""30062024"",""1""",
                      """SV"",""000102"",""1"",""1"",""1"",""1"",""0"",""TK"",""""",
                      """BANK"",""000102"",""20050550"",""987654"",""40.0"","".00"","""""}, lines)
        Assert.EndsWith("000102 OK" & vbCrLf & "2 Datensätze erfolgreich exportiert.", log)
    End Sub

    <Fact>
    Public Sub SbsWritesAHeaderAndALinePerEmployeeWithCommaAmounts()
        Dim shown As List(Of String) = Nothing, log As String = Nothing
        NewDatabase(Staff)

        Dim lines As String() = Export("SBS", shown, log)

        ' The last-changed field is today's date, so the expected value is built when the test
        ' runs.
        Dim today As String = Date.Today.ToString("ddMMyy")
        ' SBS writes one header line, then one unquoted semicolon line per employee, with amounts
        ' in decimal commas.
        Assert.Equal({"Firmen-Nr.;Personal-Nr.;Anrede;Name;Vorname;Straße o. HausNr.;Hausnummer;PLZ;Ort;Geburtsdatum;Geburtsland;Eintritt;Austritt;Familienstand;Kinderfreibetrag;Steuerklasse;KiSt-Schlüssel AN;Bundesland;Tätigkeits-Schl.;Berufsgruppe;Auszahlungsart;BLZ;Konto-Nr.;Faktor 1;Faktor 2;Wochenstunden;Gleitzone;Finanzamt;Kennung;Letzte Änderung",
                      "1;101;2;Huber;Anna;Musterweg;12;80331;München;17.05.1980;000;01.04.2015;;V;0,5;3;EV;09;71312;3;1;10010010;123456;15,50;12,00;38,50;0;9143;LE;" & today & ";",
                      "1;102;1;Maier;Ben;Am Hang;3a;1010;Wien;02.11.1975;000;15.09.2018;30.06.2024;L;0,0;1;;09;52111;2;2;20050550;987654;0,00;2500,00;40,00;1;2741;LE;" & today & ";"}, lines)
        Assert.EndsWith("2 Datensätze erfolgreich exportiert.", log)

        ' A mapping row naming a field the staff data lacks stops the export; the file is closed.
        NewDatabase(Staff.Concat({"INSERT INTO tblSBS (Reihenfolge, StammBew, SBSFeld, OptiFeld, FeldTyp, FeldLaenge) VALUES (99, 'S', 'Zusatz', 'Zusatzfeld', 'T', 10)"}).ToArray())
        ' No log is asked for here; only the boxes shown matter.
        lines = Export("SBS", shown)

        Assert.Contains(shown, Function(s) s.StartsWith("Das Feld 'Zusatzfeld' existiert nicht im Personalstamm."))
        ' The file still exists but holds exactly one line, because the export stopped after the
        ' header.
        Assert.Single(lines)
    End Sub

    <Fact>
    Public Sub BranchWithoutSettingsIsReportedAndExportedAsClientZero()
        Dim shown As List(Of String) = Nothing
        ' The Replace calls also hit the tblPAustritt, tblLohn and tblVWL rows, since those start
        ' with the same "(101, 1," text, so every row moves to branch 2.
        NewDatabase(Staff.Select(Function(sql) sql.Replace("(101, 1,", "(101, 2,").Replace("(102, 1,", "(102, 2,")).ToArray())

        Dim lines As String() = Export("Datev L&G", shown)

        ' The branch number in the message is padded to six digits.
        Assert.Contains(shown, Function(s) s.StartsWith("Die Mandantennummer für '000002' ist nicht festgelegt."))
        ' The missing client number is written as 0.
        Assert.Contains("2;0", lines)
        ' Unlike the branch 1 run, this record-12 line has nothing after its last semicolon.
        Assert.Contains("12;1;1;1;1;'AOK';'65170839J003';713;'0020';", lines)
    End Sub

    <Theory>
    <InlineData("Datev L&G", "Stammdatenexport (L&G) abgebrochen.")>
    <InlineData("Datev LODAS", "Stammdatenexport (Datev LODAS) abgebrochen.")>
    <InlineData("Sage KHK CL", "Stammdatenexport (KHK CL) abgebrochen.")>
    <InlineData("SBS", "Stammdatenexport (SBS) abgebrochen.")>
    Public Sub CancelledSaveDialogWritesNothing(ByVal format As String, ByVal message As String)
        Dim shown As List(Of String) = Nothing, log As String = Nothing
        NewDatabase(Staff)

        ' With pick False no file is chosen, so no file may appear.
        Assert.Null(Export(format, shown, log, pick:=False))
        ' The log holds only the abort message named for the format.
        Assert.Equal(message, log)
    End Sub

    <Theory>
    <InlineData("Datev L&G")>
    <InlineData("Datev LODAS")>
    <InlineData("Sage KHK CL")>
    <InlineData("SBS")>
    Public Sub EmptyStaffTableIsReported(ByVal format As String)
        Dim shown As List(Of String) = Nothing
        ' With no rows inserted, the staff table is empty.
        NewDatabase()

        ' An empty staff table stops the export before any file is written.
        Assert.Null(Export(format, shown))
        Assert.Contains("Es sind keine Daten eingelesen worden.", shown)
    End Sub

    <Fact>
    Public Sub ExportWithoutFormatAsksForOne()
        Dim shown As List(Of String) = Nothing
        NewDatabase(Staff)

        ' With an empty format, nothing is written, and the last box shown asks for a format.
        Assert.Null(Export("", shown))
        Assert.Equal("Bitte legen Sie ein Ausgabeformat fest!", shown.Last())
    End Sub

End Class
