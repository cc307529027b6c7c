' Test helpers: a job runs on its own STA thread, as on the program's UI thread; the program's
' message boxes are answered as a user would answer them; each test starts from a fresh database.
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
        Dim file As String = IO.Path.Combine(ProgramDir(), "JalleFenport.mdb")
        IO.File.Delete(file)
        Using db As New SqliteConnection("Data Source=" & file & ";Version=3;")
            db.Open()
            Using cmd As New SqliteCommand(IO.File.ReadAllText(IO.Path.Combine(ProgramDir(), "JalleFenport.sql")) & String.Join(";" & vbLf, statements), db)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Starts LohnEx through its own Main on an STA thread. Once its window (the default instance
    ''' frmLohnEx1) has loaded, runs the test's steps on it, then closes it. Returns the texts of the
    ''' message boxes shown; each is answered by answer(text), or with its first button (OK, Ja)
    ''' when answer is Nothing.
    ''' </summary>
    Function Start(ByVal steps As Action(Of PayrollExport.frmLohnEx1), Optional ByVal answer As Func(Of String, DialogResult) = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        Dim failure As Exception = Nothing
        Dim thread As New Thread(
            Sub()
                Dim handled As New HashSet(Of Form)
                Dim boxes As New System.Windows.Forms.Timer With {.Interval = 50}
                Dim ready As New System.Windows.Forms.Timer With {.Interval = 100}
                Dim loaded As Boolean = False
                ' The default instance the program's start will show; its own Load handler runs first.
                Dim main As PayrollExport.frmLohnEx1 = PayrollExport.My.MyProject.Forms.frmLohnEx1
                AddHandler main.Load, Sub() loaded = True
                AddHandler boxes.Tick, Sub() AnswerBoxes(handled, shown, answer)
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
                AppDomain.CurrentDomain.ExecuteAssembly(IO.Path.Combine(ProgramDir(), "LohnEx.exe"))
                boxes.Stop()
            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Throw New Exception("Der Ablauf ist mit einem Fehler beendet.", failure)
        Return shown
    End Function

    Private Sub AnswerBoxes(ByVal handled As HashSet(Of Form), ByVal shown As List(Of String), ByVal answer As Func(Of String, DialogResult))
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso handled.Add(f) Then
                Dim text As String = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                shown.Add(text)
                If answer Is Nothing Then
                    CType(f.GetType().GetField("buttons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Button())(0).PerformClick()
                Else
                    f.DialogResult = answer(text)
                    f.Close()
                End If
            End If
        Next
    End Sub

End Module
