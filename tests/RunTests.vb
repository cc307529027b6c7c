Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>Stunden verarbeiten, Abrechnen, Prüflauf, SV-Nr, Protokoll speichern and Info.</summary>
Public Class RunTests

    ' Two employees of branch 7; 101 worked in week 10 of 2024 (4 to 10 March): 8 h on Monday, 7.5 h ill on Tuesday;
    ' 102 worked 4 h on Monday and left the advance (Abschlag1) blank.
    Private ReadOnly Staff As String() = {
        "INSERT INTO tblPTemp (persnr, Fil, name, vorname, KSt, ttg, geb, ein, blz, fa_nr, rv_nr, sv, kinder, MALEIST19, MALEIST20, Pfaend, VStrafe) VALUES (101, 7, 'Huber', 'Anna', 10, 'A', '1980-05-17 00:00:00', '2015-04-01 00:00:00', 10010010, '9143', '65170839J003', '1111', 0.5, 1, 2, 0, 0)",
        "INSERT INTO tblPTemp (persnr, Fil, name, vorname, KSt, ttg, geb, ein, blz, fa_nr, rv_nr, sv, kinder, MALEIST19, MALEIST20, Pfaend, VStrafe) VALUES (102, 7, 'Maier', 'Ben', 10, 'A', '1975-11-02 00:00:00', '2018-09-15 00:00:00', 99999999, '9143', '65170839J004', '1111', 0, 0, 0, 0, 0)",
        "INSERT INTO tblLohn (persnr, Fil, MAleist01, MAleist10, MAleist11, MAleist12, MAleist16, MAleist17) VALUES (101, 7, 15, 2, 1, 0.5, 12, 14.5)",
        "INSERT INTO tblLohn (persnr, Fil, MAleist01, MAleist10, MAleist11, MAleist12, MAleist16, MAleist17) VALUES (102, 7, 12, 0, 0, 0, 10, 12)",
        "INSERT INTO tblStd (persnr, Fil, Jahr, Monat, kw, T1d, T1d_code, T2d, T2d_code, ANleist02_anz, LMonat, ZMonat, kto_vaz_vormonat, Abschlag1) VALUES (101, 7, 2024, 3, 10, 8, 'A', 7.5, 'K', 3, 160, 12.5, 4, 1)",
        "INSERT INTO tblStd (persnr, Fil, Jahr, Monat, kw, T1d, T1d_code) VALUES (102, 7, 2024, 3, 10, 4, 'A')",
        "INSERT INTO tblLohnZeiten (persnr, Fil, Jahr, Monat, Algorithmus, Lohnstufe, Stunden) VALUES (101, 7, 2024, 3, 'AStunden', 1, 2)"}

    ''' <summary>
    ''' Processing on tab 4 combines the seeded staff, wage, weekly-hour and booked-hour rows of
    ''' March 2024 into one tblStdTemp row per employee and ticks ctlVerarbOK when done.
    ''' </summary>
    <Fact>
    Public Sub ProcessingBuildsThePayrollRowsOfTheMonth()
        Dim ticked As Boolean
        NewDatabase(Staff)

        OnTab(4, Sub(form)
                  form.ctlStdVerarbeiten.PerformClick()
                  ticked = form.ctlVerarbOK.Checked
              End Sub)

        Assert.True(ticked)
        ' Several expected figures equal seeded values: ProdStunden 8 and KStunden 7.5 are the
        ' Monday and the ill Tuesday of 101, azs31 equals MAleist17, LWert equals LMonat,
        ' ANleist02 equals ANleist02_anz, and ANleist06 is -1 for 101's advance of 1 but 0 for
        ' 102, who left it blank.
        Assert.Equal({New Object() {101L, "Huber", 6.0, 7.5, 8.0, 7.5, 2.0, 15.5, 14.5, 3.5, 160.0, 8.5, 3.0, -1.0},
                      New Object() {102L, "Maier", 4.0, 0.0, 4.0, 0.0, 0.0, 12.0, 12.0, 2.0, 0.0, 0.0, 0.0, 0.0}},
                     Rows("SELECT persnr, Name, AStunden, KStunden, ProdStunden, UnprodStunden, IRMAZ, Zuschlagslohn, azs31, PGLohn, LWert, KWert, ANleist02, ANleist06 FROM tblStdTemp ORDER BY persnr"))
    End Sub

    ''' <summary>
    ''' Processing with an empty month, and payroll on an empty database, are each refused with a
    ''' message.
    ''' </summary>
    <Fact>
    Public Sub ProcessingAndPayrollNeedAMonthAndData()
        NewDatabase()
        Dim shown As List(Of String) = OnTab(4, Sub(form)
                                                 form.ctlStdInMonat.Text = ""
                                                 form.ctlStdVerarbeiten.PerformClick()
                                                 form.ctlStdInMonat.Text = "3"
                                                 form.ctlStdInJahr.Text = "2024"
                                                 form.ExKomplett.Checked = True
                                                 form.ctlAbrechnen.PerformClick()
                                             End Sub)

        ' Two boxes are shown at start before these, so the processing message is the third and
        ' the payroll message the fourth.
        Assert.Equal("Bitte lesen Sie zuerst Daten ein!", shown(2))
        Assert.StartsWith("Es stehen keine Daten zur Abrechnung bereit.", shown(3))
    End Sub

    ''' <summary>
    ''' Runs once for each of the four output formats given; each must stop at the licence check.
    ''' </summary>
    <Theory>
    <InlineData("Datev L&G")>
    <InlineData("Datev LODAS")>
    <InlineData("Voks Lohn")>
    <InlineData("SBS")>
    Public Sub PayrollStopsAtTheRefusedLicenceCheck(ByVal format As String)
        NewDatabase(Staff)
        ' The local update server offers version 1.0.0; it is killed in Finally so that a failed
        ' assertion does not leave it holding port 21 for the next test.
        Dim server As Process = UpdateServer("1.0.0")
        Try
            Dim shown As List(Of String) = OnTab(4, Sub(form)
                                                     form.ctlStdVerarbeiten.PerformClick()
                                                     form.ctlOutputFormat.Text = format
                                                     form.ExKomplett.Checked = True
                                                     form.ctlAbrechnen.PerformClick()
                                                 End Sub)

            ' The licence server refuses: the sync stops before any save dialog.
            Assert.Equal({"Die Programmwartung ist abgelaufen."}, shown)
        Finally
            server.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' With no output format chosen, payroll asks for one, and that request is the last box shown.
    ''' </summary>
    <Fact>
    Public Sub PayrollWithoutFormatAsksForOne()
        NewDatabase(Staff)
        Dim shown As List(Of String) = OnTab(4, Sub(form)
                                                 form.ctlStdVerarbeiten.PerformClick()
                                                 form.ctlOutputFormat.Text = ""
                                                 form.ExIRMAZ.Checked = True
                                                 form.ctlAbrechnen.PerformClick()
                                             End Sub)

        Assert.Equal("Bitte legen Sie ein Ausgabeformat fest!", shown.Last())
    End Sub

    ''' <summary>
    ''' The check run writes one findings block per employee into ctlMsg: 101 passes, while 102 has
    ''' an unknown bank code and an insurance number whose check digit does not match.
    ''' </summary>
    <Fact>
    Public Sub CheckRunNamesTheFindingsPerEmployee()
        Dim log As String = Nothing
        NewDatabase(Staff)

        OnTab(1, Sub(form)
                  form.ctlPrueflauf.PerformClick()
                  log = form.ctlMsg.Text
              End Sub)

        Assert.Contains("Personalnummer: 101 OK.", log)
        ' The findings follow the employee number after a space and a CR LF, one per line.
        Assert.Contains("Personalnummer: 102 " & vbCrLf & "Die BLZ 99999999 ist unbekannt." & vbCrLf & "Die Versicherungsnummer 65170839J004 ist nicht möglich (Prüfziffer).", log)
        Assert.EndsWith("Überprüfung der Stammdaten abgeschlossen.", log)
    End Sub

    ''' <summary>
    ''' GenerateSVNr appends the check digit to an 11-character number, giving the seeded rv_nr of
    ''' 101; this is why 101 passes the check run and 102, ending in 4, fails. Empty input gives an
    ''' empty result.
    ''' </summary>
    <Fact>
    Public Sub SvNumberGetsItsCheckDigit()
        Assert.Equal("65170839J003", PayrollExport.GenerateSVNr("65170839J00"))
        Assert.Equal("", PayrollExport.GenerateSVNr(""))
    End Sub

    <Fact>
    Public Sub ProtocolIsSavedWhereTheUserChooses()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "LOHNEX.TXT")
        ' Deleting the file first makes sure the lines read below come from this save.
        IO.File.Delete(file)
        NewDatabase()

        Start(Sub(form)
                  form.ctlMsg.Text = "Zeile eins" & vbCrLf & "Zeile zwei"
                  form._Speichern_21.PerformClick()
              End Sub, pick:=file)

        Dim lines As String() = IO.File.ReadAllLines(file)
        Assert.StartsWith("Protokoll webOpti.PM LohnEx Version ", lines(0))
        ' The header line and the line after it are skipped; the rest is ctlMsg line by line.
        Assert.Equal({"Zeile eins", "Zeile zwei"}, lines.Skip(2).ToArray())
        ' The temporary path ends with a separator, while the stored folder has none.
        Assert.Equal(IO.Path.GetTempPath().TrimEnd("/"c), Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\\LohnEx").GetValue("LastOutputDir"))
    End Sub

    ''' <summary>
    ''' The Info menu item shows the version in a box, the last one shown.
    ''' </summary>
    <Fact>
    Public Sub InfoShowsTheVersion()
        NewDatabase()
        Dim shown As List(Of String) = Start(Sub(form) form._Info_1.PerformClick())

        Assert.Equal("LohnEx Ver. 1.0.0.0 (C) MELSARIO EDV Systeme", shown.Last())
    End Sub

End Class
