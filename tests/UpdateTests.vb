Imports System.Diagnostics

''' <summary>The update check, at the start and from the menu Updates, against the update server stand-in.</summary>
Public Class UpdateTests

    ''' <summary>
    ''' The returned list holds every message shown during one start: the start-up update check
    ''' comes first, then the click on the menu item, as the tests below read it with Take(2), an
    ''' index and Last.
    ''' </summary>
    Private Shared Function CheckFromTheMenu() As List(Of String)
        NewDatabase()
        Return Start(Sub(form) form.ctlUpdateCheck.PerformClick())
    End Function

    <Fact>
    Public Sub SameVersionOnTheServerIsCurrent()
        ' The server process is killed in Finally so that it stops even when an assertion fails,
        ' since the test without a server needs nothing listening in order to get the
        ' no-connection messages.
        Dim server As Process = UpdateServer("1.0.0")
        Try
            Dim shown As List(Of String) = CheckFromTheMenu()

            ' Exactly one entry means the start-up check showed nothing at equal versions and only
            ' the menu check reported the version.
            Assert.Equal({"Ihre Programmversion 1.0.0 ist aktuell."}, shown)
        Finally
            server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub NewerVersionNeedsMaintenanceTheLicenceServerRefuses()
        Dim server As Process = UpdateServer("1.0.1")
        Try
            Dim shown As List(Of String) = CheckFromTheMenu()

            ' Once at the start, once from the menu; the updater is fetched but never started.
            Dim refusal As String = "Update auf Version 1.0.1 steht zur Verfügung," & vbCr & "aber Ihre Programmwartung ist abgelaufen." & vbCr & "Bitte setzen Sie sich mit dem Hersteller in Verbindung." & vbCr & "www.vendor.example"
            ' Only the first two entries and the last are pinned: the server's returned text
            ' followed by the refusal, and the refusal again at the end.
            Assert.Equal({"Der Updateserver hat folgende Meldung zurückgegeben:" & vbCr & "Die Programmwartung ist abgelaufen.", refusal}, shown.Take(2))
            Assert.Equal(refusal, shown.Last())
            Dim updater As String = IO.Path.Combine(Windows.Forms.Application.StartupPath, "AutoUpdate.exe")
            ' The fetched updater lands in the startup folder with the content the server served;
            ' deleting it keeps it from lingering into later runs.
            Assert.Equal("Platzhalter", IO.File.ReadAllText(updater))
            IO.File.Delete(updater)
        Finally
            server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutServerTheStartAsksAndTheMenuReportsNoConnection()
        ' No UpdateServer is started here, so both checks fail to connect.
        Dim shown As List(Of String) = CheckFromTheMenu()

        ' shown(1) is the start-up question whether to run without the check; shown(0) is left
        ' unchecked.
        Assert.Equal("Es besteht keine Internetverbindung." & vbCr & "Soll das Programm ohne die Überprüfung auf bereitstehende Updates ausgeführt werden?", shown(1))
        Assert.Equal("Es besteht keine Internetverbindung." & vbCr & "Die Überprüfung auf bereitstehende Updates ist nicht möglich.", shown.Last())
    End Sub

End Class
