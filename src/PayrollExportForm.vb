' Windows form that drives the payroll export program. Each button handler checks a file-path text
' box or an option control, then hands the work to a new PayrollExporter instance or a module
' routine, so the form keeps no exporter state between clicks. The file-selection handlers read
' the last used input directory from a per-user registry key and open a file dialog there. Most
' import handlers write the chosen file's directory back to that key before importing, so the next
' dialog starts in the same folder. Test handlers run fktStImpTest against a table picked by the
' current option and show its result in a message box.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports PayrollExport.PayrollExporter


Partial Friend Class frmLohnEx1
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' WithEvents lets the Handles clause of ctlPrueflauf_Click at the end of the class bind to
	''' this button.
	''' </summary>
	Public WithEvents ctlPrueflauf As System.Windows.Forms.Button
    Public WithEvents ctlVerarbOK As System.Windows.Forms.CheckBox
	
    ''' <summary>
    ''' Runs fktStdAbrechnen with a one-letter mode chosen by two option controls: "A" when
    ''' ExKomplett is checked, otherwise "Z" when ExIRMAZ is checked. If neither is checked, nothing
    ''' is called and no message appears.
    ''' </summary>
    Private Sub ctlAbrechnen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlAbrechnen.Click
        Dim lclsLohnEx As New PayrollExporter
        If ExKomplett.Checked = True Then
            lclsLohnEx.fktStdAbrechnen("A")
        ElseIf ExIRMAZ.Checked = True Then
            lclsLohnEx.fktStdAbrechnen("Z")
        End If
    End Sub


    Private Sub ctlHeader_Click()

    End Sub


    ''' <summary>
    ''' The key is opened read-only because this handler only reads from it. On a first run with no
    ''' key, C:\TEMP becomes the start folder. If the key exists but has no LastInputDir value,
    ''' GetValue returns Nothing and CType passes Nothing on as the start directory.
    ''' </summary>
    Private Sub ctlLAImpFileSel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlLAImpFileSel.Click
        Dim mySub As RegistryKey
        Dim lastinputdir As String = ""

        mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", False)
        If mySub Is Nothing Then
            lastinputdir = "C:\TEMP"
        Else
            lastinputdir = CType(mySub.GetValue("LastInputDir"), String)
            mySub.Close()
        End If
        ' The filter holds two description/pattern pairs separated by Chr(0), INP files and all
        ' files, with a closing Chr(0). Whatever the dialog returns replaces the text box
        ' contents, which the matching import and test handlers read later.
        ctlLAImpFile.Text = UpgradeSupport.Pit_COM_DLL_1Dialogs_definst.OpenFileDialog(0, "INP Dateien (*.INP)" & Chr(0) & "*.INP" & Chr(0) & "Alle Dateien (*.*)" & Chr(0) & "*.*" & Chr(0), "Import Lohnarten", lastinputdir)
    End Sub


    ''' <summary>
    ''' The path is checked in two stages. An empty box gives a hint, and a path that does not exist
    ''' gives a message naming it. Only an existing file has its directory saved to the registry and
    ''' is then imported by fktLAImpProc.
    ''' </summary>
    Private Sub ctlLAImpProc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlLAImpProc.Click
        Dim lclsLohnEx As New PayrollExporter
        Dim mySub As RegistryKey
        Dim FilePath As String = ""

        ' Appending "" turns a Nothing Text into an empty string, so one comparison catches both
        ' Nothing and "".
        If ctlLAImpFile.Text & "" = "" Then
            MsgBox("Bitte geben Sie zuerst eine Importdatei an!", MsgBoxStyle.Information, strVersion)
            Exit Sub
        End If

        FilePath = ctlLAImpFile.Text

        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(FilePath) Then
            ' The key is opened writable so SetValue can be called, and CreateSubKey creates it on
            ' a first run when it is missing.
            mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", True)
            If mySub Is Nothing Then
                mySub = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\LohnEx")
            End If
            ' The value saved as LastInputDir is read back by every file-selection handler. It is
            ' written before the import runs, so it is kept even if the import itself fails.
            mySub.SetValue("LastInputDir", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, FilePath))
            mySub.Close()

            lclsLohnEx.fktLAImpProc(FilePath)
        Else
            MsgBox("Die Datei " & ctlLAImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' This test handler does not touch the registry. It shows whatever string fktStImpTest returns
    ''' for the ctlLAImpFile file checked against tblJalleFenportLohnarten.
    ''' </summary>
    Private Sub ctlLATest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlLATest.Click
        Dim lclsLohnEx As New PayrollExporter

        If ctlLAImpFile.Text & "" = "" Then
            MsgBox("Bitte geben Sie zuerst eine Importdatei an!", MsgBoxStyle.Information, strVersion)
            Exit Sub
        End If

        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(ctlLAImpFile.Text) Then
            MsgBox(lclsLohnEx.fktStImpTest(ctlLAImpFile.Text, "tblJalleFenportLohnarten"))
        Else
            MsgBox("Die Datei " & ctlLAImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' Dispatch depends on the exact text of ctlOutputFormat, so these strings must match the combo
    ''' box entries character for character. The first format goes through the PayrollExporter
    ''' instance with mode "S", and the other four call module routines directly. Any other text,
    ''' including an empty one, shows a hint to pick a format.
    ''' </summary>
    Private Sub ctlOutput_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlOutput.Click
        Dim lclsLohnEx As New PayrollExporter

        Select Case ctlOutputFormat.Text

            Case "Datev L&G"
                lclsLohnEx.ExportMasterData("S")

            Case "Datev LODAS"
                Call mdlLodas.fktStOutputDtvLodas()

            Case "Voks Lohn"
                Call mdlVoks.fktStOutputVoks()

            Case "Sage KHK CL"
                Call SageKhkClExport.fktStOutputSageKHKCL()

            Case "SBS"
                Call SbsExport.fktStOutputSBS()

            Case Else
                MsgBox("Bitte legen Sie ein Ausgabeformat fest!", MsgBoxStyle.Information, strVersion)
                Exit Sub
        End Select
    End Sub


    ''' <summary>
    ''' Only the second Case runs a routine, and the first Case only reports that the function is
    ''' unavailable for that format. Every other text falls into Case Else with the hint to pick a
    ''' format, including formats that ctlOutput_Click accepts.
    ''' </summary>
    Private Sub ctlSAbr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlSAbr.Click
        Select Case ctlOutputFormat.Text
            Case "Datev L&G"
                MsgBox("Die Funktion 'Schätz-Abrechnung' ist für Datev L&G nicht verfügbar.", MsgBoxStyle.Information, strVersion)

            Case "Voks Lohn"
                Call mdlVoks.fktAbrBSyncSVoks()

            Case Else
                MsgBox("Bitte legen Sie ein Ausgabeformat fest!", MsgBoxStyle.Information, strVersion)
                Exit Sub
        End Select
    End Sub


    ''' <summary>
    ''' Same registry lookup and C:\TEMP fallback as ctlLAImpFileSel_Click, but the result goes into
    ''' ctlSAbrImpFile with its own dialog title.
    ''' </summary>
    Private Sub ctlSAbrImpFileSel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlSAbrImpFileSel.Click
        Dim mySub As RegistryKey
        Dim lastinputdir As String = ""

        mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", False)
        If mySub Is Nothing Then
            lastinputdir = "C:\TEMP"
        Else
            lastinputdir = CType(mySub.GetValue("LastInputDir"), String)
            mySub.Close()
        End If
        ctlSAbrImpFile.Text = UpgradeSupport.Pit_COM_DLL_1Dialogs_definst.OpenFileDialog(0, "INP Dateien (*.INP)" & Chr(0) & "*.INP" & Chr(0) & "Alle Dateien (*.*)" & Chr(0) & "*.*" & Chr(0), "Import Schätzabrechnungsdaten", lastinputdir)
    End Sub


    ''' <summary>
    ''' Here an empty path ends the handler without a message, and the file's directory is not saved
    ''' to the registry. An existing file goes straight to fktSAbrImpProc.
    ''' </summary>
    Private Sub ctlSAbrImpProc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlSAbrImpProc.Click
        Dim lclsLohnEx As New PayrollExporter

        If ctlSAbrImpFile.Text & "" = "" Then
            Exit Sub
        End If

        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(ctlSAbrImpFile.Text) Then
            lclsLohnEx.fktSAbrImpProc(ctlSAbrImpFile.Text)
        Else
            MsgBox("Die Datei " & ctlSAbrImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' Test run for ctlSAbrImpFile against tblJalleFenportSAbr, with no registry write.
    ''' </summary>
    Private Sub ctlSAbrTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlSAbrTest.Click
        Dim lclsLohnEx As New PayrollExporter

        If ctlSAbrImpFile.Text & "" = "" Then
            MsgBox("Bitte geben Sie zuerst eine Importdatei an!", MsgBoxStyle.Information, strVersion)
            Exit Sub
        End If

        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(ctlSAbrImpFile.Text) Then
            MsgBox(lclsLohnEx.fktStImpTest(ctlSAbrImpFile.Text, "tblJalleFenportSAbr"))
        Else
            MsgBox("Die Datei " & ctlSAbrImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' Unlike the other test handlers, this one also saves the file's directory to the registry
    ''' before testing. ctlStamm1 chooses the table: tblJalleFenportStamm when checked,
    ''' tblJalleFenportLohn otherwise. This mirrors the choice between fktStImpProc and
    ''' fktLohnImpProc in ctlStImpProc_Click.
    ''' </summary>
    Private Sub ctlStammTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlStammTest.Click
        Dim lclsLohnEx As New PayrollExporter
        Dim mySub As RegistryKey
        Dim FilePath As String = ""

        If ctlStammImpFile.Text & "" = "" Then
            MsgBox("Bitte geben Sie zuerst eine Importdatei an!", MsgBoxStyle.Information, strVersion)
            Exit Sub
        End If

        FilePath = ctlStammImpFile.Text
        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(FilePath) Then
            mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", True)
            If mySub Is Nothing Then
                mySub = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\LohnEx")
            End If
            mySub.SetValue("LastInputDir", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, FilePath))
            mySub.Close()

            If ctlStamm1.Checked = True Then
                MsgBox(lclsLohnEx.fktStImpTest(FilePath, "tblJalleFenportStamm"))
            Else
                MsgBox(lclsLohnEx.fktStImpTest(FilePath, "tblJalleFenportLohn"))
            End If
        Else
            MsgBox("Die Datei " & ctlStammImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' Same pattern as the other file-selection handlers, filling ctlStdImpFile.
    ''' </summary>
    Private Sub ctlStdImpFileSel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlStdImpFileSel.Click
        Dim mySub As RegistryKey
        Dim lastinputdir As String = ""

        mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", False)
        If mySub Is Nothing Then
            lastinputdir = "C:\TEMP"
        Else
            lastinputdir = CType(mySub.GetValue("LastInputDir"), String)
            mySub.Close()
        End If
        ctlStdImpFile.Text = UpgradeSupport.Pit_COM_DLL_1Dialogs_definst.OpenFileDialog(0, "INP Dateien (*.INP)" & Chr(0) & "*.INP" & Chr(0) & "Alle Dateien (*.*)" & Chr(0) & "*.*" & Chr(0), "Import Stundendaten", lastinputdir)
    End Sub


    ''' <summary>
    ''' StdOptionOne picks between two import routines. ctlStdTest_Click uses the same option to
    ''' pick tblJalleFenportStd or tblJalleFenportStd2, so a test and a following import follow the
    ''' same option state.
    ''' </summary>
    Private Sub ctlStdImpProc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlStdImpProc.Click
        Dim lclsLohnEx As New PayrollExporter
        Dim mySub As RegistryKey
        Dim FilePath As String = ""

        If ctlStdImpFile.Text & "" = "" Then
            MsgBox("Bitte geben Sie zuerst eine Importdatei an!", MsgBoxStyle.Information, strVersion)
            Exit Sub
        End If

        FilePath = ctlStdImpFile.Text

        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(FilePath) Then
            mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", True)
            If mySub Is Nothing Then
                mySub = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\LohnEx")
            End If
            mySub.SetValue("LastInputDir", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, FilePath))
            mySub.Close()
            If StdOptionOne.Checked = True Then
                lclsLohnEx.fktStdImpProc(FilePath)
            Else
                lclsLohnEx.fktStd2ImpProc(FilePath)
            End If
        Else
            MsgBox("Die Datei " & ctlStdImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' Read-only check of ctlStdImpFile. The table is chosen by StdOptionOne in the same way as in
    ''' ctlStdImpProc_Click.
    ''' </summary>
    Private Sub ctlStdTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlStdTest.Click
        Dim lclsLohnEx As New PayrollExporter

        If ctlStdImpFile.Text & "" = "" Then
            MsgBox("Bitte geben Sie zuerst eine Importdatei an!", MsgBoxStyle.Information, strVersion)
            Exit Sub
        End If

        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(ctlStdImpFile.Text) Then
            If StdOptionOne.Checked = True Then
                MsgBox(lclsLohnEx.fktStImpTest(ctlStdImpFile.Text, "tblJalleFenportStd"))
            Else
                MsgBox(lclsLohnEx.fktStImpTest(ctlStdImpFile.Text, "tblJalleFenportStd2"))
            End If
        Else
            MsgBox("Die Datei " & ctlStdImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' No file or option from the form is passed, so the outcome depends only on what
    ''' fktStdVerarbeiten does itself.
    ''' </summary>
    Private Sub ctlStdVerarbeiten_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlStdVerarbeiten.Click
        Dim lclsLohnEx As New PayrollExporter
        lclsLohnEx.fktStdVerarbeiten()
    End Sub


    ''' <summary>
    ''' Besides reading LastInputDir, this handler saves the current year, month and output-format
    ''' texts before opening the dialog. Those three values are written every time a file is chosen
    ''' here, even if the dialog is then cancelled. The key is opened writable, and created when
    ''' missing, because of these writes. Close is called once, after the last SetValue.
    ''' </summary>
    Private Sub ctlStImpFileSel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlStImpFileSel.Click
        Dim mySub As RegistryKey
        Dim lastinputdir As String = ""

        mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", True)
        If mySub Is Nothing Then
            lastinputdir = "C:\TEMP"
        Else
            lastinputdir = CType(mySub.GetValue("LastInputDir"), String)
        End If

        If mySub Is Nothing Then
            mySub = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\LohnEx")
        End If
        mySub.SetValue("LastYear", ctlJahr.Text)
        If mySub Is Nothing Then
            mySub = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\LohnEx")
        End If
        mySub.SetValue("LastMonth", ctlMonat.Text)
        If mySub Is Nothing Then
            mySub = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\LohnEx")
        End If
        mySub.SetValue("LastInterface", ctlOutputFormat.Text)
        mySub.Close()

        ' The result goes into ctlStammImpFile, which ctlStImpProc_Click and ctlStammTest_Click
        ' both read.
        ctlStammImpFile.Text = UpgradeSupport.Pit_COM_DLL_1Dialogs_definst.OpenFileDialog(0, "INP Dateien (*.INP)" & Chr(0) & "*.INP" & Chr(0) & "Alle Dateien (*.*)" & Chr(0) & "*.*" & Chr(0), "Import Personalstammdaten", lastinputdir)

    End Sub


    ''' <summary>
    ''' ctlStamm1 decides which of two import routines receives the file, matching the table choice
    ''' in ctlStammTest_Click.
    ''' </summary>
    Private Sub ctlStImpProc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlStImpProc.Click
        Dim lclsLohnEx As New PayrollExporter
        Dim mySub As RegistryKey
        Dim FilePath As String = ""

        If ctlStammImpFile.Text & "" = "" Then
            MsgBox("Bitte geben Sie zuerst eine Importdatei an!", MsgBoxStyle.Information, strVersion)
            Exit Sub
        End If

        FilePath = ctlStammImpFile.Text
        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(FilePath) Then
            mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", True)
            If mySub Is Nothing Then
                mySub = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\LohnEx")
            End If
            mySub.SetValue("LastInputDir", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, FilePath))
            mySub.Close()
            If ctlStamm1.Checked = True Then
                lclsLohnEx.fktStImpProc(FilePath)
            Else
                lclsLohnEx.fktLohnImpProc(FilePath)
            End If
        Else
            MsgBox("Die Datei " & ctlStammImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' Same lookup pattern, filling ctlVWLImpFile for the VWL import and test handlers.
    ''' </summary>
    Private Sub ctlVWLImpFileSel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlVWLImpFileSel.Click
        Dim mySub As RegistryKey
        Dim lastinputdir As String = ""

        mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", False)
        If mySub Is Nothing Then
            lastinputdir = "C:\TEMP"
        Else
            lastinputdir = CType(mySub.GetValue("LastInputDir"), String)
            mySub.Close()
        End If
        ctlVWLImpFile.Text = UpgradeSupport.Pit_COM_DLL_1Dialogs_definst.OpenFileDialog(0, "INP Dateien (*.INP)" & Chr(0) & "*.INP" & Chr(0) & "Alle Dateien (*.*)" & Chr(0) & "*.*" & Chr(0), "Import Personalstammdaten (VWL)", lastinputdir)
    End Sub


    ''' <summary>
    ''' Same two-stage path check and registry write as the other import handlers, then
    ''' fktVWLImpProc imports the file.
    ''' </summary>
    Private Sub ctlVWLImpProc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlVWLImpProc.Click
        Dim lclsLohnEx As New PayrollExporter
        Dim mySub As RegistryKey
        Dim FilePath As String = ""

        If ctlVWLImpFile.Text & "" = "" Then
            MsgBox("Bitte geben Sie zuerst eine Importdatei an!", MsgBoxStyle.Information, strVersion)
            Exit Sub
        End If

        FilePath = ctlVWLImpFile.Text
        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(FilePath) Then
            mySub = Registry.CurrentUser.OpenSubKey("Software\\MELSARIO\LohnEx", True)
            If mySub Is Nothing Then
                mySub = Registry.CurrentUser.CreateSubKey("Software\\MELSARIO\LohnEx")
            End If
            mySub.SetValue("LastInputDir", UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.SplitPath(5, FilePath))
            mySub.Close()

            lclsLohnEx.fktVWLImpProc(FilePath)
        Else
            MsgBox("Die Datei " & ctlVWLImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' This test handler does not touch the registry.
    ''' </summary>
    Private Sub ctlVWLTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ctlVWLTest.Click
        Dim lclsLohnEx As New PayrollExporter

        If ctlVWLImpFile.Text & "" = "" Then
            MsgBox("Bitte geben Sie zuerst eine Importdatei an!", MsgBoxStyle.Information, strVersion)
            Exit Sub
        End If

        If UpgradeSupport.Pit_COM_DLL_1FileSystem_definst.FileExists(ctlVWLImpFile.Text) Then
            ' The VWL test checks against tblJalleFenportVWL, the table fktVWLImpProc fills.
            MsgBox(lclsLohnEx.fktStImpTest(ctlVWLImpFile.Text, "tblJalleFenportVWL"))
        Else
            MsgBox("Die Datei " & ctlVWLImpFile.Text & " existiert nicht!", MsgBoxStyle.Information, strVersion)
        End If
    End Sub


    ''' <summary>
    ''' SSTab1(1) indexes a control array, and SelectTab(0) shows its first page when the form
    ''' opens. fktStatus runs only when fktInit returns True. A False result ends the load handler
    ''' without a message from here.
    ''' </summary>
    Private Sub frmLohnEx1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim lclsLohnEx As New PayrollExporter

        SSTab1(1).SelectTab(0)

        If lclsLohnEx.fktInit() = True Then
            lclsLohnEx.fktStatus()
        End If

    End Sub

    Public Sub Info_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Info.Click
        Dim Index As Short = Info.GetIndex(CType(eventSender, ToolStripMenuItem))

        MsgBox("LohnEx Ver. " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision & " (C) MELSARIO EDV Systeme")

    End Sub


    ''' <summary>
    ''' Only the NoRemote result leads to a message here. Every other AutoUpdateResult ends the
    ''' handler with no message from this code.
    ''' </summary>
    Private Sub ctlUpdateCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlUpdateCheck.Click
        If AutoUpdate("LohnEx.exe", True) = PayrollExporter.AutoUpdateResult.NoRemote Then
            MsgBox("Es besteht keine Internetverbindung." + vbCr + "Die Überprüfung auf bereitstehende Updates ist nicht möglich.", MsgBoxStyle.Information, strVersion)
        End If
    End Sub

    ''' <summary>
    ''' Menu handler that calls fktSafeLog with no arguments from the form.
    ''' </summary>
    Public Sub Speichern_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Speichern.Click
        Dim Index As Short = Speichern.GetIndex(CType(eventSender, ToolStripMenuItem))

        Call fktSafeLog()

    End Sub

    Private Sub _Info_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Info_1.Click

    End Sub

    ''' <summary>
    ''' Calls fktStPruefen directly, passing nothing from the form's file boxes or options.
    ''' </summary>
    Private Sub ctlPrueflauf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlPrueflauf.Click
        Call fktStPruefen()
    End Sub

End Class
