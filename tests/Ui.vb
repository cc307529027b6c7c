' Test helpers: a job runs on its own STA thread, as on the program's UI thread; the program's
' message boxes are answered as a user would answer them; each test starts from a fresh database.
Imports System.Diagnostics
Imports System.Threading
Imports System.Windows.Forms
Imports Mono.Data.Sqlite

Friend Module Ui

    ''' <summary>The folder the program reads JalleFenport.mdb and its INI files from.</summary>
    Function ProgramDir() As String
        Return PayrollExport.My.MyProject.Application.Info.DirectoryPath
    End Function

    ''' <summary>Creates JalleFenport.mdb anew from the shipped script, then runs the given SQL on it.</summary>
    Sub NewDatabase(ParamArray statements() As String)
        Create(IO.Path.Combine(ProgramDir(), "JalleFenport.mdb"), "JalleFenport.sql", statements)
    End Sub

    ''' <summary>Creates the Voks Lohn database stand-in anew where the shipped Voks.INI names it (beside the program), then runs the given SQL on it.</summary>
    Sub NewVoksDatabase(ParamArray statements() As String)
        Create(IO.Path.Combine(ProgramDir(), "VoksLohn.mdb"), "VoksLohn.sql", statements)
    End Sub

    Private Sub Create(ByVal file As String, ByVal script As String, ByVal statements() As String)
        IO.File.Delete(file)
        Using db As New SqliteConnection("Data Source=" & file & ";Version=3;")
            db.Open()
            Using cmd As New SqliteCommand(IO.File.ReadAllText(IO.Path.Combine(ProgramDir(), script)) & String.Join(";" & vbLf, statements), db)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>The rows of a query on the program's database (or on the Voks Lohn stand-in).</summary>
    Function Rows(ByVal sql As String, Optional ByVal database As String = "JalleFenport.mdb") As List(Of Object())
        Dim result As New List(Of Object())
        Using db As New SqliteConnection("Data Source=" & IO.Path.Combine(ProgramDir(), database) & ";Version=3;")
            db.Open()
            Using cmd As New SqliteCommand(sql, db), reader As SqliteDataReader = cmd.ExecuteReader()
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    reader.GetValues(values)
                    result.Add(values)
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Writes an import file in the Windows format and code page (Windows-1252) after the layout table (tblJalleFenport...): one
    ''' line per "field=value|field=value" text, fields not named stay blank.
    ''' </summary>
    Function ImportFile(ByVal layout As String, ByVal ParamArray lines() As String) As String
        Dim widths As New Dictionary(Of String, Integer) From {{"N", 85}, {"B", 1}, {"D", 10}, {"Y", 5}, {"I", 11}, {"S", 6}}
        Dim content As New System.Text.StringBuilder
        For Each line As String In lines
            Dim values As New Dictionary(Of String, String)
            For Each pair As String In line.Split("|"c)
                values(pair.Split("="c)(0)) = pair.Split("="c)(1)
            Next
            For Each field As Object() In Rows("SELECT Type, Len, Contd FROM " & layout & " ORDER BY LfdNr")
                Dim width As Integer = If(widths.ContainsKey(CStr(field(0))), widths(CStr(field(0))), CInt(field(1)))
                content.Append((If(values.ContainsKey(CStr(field(2))), values(CStr(field(2))), "")).PadRight(width))
            Next
            content.Append(vbCrLf)
        Next
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), layout & ".INP")
        IO.File.WriteAllText(file, content.ToString(), System.Text.Encoding.GetEncoding(1252))
        Return file
    End Function

    ''' <summary>Takes the line end off the last line of an import file.</summary>
    Sub CutLastLineEnd(ByVal file As String)
        Dim bytes() As Byte = IO.File.ReadAllBytes(file)
        IO.File.WriteAllBytes(file, bytes.Take(bytes.Length - 2).ToArray())
    End Sub

    ''' <summary>
    ''' Starts LohnEx through its own Main on an STA thread. Once its window (the default instance
    ''' frmLohnEx1) has loaded, runs the test's steps on it, then closes it. Returns the texts of the
    ''' message boxes shown; each is answered by answer(text), or with its first button (OK, Ja)
    ''' when answer is Nothing.
    ''' </summary>
    Function Start(ByVal steps As Action(Of PayrollExport.frmLohnEx1), Optional ByVal answer As Func(Of String, DialogResult) = Nothing, Optional ByVal pick As String = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        Dim failure As Exception = Nothing
        Dim thread As New Thread(
            Sub()
                Dim handled As New Dictionary(Of Form, Integer)
                Dim boxes As New System.Windows.Forms.Timer With {.Interval = 50}
                Dim ready As New System.Windows.Forms.Timer With {.Interval = 100}
                Dim loaded As Boolean = False
                ' The default instance the program's start will show; its own Load handler runs first.
                Dim main As PayrollExport.frmLohnEx1 = PayrollExport.My.MyProject.Forms.frmLohnEx1
                AddHandler main.Load, Sub() loaded = True
                AddHandler PayrollExport.My.MyProject.Application.UnhandledException, Sub(sender, e) failure = e.Exception
                AddHandler boxes.Tick, Sub() AnswerBoxes(handled, shown, answer, pick)
                AddHandler ready.Tick,
                    Sub()
                        If Not loaded Then Exit Sub
                        ready.Stop()
                        Try
                            steps(main)
                        Catch ex As Exception
                            failure = ex
                        End Try
                        main.Close()
                    End Sub
                boxes.Start()
                ready.Start()
                Try
                    AppDomain.CurrentDomain.ExecuteAssembly(IO.Path.Combine(ProgramDir(), "LohnEx.exe"))
                Catch ex As Exception
                    failure = ex
                End Try
                boxes.Stop()
            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        If Not thread.Join(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("Das Programm hat nach zwei Minuten nicht geendet: " & String.Join(" | ", shown))
        If failure IsNot Nothing Then Throw New Exception("Der Ablauf ist mit einem Fehler beendet.", failure)
        Return shown
    End Function

    ''' <summary>Starts the stand-in (stubs/updateserver.py) serving update.dat with the given version; stop it with Kill.</summary>
    Function UpdateServer(ByVal version As String) As Process
        Dim root As String = IO.Path.Combine(IO.Path.GetTempPath(), "update")
        IO.Directory.CreateDirectory(IO.Path.Combine(root, "LohnEx"))
        IO.File.WriteAllText(IO.Path.Combine(root, "LohnEx", "redir.dat"), "")
        IO.File.WriteAllText(IO.Path.Combine(root, "LohnEx", "update.dat"), version & "|LohnEx.exe")
        IO.File.WriteAllText(IO.Path.Combine(root, "LohnEx", "AutoUpdate.exe"), "Platzhalter")
        Dim server As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", IO.Path.Combine(ProgramDir(), "updateserver.py") & " " & root) With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True, .RedirectStandardInput = True})
        ' Its own streams, drained: the inherited ones of the test host stall the program's windows.
        server.BeginErrorReadLine()
        server.BeginOutputReadLine()
        For i As Integer = 1 To 50
            Try
                Using ftp As New Net.Sockets.TcpClient("127.0.0.1", 21)
                    Return server
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        server.Kill()
        Throw New Exception("Der Updateserver ist nicht gestartet.")
    End Function

    ''' <summary>Starts the program, picks the Windows format and the tab (0 Allgemein to 5 Schätz-Abr.), and runs the steps there.</summary>
    Function OnTab(ByVal page As Integer, ByVal steps As Action(Of PayrollExport.frmLohnEx1), Optional ByVal answer As Func(Of String, DialogResult) = Nothing, Optional ByVal pick As String = Nothing) As List(Of String)
        Return Start(Sub(form)
                         form.ctlFomatWindows.Checked = True
                         form._SSTab1_1.SelectedIndex = page
                         steps(form)
                     End Sub, answer, pick)
    End Function

    Private Sub AnswerBoxes(ByVal handled As Dictionary(Of Form, Integer), ByVal shown As List(Of String), ByVal answer As Func(Of String, DialogResult), ByVal pick As String)
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            ' A dialog is answered on its third sighting, once its modal loop surely runs.
            If Not f.Visible Then Continue For
            handled(f) = If(handled.ContainsKey(f), handled(f), 0) + 1
            ' A file dialog still filling a large folder may miss the answer; it is answered again each second.
            If handled(f) Mod 20 <> 3 OrElse (handled(f) > 3 AndAlso f.GetType().Name <> "DialogForm") Then Continue For
            If f.GetType().Name = "DialogForm" Then
                ' A file dialog: the file name is typed in and the dialog confirmed, or cancelled without pick.
                Dim dialog As Object = Field(f, "owner")
                If handled(f) = 3 Then shown.Add(CType(dialog, FileDialog).Title)
                If pick Is Nothing Then
                    CType(Field(dialog, "cancelButton"), Button).PerformClick()
                Else
                    CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = pick
                    CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                End If
            End If
            If f.GetType().Name = "MessageBoxForm" Then
                Dim text As String = CStr(Field(f, "msgbox_text"))
                shown.Add(text)
                If answer Is Nothing Then
                    CType(Field(f, "buttons"), Button())(0).PerformClick()
                Else
                    f.DialogResult = answer(text)
                    f.Close()
                End If
            End If
        Next
    End Sub

    ''' <summary>A private field of Mono's dialog classes, searched up the class chain.</summary>
    Private Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim type As Type = target.GetType()
        Do Until type.GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) IsNot Nothing
            type = type.BaseType
        Loop
        Return type.GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(target)
    End Function

End Module
