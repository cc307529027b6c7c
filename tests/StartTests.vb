''' <summary>
''' Starts the program on a database seeded with two employees of branch 7 and checks that the main
''' form shows their count and branch once loaded, and that the start reports a missing internet
''' connection.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheCountsFromTheDatabase()
        Dim count As String = Nothing, fil As String = Nothing
        NewDatabase("INSERT INTO tblPTemp (persnr, Fil, name) VALUES (1, 7, 'Huber')",
                    "INSERT INTO tblPTemp (persnr, Fil, name) VALUES (2, 7, 'Maier')")

        Dim shown As List(Of String) = Start(
            Sub(form)
                count = form.ctlDatensätze.Text
                fil = form.ctlFil.Text
            End Sub)

        Assert.Equal("2", count)
        Assert.Equal("7", fil)
        Assert.Contains(shown, Function(s) s.StartsWith("Es besteht keine Internetverbindung."))
    End Sub

End Class
