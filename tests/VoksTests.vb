Imports System.Windows.Forms

''' <summary>Voks Lohn: staff export and Schätz-Abrechnung into its database (the stand-in VoksLohn.mdb).</summary>
Public Class VoksTests

    ''' <summary>
    ''' Passed to Rows so the query runs against the Voks database file instead of the main
    ''' database.
    ''' </summary>
    Private Const Voks As String = "VoksLohn.mdb"

    ' Estimated payroll of March 2024: wage type 100 (hours) for both, 300 (amount) for Huber.
    Private ReadOnly Estimate As String() = ExportTests.Staff.Concat({
        "INSERT INTO tblLohnarten (LAMand, Algorithmus, Kurzel, LABez) VALUES ('100', 'L/100S0', 'STD', 'Stundenlohn')",
        "INSERT INTO tblLohnarten (LAMand, Algorithmus, Kurzel, LABez) VALUES ('100', 'G/100S0', 'STD', 'Stundenlohn')",
        "INSERT INTO tblLohnarten (LAMand, Algorithmus, Kurzel, LABez) VALUES ('300', 'L/300S0', 'PRAEM', 'Prämie')",
        "INSERT INTO tblSAbr (persnr, Fil, Jahr, Monat, LA, SAbrLAAnzahl, SAbrLAWert) VALUES (101, 1, 2024, 3, '100', 160.5, NULL)",
        "INSERT INTO tblSAbr (persnr, Fil, Jahr, Monat, LA, SAbrLAAnzahl, SAbrLAWert) VALUES (101, 1, 2024, 3, '300', NULL, 150)",
        "INSERT INTO tblSAbr (persnr, Fil, Jahr, Monat, LA, SAbrLAAnzahl, SAbrLAWert) VALUES (102, 1, 2024, 3, '100', 80, NULL)"}).ToArray()

    ''' <summary>Clicks "Schätz-Abrechnung" with the format and March 2024; returns the log.</summary>
    Private Function Estimated(ByVal format As String, ByRef shown As List(Of String)) As String
        ' log is a local that the lambda assigns, because VB does not allow a ByRef parameter such
        ' as shown to be used inside a lambda; shown is set from OnTab's return value instead.
        Dim log As String = Nothing
        shown = OnTab(5, Sub(form)
                             form.ctlOutputFormat.Text = format
                             form.ctlMonat.Text = "3"
                             form.ctlJahr.Text = "2024"
                             form.ctlSAbr.PerformClick()
                             ' The log is read inside the lambda, right after the click, while the
                             ' form is still available.
                             log = form.ctlMsg.Text
                         End Sub)
        Return log
    End Function

    <Fact>
    Public Sub StaffExportAddsTheEmployeesOfTheMonthAndUpdatesThemOnTheNextRun()
        Dim shown As List(Of String) = Nothing, log As String = Nothing
        NewDatabase(ExportTests.Staff)
        ' Starts with an empty Voks database, so the first export has to create both employees.
        NewVoksDatabase()

        ExportTests.Export("Voks Lohn", shown, log)

        Assert.Contains("Mitarbeiter 101 wird angelegt.", log)
        Assert.EndsWith("2 Datensätze erfolgreich exportiert.", log)
        ' String.Join formats each value with the current culture, which is why the expected
        ' Kinderfreibetrag is "0,5" and the date carries a time. Employee 102's empty fields join
        ' as nothing between the bars.
        Assert.Equal({"101|2024|3|Frau|Huber|Anna|17.05.1980 00:00:00|True|10010010|123456|9|BS-4711|37040044|0,5|3|True",
                      "102|2024|3|Herr|Maier|Ben|02.11.1975 00:00:00|False|20050550|987654|0|||0|1|False"},
                     Rows("SELECT [Personal-Nr], Jahr, Monat, Anrede, Nachname, Vorname, Geburtsdatum, Geschlecht, blz, KtoNr, LohnzahlungArt, [Vertrags-Nr Vwl 1], [BLZ VWL1], Kinderfreibetrag, Steuerklasse, Verheiratet FROM VO_Pers ORDER BY [Personal-Nr]", Voks).Select(Function(r) String.Join("|", r)))

        ExportTests.Export("Voks Lohn", shown, log)

        Assert.Contains("Mitarbeiter 101 wird übernommen.", log)
        Assert.Equal(2L, Rows("SELECT COUNT(*) FROM VO_Pers", Voks)(0)(0))

        ' Without a month nothing is written.
        shown = OnTab(1, Sub(form)
                             ' No month is set here, so the check for a missing month has to stop
                             ' the export before anything reaches VO_Pers.
                             form.ctlOutputFormat.Text = "Voks Lohn"
                             form.ctlJahr.Text = "2024"
                             form.ctlOutput.PerformClick()
                         End Sub)

        Assert.Contains("Bitte geben Sie den Monat an!", shown)
        Assert.Equal(2L, Rows("SELECT COUNT(*) FROM VO_Pers", Voks)(0)(0))
    End Sub

    <Fact>
    Public Sub BranchWithoutVoksDatabaseIsReportedAndNothingWritten()
        Dim shown As List(Of String) = Nothing, log As String = Nothing
        ' Rewrites the branch value in each staff INSERT from 1 to 2, moving both employees to a
        ' branch that has no Voks database assigned.
        NewDatabase(ExportTests.Staff.Select(Function(sql) sql.Replace("(101, 1,", "(101, 2,").Replace("(102, 1,", "(102, 2,")).ToArray())
        NewVoksDatabase()

        ExportTests.Export("Voks Lohn", shown, log)

        ' The message gives the branch as six digits with leading zeros, '000002'.
        Assert.Contains(shown, Function(s) s.StartsWith("Die Voks Lohn-Datenbank für '000002' ist nicht festgelegt."))
        Assert.EndsWith("0 Datensätze erfolgreich exportiert.", log)
        Assert.Empty(Rows("SELECT * FROM VO_Pers", Voks))
    End Sub

    <Fact>
    Public Sub EstimatedPayrollWritesHeaderDetailsAndMonths()
        Dim shown As List(Of String) = Nothing
        NewDatabase(Estimate)
        ' A settlement of the year before, whose running numbers and positions are its own.
        NewVoksDatabase("INSERT INTO VO_Abr ([Lfd Nr], [Personal-Nr], Jahr, Monat) VALUES (20231, 101, 2023, 12)",
                        "INSERT INTO VO_AbrDetails ([Lfd-Nr Abrechnung], Position, Lohnart, Jahr, Monat) VALUES (20231, 7, 'STD', 2023, 12)")

        Dim log As String = Estimated("Voks Lohn", shown)

        Assert.Contains("Stundendaten für 101 werden übertragen...OK", log)
        Assert.Contains("Stundendaten für 102 werden übertragen...OK", log)
        ' [Lfd Nr] is the year with a running count appended, giving 20241 and 20242 for 2024. The
        ' existing 20231 of 2023 does not shift that count.
        Assert.Equal({New Object() {20241L, 101L, 2024L, 3L, False}, New Object() {20242L, 102L, 2024L, 3L, False}},
                     Rows("SELECT [Lfd Nr], [Personal-Nr], Jahr, Monat, Gesperrt FROM VO_Abr WHERE Jahr = 2024 ORDER BY [Lfd Nr]", Voks))
        ' Positions start at 1 in each settlement, whatever position 7 the 2023 row holds. A NULL
        ' count or value becomes 0.0. Wage type '100' appears twice in tblLohnarten, yet each
        ' tblSAbr row yields one detail row, using the Kurzel and LABez.
        Assert.Equal({New Object() {20241L, 1L, "STD", "Stundenlohn", 160.5, 0.0}, New Object() {20241L, 2L, "PRAEM", "Prämie", 0.0, 150.0},
                      New Object() {20242L, 1L, "STD", "Stundenlohn", 80.0, 0.0}},
                     Rows("SELECT [Lfd-Nr Abrechnung], Position, Lohnart, Bezeichnung, Anzahl, BETRAG FROM VO_AbrDetails WHERE Jahr = 2024 ORDER BY [Lfd-Nr Abrechnung], Position", Voks))
        ' 24 equals twelve months for each of the two employees.
        Assert.Equal(24L, Rows("SELECT COUNT(*) FROM VO_PersZeiten WHERE Jahr = 2024", Voks)(0)(0))
    End Sub

    <Fact>
    Public Sub EstimatedPayrollWithoutDataOfTheMonthSaysSo()
        Dim shown As List(Of String) = Nothing
        ' Staff only and no tblSAbr rows, so March 2024 has no hours for branch 1.
        NewDatabase(ExportTests.Staff)
        NewVoksDatabase()

        Assert.EndsWith("Es liegen keine Stundendaten für Mandant 1 vor.", Estimated("Voks Lohn", shown))
        Assert.Empty(Rows("SELECT * FROM VO_Abr", Voks))
    End Sub

    <Theory>
    <InlineData("Datev L&G", "Die Funktion 'Schätz-Abrechnung' ist für Datev L&G nicht verfügbar.")>
    <InlineData("SBS", "Bitte legen Sie ein Ausgabeformat fest!")>
    Public Sub EstimatedPayrollIsOnlyForVoks(ByVal format As String, ByVal message As String)
        Dim shown As List(Of String) = Nothing
        ' The estimate data is present, so the message depends only on the chosen format. For SBS
        ' the reply is the request to set a format rather than the not-available notice.
        NewDatabase(Estimate)

        Estimated(format, shown)

        Assert.Equal(message, shown.Last())
    End Sub

End Class
