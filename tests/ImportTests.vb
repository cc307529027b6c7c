Imports System.Windows.Forms

''' <summary>
''' Drives each import of the main form against a freshly created database and checks both the
''' counters the form shows and the rows the import writes. Every test first resets the database
''' with NewDatabase. It then writes a fixed-width Windows-1252 file from field=value text with
''' ImportFile, following the matching layout table. Its steps run through OnTab, which starts the
''' program on the chosen tab in Windows format on its UI thread, and the message box texts OnTab
''' returns are checked where errors matter. Several tests import the same file twice, the second
''' time after CutLastLineEnd, to show that a last line without CR LF is still read.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' Staff1 carries the conversion cases: a fractional kinder value, an unpadded BefristetBis
    ''' date that ends up as NULL, and ort and DatumAbmahnung, which Staff2 leaves blank.
    ''' </summary>
    Private Const Staff1 As String = "persnr=101|Fil=7|name=Müller|vorname=Anna|ort=München|geb=1980-05-17|ein=2015-04-01|BefristetBis=2024-1-5|geschl=w|kinder=0.5|blz=10010010|DatumAbmahnung=2020-02-03"
    ''' <summary>
    ''' Staff2 leaves ort, BefristetBis and DatumAbmahnung blank, so its leaver row shows a blank
    ''' date stored as NULL, and its whole-number kinder shows the column deciding the stored type.
    ''' </summary>
    Private Const Staff2 As String = "persnr=102|Fil=7|name=Maier|vorname=Ben|geb=1975-11-02|ein=2018-09-15|geschl=m|kinder=1|blz=20020020"
    ' The Stammdaten tab shows this employee (branch 5) until the next staff import.
    Private Const StaffRow As String = "INSERT INTO tblPTemp (persnr, Fil, name) VALUES (301, 5, 'Huber')"

    ''' <summary>
    ''' Option 1 on tab 1 reads the staff layout into tblPTemp and also writes a row per employee
    ''' into tblPAustritt.
    ''' </summary>
    <Fact>
    Public Sub StaffImportFillsStaffAndLeaversWithConvertedTypes()
        Dim count As String = Nothing, fil As String = Nothing, unterminated As String = Nothing
        NewDatabase()
        Dim file As String = ImportFile("tblJalleFenportStamm", Staff1, Staff2)

        OnTab(1, Sub(form)
                     ' ctlStamm1 picks the staff layout; ctlStamm2 picks the wage layout instead.
                     form.ctlStamm1.Checked = True
                     form.ctlStammImpFile.Text = file
                     form.ctlStImpProc.PerformClick()
                     count = form.ctlDatensätze.Text
                     ' The branch field shows the Fil of the imported lines, here 7.
                     fil = form.ctlFil.Text
                     ' Dropping the final CR LF and importing again checks that the last line is
                     ' still counted; since only two rows remain afterwards, the second run does
                     ' not add to the first.
                     CutLastLineEnd(file)
                     form.ctlStImpProc.PerformClick()
                     unterminated = form.ctlDatensätze.Text
                 End Sub)

        Assert.Equal({"2", "2"}, {count, unterminated})
        Assert.Equal("7", fil)
        Dim staff As List(Of Object()) = Rows("SELECT persnr, name, geb, kinder, BefristetBis, blz, ort FROM tblPTemp ORDER BY persnr")
        Assert.Equal(2, staff.Count)
        ' persnr and blz come back as Long, geb as a Date, kinder as the Double 0.5, the unpadded
        ' BefristetBis as NULL, and ort with its umlaut intact, which needs the Windows-1252 file
        ' to be decoded as such.
        Assert.Equal({101L, "Müller", #5/17/1980#, 0.5, DBNull.Value, 10010010L, "München"}, staff(0))
        ' The text 1 is stored as the Double 1.0: the column, not the text, sets the type.
        Assert.Equal(1.0, staff(1)(3))
        ' The leaver table keeps persnr, Fil and DatumAbmahnung for both employees; the blank date
        ' of 102 becomes NULL.
        Dim leavers As List(Of Object()) = Rows("SELECT persnr, Fil, DatumAbmahnung FROM tblPAustritt ORDER BY persnr")
        Assert.Equal({101L, 7L, #2/3/2020#}, leavers(0))
        Assert.Equal({102L, 7L, DBNull.Value}, leavers(1))
    End Sub

    ''' <summary>
    ''' Option 2 on tab 1 reads the wage layout into tblLohn.
    ''' </summary>
    <Fact>
    Public Sub WageImportFillsWages()
        Dim count As String = Nothing
        NewDatabase()
        ' Employee 102 has no MAleist17, which the import stores as 0 rather than NULL.
        Dim file As String = ImportFile("tblJalleFenportLohn", "persnr=101|Fil=7|MAleist01=15.50|MAleist17=14", "persnr=102|Fil=7|MAleist01=12.25")

        OnTab(1, Sub(form)
                     form.ctlStamm2.Checked = True
                     form.ctlStammImpFile.Text = file
                     form.ctlStImpProc.PerformClick()
                     count = form.ctlDatensätze.Text
                 End Sub)

        Assert.Equal("2", count)
        ' Numeric fields left blank become 0.0, unlike the blank dates of the staff import, which
        ' become NULL.
        Assert.Equal({New Object() {101L, 15.5, 14.0}, New Object() {102L, 12.25, 0.0}}, Rows("SELECT persnr, MAleist01, MAleist17 FROM tblLohn ORDER BY persnr"))
    End Sub

    ''' <summary>
    ''' The wage-type import on tab 2 fills tblLohnarten and leaves the staff branch shown on tab 1
    ''' as it was.
    ''' </summary>
    <Fact>
    Public Sub WageTypeImportFillsWageTypes()
        Dim count As String = Nothing, fil As String = Nothing
        NewDatabase(StaffRow)
        Dim file As String = ImportFile("tblJalleFenportLohnarten", "Algorithmus=L/AStunden|Kurzel=STD|LABez=Stundenlohn|LAMand=100|BS=1|TransA=100", "Algorithmus=L/VWL|Kurzel=VWL|LABez=VWL|LAMand=200|BS=3|TransA=1")

        OnTab(2, Sub(form)
                     form.ctlLAImpFile.Text = file
                     form.ctlLAImpProc.PerformClick()
                     count = form.ctlDatensätzeLA.Text
                     fil = form.ctlFil.Text
                 End Sub)

        ' The branch 5 comes from the seeded staff row, since the wage-type lines carry no Fil.
        Assert.Equal({"2", "5"}, {count, fil})
        ' Ordered by Kurzel, STD comes before VWL; BS comes back as Long and TransA as Double.
        Assert.Equal({New Object() {"L/AStunden", "STD", 1L, 100.0}, New Object() {"L/VWL", "VWL", 3L, 1.0}}, Rows("SELECT Algorithmus, Kurzel, BS, TransA FROM tblLohnarten ORDER BY Kurzel"))
    End Sub

    ''' <summary>
    ''' Option one on tab 4 reads weekly hours into tblStd and shows the month and year of the file.
    ''' </summary>
    <Fact>
    Public Sub HoursImportFillsWeeksAndShowsTheMonth()
        Dim count As String = Nothing, month As String = Nothing, year As String = Nothing, unterminated As String = Nothing
        NewDatabase()
        ' Both lines belong to 101 and differ in the week: week 10 sets Monday's hours and code,
        ' week 11 only Tuesday's.
        Dim file As String = ImportFile("tblJalleFenportStd", "persnr=101|Fil=7|Jahr=2024|Monat=3|kw=10|T1d=8.5|T1d_code=A", "persnr=101|Fil=7|Jahr=2024|Monat=3|kw=11|T2d=7.75|T2d_code=K")

        OnTab(4, Sub(form)
                     form.StdOptionOne.Checked = True
                     form.ctlStdImpFile.Text = file
                     form.ctlStdImpProc.PerformClick()
                     count = form.ctlDatensätzeStd.Text
                     month = form.ctlStdInMonat.Text
                     year = form.ctlStdInJahr.Text
                     CutLastLineEnd(file)
                     form.ctlStdImpProc.PerformClick()
                     unterminated = form.ctlDatensätzeStd.Text
                 End Sub)

        ' Month and year are taken from the file's Monat and Jahr; the unterminated rerun still
        ' counts two lines.
        Assert.Equal({"2", "3", "2024", "2"}, {count, month, year, unterminated})
        ' Week 11 left Monday blank: its hours become 0.0 but its code becomes NULL, so blank
        ' numbers and blank texts are stored differently.
        Assert.Equal({New Object() {10L, 8.5, "A"}, New Object() {11L, 0.0, DBNull.Value}}, Rows("SELECT kw, T1d, T1d_code FROM tblStd ORDER BY kw"))
    End Sub

    ''' <summary>
    ''' Option two on tab 4 reads booked hours per wage algorithm into tblLohnZeiten.
    ''' </summary>
    <Fact>
    Public Sub BookedHoursImportFillsWageTimes()
        Dim count As String = Nothing, unterminated As String = Nothing
        NewDatabase()
        Dim file As String = ImportFile("tblJalleFenportStd2", "persnr=101|Fil=7|Jahr=2024|Monat=3|Algorithmus=AStunden|Lohnstufe=1|Stunden=20.5", "persnr=102|Fil=7|Jahr=2024|Monat=3|Algorithmus=KStunden|Lohnstufe=2|Stunden=4")

        OnTab(4, Sub(form)
                     form.StdOptionTwo.Checked = True
                     form.ctlStdImpFile.Text = file
                     form.ctlStdImpProc.PerformClick()
                     count = form.ctlDatensätzeStd.Text
                     CutLastLineEnd(file)
                     form.ctlStdImpProc.PerformClick()
                     unterminated = form.ctlDatensätzeStd.Text
                 End Sub)

        Assert.Equal({"2", "2"}, {count, unterminated})
        Assert.Equal({New Object() {101L, "AStunden", 20.5}, New Object() {102L, "KStunden", 4.0}}, Rows("SELECT persnr, Algorithmus, Stunden FROM tblLohnZeiten ORDER BY persnr"))
    End Sub

    ''' <summary>
    ''' The savings-plan import on tab 3 fills tblVWL and shows its own count and branch beside the
    ''' staff counters.
    ''' </summary>
    <Fact>
    Public Sub SavingsPlanImportFillsContracts()
        Dim count As String = Nothing, fil As String = Nothing, staff As String() = Nothing
        NewDatabase(StaffRow)
        Dim file As String = ImportFile("tblJalleFenportVWL", "persnr=101|Fil=7|LfdNr=1|vwl_vertr=BS-4711|vwl_betr=40|vwl_von=2023-01-01", "persnr=102|Fil=7|LfdNr=1|vwl_vertr=BS-4712|vwl_betr=26.59")

        OnTab(3, Sub(form)
                     form.ctlVWLImpFile.Text = file
                     form.ctlVWLImpProc.PerformClick()
                     count = form.ctlDatensätzeVWL.Text
                     fil = form.ctlVWLFil.Text
                     ' The staff counters still show the one seeded employee of branch 5, while
                     ' the savings counters show the file's branch 7.
                     staff = {form.ctlDatensätze.Text, form.ctlFil.Text}
                 End Sub)

        Assert.Equal({"2", "7"}, {count, fil})
        Assert.Equal({"1", "5"}, staff)
        ' The second contract has no vwl_von, so its start date is NULL; 26.59 is kept as a
        ' Double.
        Assert.Equal({New Object() {101L, "BS-4711", 40.0, #1/1/2023#}, New Object() {102L, "BS-4712", 26.59, DBNull.Value}}, Rows("SELECT persnr, vwl_vertr, vwl_betr, vwl_von FROM tblVWL ORDER BY persnr"))
    End Sub

    ''' <summary>
    ''' The first file holds k.A. as a quantity, which cannot be stored as a number; the same path
    ''' is then rewritten with a valid value and imported again on the same form.
    ''' </summary>
    <Fact>
    Public Sub EstimatedPayrollImportFillsItsTable()
        Dim shown As String() = Nothing
        NewDatabase()
        Dim file As String = ImportFile("tblJalleFenportSAbr", "persnr=101|Fil=7|Jahr=2024|Monat=3|LA=100|SAbrLAAnzahl=160|SAbrLAWert=15.5", "persnr=102|Fil=7|Jahr=2024|Monat=3|LA=100|SAbrLAAnzahl=k.A.")

        Dim messages As List(Of String) = OnTab(5, Sub(form)
                                                       form.ctlSAbrImpFile.Text = file
                                                       form.ctlSAbrImpProc.PerformClick()
                                                       ' The file that failed is corrected and read in again.
                                                       ImportFile("tblJalleFenportSAbr", "persnr=101|Fil=7|Jahr=2024|Monat=3|LA=100|SAbrLAAnzahl=160|SAbrLAWert=15.5", "persnr=102|Fil=7|Jahr=2024|Monat=3|LA=100|SAbrLAAnzahl=80.5")
                                                       ' ImportFile rewrote the same temporary path,
                                                       ' because the file name comes from the layout, so
                                                       ' the file name field needs no change before the
                                                       ' second run.
                                                       form.ctlSAbrImpProc.PerformClick()
                                                       shown = {form.ctlDatensätzeSAbr.Text, form.ctlSAbrFil.Text, form.ctlSAbrJahr.Text, form.ctlSAbrMonat.Text}
                                                   End Sub)

        ' The failed value is reported in one box, the text and the error ID joined by a CR.
        Assert.Contains("Fehler beim Eintragen eines Datenwertes vom Typ 'T' oder 'I'." & vbCr & "Fehler-ID=1003", messages)
        Assert.Equal({"2", "7", "2024", "3"}, shown)
        ' LA is kept as the text 100, the missing SAbrLAWert of 102 becomes 0.0, and only the two
        ' rows of the corrected run are in the table.
        Assert.Equal({New Object() {101L, "100", 160.0, 15.5}, New Object() {102L, "100", 80.5, 0.0}}, Rows("SELECT persnr, LA, SAbrLAAnzahl, SAbrLAWert FROM tblSAbr ORDER BY persnr"))
    End Sub

    ''' <summary>
    ''' The file test on tab 1 shows each line field by field in ctlMsg and asks Nächste Zeile?
    ''' before moving on; it runs once on the normal file and once on a file with longer lines.
    ''' </summary>
    <Fact>
    Public Sub FileTestShowsEveryLineFieldByField()
        Dim screens As New List(Of String)
        NewDatabase()
        Dim file As String = ImportFile("tblJalleFenportStamm", Staff1, Staff2)
        ' The form is captured inside the steps so the answer function can read ctlMsg while the
        ' question box is still open.
        Dim form As PayrollExport.frmLohnEx1 = Nothing
        ' Lines longer than every layout are tested with the longest shorter one.
        Dim wide As String = IO.Path.Combine(IO.Path.GetTempPath(), "breit.INP")
        ' Appending ZUSATZ before each CR LF makes every line six characters longer than the staff
        ' layout; reading and writing with code page 1252 keeps each umlaut at one byte.
        IO.File.WriteAllText(wide, IO.File.ReadAllText(file, Text.Encoding.GetEncoding(1252)).Replace(vbCrLf, "ZUSATZ" & vbCrLf), Text.Encoding.GetEncoding(1252))

        Dim shown As List(Of String) = OnTab(1, Sub(f)
                                                    form = f
                                                    f.ctlStamm1.Checked = True
                                                    f.ctlStammImpFile.Text = file
                                                    f.ctlStammTest.PerformClick()
                                                    f.ctlStammImpFile.Text = wide
                                                    f.ctlStammTest.PerformClick()
                                                End Sub,
                                                Function(text)
                                                    ' Each question box is answered with OK after its
                                                    ' screen is saved, so four boxes mean four lines
                                                    ' shown.
                                                    If text = "Nächste Zeile?" Then screens.Add(form.ctlMsg.Text)
                                                    Return DialogResult.OK
                                                End Function)

        ' Two screens come from the normal file and two from the wide one.
        Assert.Equal(4, screens.Count)
        ' The third field of the staff layout is name, 30 characters wide, and its padded content
        ' follows the bar.
        Assert.Contains("Nummer: 3 Feld: name Länge: 30 Inhalt:", screens(0))
        Assert.Contains("|Müller ", screens(0))
        Assert.Contains("|Maier ", screens(1))
        Assert.Contains("Zeile: 2", screens(1))
        ' The wide lines are tested with the format 1894, the same number the line-length test
        ' reports as the actual length of the Windows staff file.
        Assert.Contains("Die Datei wird mit dem Format '1894' getestet.", shown)
        Assert.Contains("|Müller ", screens(2))
        Assert.Contains("Zeile: 2", screens(3))
    End Sub

    ''' <summary>
    ''' The selection button opens a file dialog, which AnswerBoxes fills with pick and confirms;
    ''' the dialog's title is recorded among the shown texts.
    ''' </summary>
    <Fact>
    Public Sub ChosenFileIsImportedAndItsFolderRemembered()
        Dim path As String = Nothing
        NewDatabase()
        Dim file As String = ImportFile("tblJalleFenportVWL", "persnr=101|Fil=7|LfdNr=1")

        Dim shown As List(Of String) = OnTab(3, Sub(form)
                                                     form.ctlVWLImpFileSel.PerformClick()
                                                     path = form.ctlVWLImpFile.Text
                                                     form.ctlVWLImpProc.PerformClick()
                                                 End Sub, pick:=file)

        Assert.Contains("Import Personalstammdaten (VWL)", shown)
        Assert.Equal(file, path)
        Assert.Single(Rows("SELECT * FROM tblVWL"))
        ' The folder of the chosen file is saved for the current user as LastInputDir.
        Assert.Equal(IO.Path.GetDirectoryName(file), Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx").GetValue("LastInputDir"))
    End Sub

    ''' <summary>
    ''' Two mismatches: a line of 9 bytes fits no layout and is refused, and a Windows-format file
    ''' read as Unix format draws an ACHTUNG warning, which is cancelled.
    ''' </summary>
    <Fact>
    Public Sub LineLengthsThatDoNotFitAreReported()
        NewDatabase()
        Dim shortFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "kurz.INP")
        ' Seven characters plus CR LF give the reported length of 9.
        IO.File.WriteAllText(shortFile, "101   7" & vbCrLf)
        Dim file As String = ImportFile("tblJalleFenportStamm", Staff1)

        Dim shown As List(Of String) = OnTab(1, Sub(form)
                                                     form.ctlStamm1.Checked = True
                                                     form.ctlStammImpFile.Text = shortFile
                                                     form.ctlStImpProc.PerformClick()
                                                     ' The Unix widths do not add up to the Windows line.
                                                     form.ctlFormatUnix.Checked = True
                                                     form.ctlStammImpFile.Text = file
                                                     form.ctlStImpProc.PerformClick()
                                                 End Sub,
                                                 Function(text) If(text.StartsWith("ACHTUNG"), DialogResult.Cancel, DialogResult.OK))

        Assert.Contains("Die Zeilenlänge 9 ist nicht kompatibel zu diesem Dateiformat!", shown)
        Assert.Contains(shown, Function(s) s.StartsWith("ACHTUNG: Die erwartete Zeilenlänge (") AndAlso s.Contains("tatsächlichen Zeilenlänge (1894)"))
        ' Neither attempt leaves a staff row.
        Assert.Empty(Rows("SELECT * FROM tblPTemp"))
    End Sub

    ''' <summary>
    ''' An empty file name is refused by the import button and a missing file by the test button,
    ''' each with its own message.
    ''' </summary>
    <Fact>
    Public Sub MissingOrUnnamedFilesAreReported()
        NewDatabase()
        Dim shown As List(Of String) = OnTab(2, Sub(form)
                                                     form.ctlLAImpFile.Text = ""
                                                     form.ctlLAImpProc.PerformClick()
                                                     form.ctlLAImpFile.Text = "/tmp/fehlt.INP"
                                                     form.ctlLATest.PerformClick()
                                                 End Sub)

        Assert.Contains("Bitte geben Sie zuerst eine Importdatei an!", shown)
        Assert.Contains("Die Datei /tmp/fehlt.INP existiert nicht!", shown)
    End Sub

End Class
