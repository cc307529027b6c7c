' Stand-in for ADODB (Microsoft ActiveX Data Objects) over the Jet OLE DB provider, which cannot be
' had here. Connection and Recordset hand on to SQLite through Mono.Data.Sqlite: the .mdb file is an
' SQLite file. Only the members LohnEx calls are here.
Option Strict Off
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    Public Class Connection
        Friend Db As SqliteConnection

        Public Property Provider As String = ""
        Public Property ConnectionString As String = ""

        ''' <summary>
        ''' Provider is ignored in this stub, and only ConnectionString, read as a file path, picks
        ''' the database. ADO uses Provider to choose the OLE DB provider.
        ''' </summary>
        Public Sub Open()
            Db = Jet.Connect(ConnectionString)
        End Sub

        ''' <summary>
        ''' This is a Sub in this stub and returns nothing. In ADO, Connection.Execute is a function
        ''' that returns a Recordset and takes optional RecordsAffected and Options arguments.
        ''' </summary>
        Public Sub Execute(ByVal CommandText As String)
            Jet.Run(Db, CommandText)
        End Sub

        Public Sub Close()
            Db.Close()
            Db = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Reads the whole result at Open and keeps it in memory; writes go to the base table of a
    ''' single-table query, row by row through its rowid.
    ''' </summary>
    Public Class Recordset
        Private source As Object
        Private table As String
        Private types As Dictionary(Of String, String)
        Private names As New List(Of String)
        Private index As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private allRows As New List(Of Object())
        Private rows As New List(Of Object())
        Private pos As Integer
        Private filterText As String = ""
        ''' <summary>Values of the @name parameters in the query (DAO QueryDef).</summary>
        Friend ReadOnly Arguments As New Dictionary(Of String, Object)
        Protected pending As New Dictionary(Of Integer, Object)
        Protected adding As Boolean
        Protected editing As Boolean
        Protected daoRules As Boolean

        Public ReadOnly Property Fields As New Fields(Me)

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        ''' <summary>
        ''' CursorType and LockType are ignored, because every cursor here reads the whole result
        ''' into memory. RecordCount therefore gives the row count even for a forward-only cursor,
        ''' where ADO gives -1.
        ''' </summary>
        Public Sub Open(ByVal Source As Object, ByVal ActiveConnection As Object, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockOptimistic)
            Dim sql As String = Jet.Translate(CStr(Source))
            Me.source = ActiveConnection
            table = Jet.BaseTable(sql)
            If table IsNot Nothing Then sql = Regex.Replace(sql, "^\s*SELECT\s", "SELECT rowid AS [__rowid], ", RegexOptions.IgnoreCase)
            ' Calling Open on a Recordset that is already open just reloads it in this stub. ADO
            ' raises an error when Open is called on an object that is already open.
            names.Clear() : index.Clear() : allRows.Clear() : pending.Clear()
            adding = False : editing = False : filterText = ""
            Dim db As SqliteConnection = Connect()
            Try
                If table IsNot Nothing Then types = Jet.ColumnTypes(db, table)
                Using cmd As New SqliteCommand(sql, db), reader As SqliteDataReader = Jet.Bind(cmd, Arguments).ExecuteReader()
                    For i As Integer = 0 To reader.FieldCount - 1
                        names.Add(reader.GetName(i))
                        If Not index.ContainsKey(reader.GetName(i)) Then index.Add(reader.GetName(i), i)
                    Next
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        reader.GetValues(values)
                        allRows.Add(values)
                    End While
                End Using
            Finally
                Release(db)
            End Try
            rows = New List(Of Object())(allRows)
            pos = 0
        End Sub

        Public Sub Close()
            allRows.Clear() : rows.Clear() : pending.Clear()
            adding = False : editing = False
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return pos >= rows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return rows.Count
            End Get
        End Property

        Public Sub MoveNext()
            LeaveRecord()
            If EOF Then Throw New InvalidOperationException("BOF oder EOF ist True, oder der aktuelle Datensatz wurde gelöscht.")
            pos += 1
        End Sub

        ''' <summary>
        ''' On an empty recordset this only resets the position. ADO raises an error from MoveFirst
        ''' when BOF and EOF are both True.
        ''' </summary>
        Public Sub MoveFirst()
            LeaveRecord()
            pos = 0
        End Sub

        ''' <summary>
        ''' MoveLast on an empty recordset raises no error here, unlike ADO, which raises one as it
        ''' does for MoveFirst.
        ''' </summary>
        Public Sub MoveLast()
            LeaveRecord()
            pos = Math.Max(rows.Count - 1, 0)
        End Sub

        ''' <summary>Criteria such as "Fil=1 AND persnr=7" or "Algorithmus='L/VWL'"; "" shows every row.</summary>
        Public Property Filter As Object
            Get
                Return filterText
            End Get
            Set(ByVal value As Object)
                ' A FilterGroupEnum constant such as adFilterNone (0) becomes the text "0" here,
                ' which fails as a criterion. ADO clears the filter for that constant.
                LeaveRecord()
                filterText = CStr(value)
                rows = allRows.FindAll(Function(r) Matches(r, filterText))
                pos = 0
            End Set
        End Property

        Public Sub AddNew()
            LeaveRecord()
            adding = True
        End Sub

        Public Sub Update()
            If table Is Nothing Then Throw New InvalidOperationException("Die Abfrage kann nicht aktualisiert werden.")
            Dim db As SqliteConnection = Connect()
            Try
                If adding Then
                    Dim cols As New List(Of String), args As New List(Of String)
                    For Each p As KeyValuePair(Of Integer, Object) In pending
                        cols.Add("[" & names(p.Key) & "]")
                        args.Add("@p" & args.Count)
                    Next
                    Dim sql As String = "INSERT INTO [" & table & "] DEFAULT VALUES"
                    If cols.Count > 0 Then sql = "INSERT INTO [" & table & "] (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", args) & ")"
                    Jet.Run(db, sql, New List(Of Object)(pending.Values).ToArray())
                    Dim values(names.Count - 1) As Object
                    Using cmd As New SqliteCommand("SELECT rowid AS [__rowid], * FROM [" & table & "] WHERE rowid = last_insert_rowid()", db), reader As SqliteDataReader = cmd.ExecuteReader()
                        reader.Read()
                        For i As Integer = 0 To names.Count - 1
                            values(i) = reader(names(i))
                        Next
                    End Using
                    ' ADO stays on the new record; DAO returns to the one before AddNew, or stays at EOF.
                    Dim atEnd As Boolean = EOF
                    allRows.Add(values)
                    rows.Add(values)
                    If Not daoRules Then
                        pos = rows.Count - 1
                    ElseIf atEnd Then
                        pos = rows.Count
                    End If
                ElseIf pending.Count > 0 Then
                    Dim sets As New List(Of String), args As New List(Of Object)
                    For Each p As KeyValuePair(Of Integer, Object) In pending
                        sets.Add("[" & names(p.Key) & "] = @p" & args.Count)
                        args.Add(p.Value)
                    Next
                    args.Add(rows(pos)(0))
                    Jet.Run(db, "UPDATE [" & table & "] SET " & String.Join(", ", sets) & " WHERE rowid = @p" & sets.Count, args.ToArray())
                    For Each p As KeyValuePair(Of Integer, Object) In pending
                        rows(pos)(p.Key) = p.Value
                    Next
                End If
            Finally
                Release(db)
            End Try
            pending.Clear()
            adding = False : editing = False
        End Sub

        Protected Sub DeleteCurrent()
            Dim row As Object() = CurrentRow()
            Dim db As SqliteConnection = Connect()
            Try
                Jet.Run(db, "DELETE FROM [" & table & "] WHERE rowid = @p0", row(0))
            Finally
                Release(db)
            End Try
            allRows.Remove(row)
            rows.Remove(row)
            ' The deleted record stays current until a move: MoveNext goes on to the record after it.
            pos -= 1
        End Sub

        ''' <summary>Moves to the first visible row from the start that meets the criteria; False if none.</summary>
        Protected Function Find(ByVal Criteria As String) As Boolean
            Dim i As Integer = rows.FindIndex(Function(r) Matches(r, Criteria))
            If i < 0 Then Return False
            pos = i
            Return True
        End Function

        Friend Function Ordinal(ByVal Index As Object) As Integer
            Dim i As Integer
            If TypeOf Index Is String Then
                If Not Me.index.TryGetValue(CStr(Index), i) OrElse names(i) = "__rowid" Then Throw New ArgumentException("Das Element '" & CStr(Index) & "' wurde in der Auflistung nicht gefunden.")
                Return i
            End If
            i = CInt(Index) + If(table Is Nothing, 0, 1)
            If i < 0 OrElse i >= names.Count Then Throw New ArgumentException("Das Element " & CStr(Index) & " wurde in der Auflistung nicht gefunden.")
            Return i
        End Function

        Friend Function GetValue(ByVal i As Integer) As Object
            If pending.ContainsKey(i) Then Return pending(i)
            If adding Then Return DBNull.Value
            Return CurrentRow()(i)
        End Function

        Friend Sub SetValue(ByVal i As Integer, ByVal value As Object)
            If table Is Nothing Then Throw New InvalidOperationException("Die Abfrage kann nicht aktualisiert werden.")
            If Not adding Then CurrentRow()
            pending(i) = Jet.Coerce(value, types(names(i)))
        End Sub

        Protected Function CurrentRow() As Object()
            If EOF Then Throw New InvalidOperationException("BOF oder EOF ist True, oder der aktuelle Datensatz wurde gelöscht.")
            Return rows(pos)
        End Function

        Private Sub LeaveRecord()
            If Not daoRules AndAlso (adding OrElse pending.Count > 0) Then Update()
            pending.Clear()
            adding = False : editing = False
        End Sub

        Private Function Connect() As SqliteConnection
            If TypeOf source Is Connection Then Return CType(source, Connection).Db
            Return Jet.Connect(CStr(source))
        End Function

        Private Sub Release(ByVal db As SqliteConnection)
            If Not TypeOf source Is Connection Then db.Dispose()
        End Sub

        Private Function Matches(ByVal row As Object(), ByVal criteria As String) As Boolean
            If criteria Is Nothing OrElse criteria.Trim() = "" Then Return True
            ' Only comparisons joined by AND are understood in this stub, so criteria with OR or
            ' LIKE fail. An ADO Filter accepts both.
            For Each term As String In Regex.Split(criteria, "\s+AND\s+(?=(?:[^']*'[^']*')*[^']*$)", RegexOptions.IgnoreCase)
                Dim m As Match = Regex.Match(term.Trim().Trim("("c, ")"c), "^\[?([^\]=<>]+?)\]?\s*(<>|<=|>=|=|<|>)\s*(.+)$")
                If Not m.Success Then Throw New ArgumentException("Ungültiges Kriterium: " & term)
                If Not Jet.Compare(row(Ordinal(m.Groups(1).Value.Trim())), m.Groups(2).Value, m.Groups(3).Value.Trim()) Then Return False
            Next
            Return True
        End Function
    End Class

    Public Class Fields
        Private ReadOnly owner As Recordset

        Friend Sub New(ByVal owner As Recordset)
            Me.owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return New Field(owner, owner.Ordinal(Index))
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly owner As Recordset
        Private ReadOnly ordinal As Integer

        Friend Sub New(ByVal owner As Recordset, ByVal ordinal As Integer)
            Me.owner = owner
            Me.ordinal = ordinal
        End Sub

        Public Property Value As Object
            Get
                Return owner.GetValue(ordinal)
            End Get
            Set(ByVal value As Object)
                owner.SetValue(ordinal, value)
            End Set
        End Property
    End Class

End Namespace

''' <summary>What the ADODB and DAO stand-ins share: the Jet dialect on SQLite.</summary>
Friend Module Jet

    ''' <summary>Opens the file named by "Data Source=" (or a plain path); a missing file fails as Jet does.</summary>
    Function Connect(ByVal connectionString As String) As SqliteConnection
        Dim path As String = connectionString.Trim()
        Dim m As Match = Regex.Match(connectionString, "Data Source\s*=\s*([^;]+)", RegexOptions.IgnoreCase)
        If m.Success Then path = m.Groups(1).Value.Trim()
        path = path.Replace("\"c, "/"c)
        If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("Die Datei " & path & " wurde nicht gefunden.", path)
        Dim db As New SqliteConnection("Data Source=" & path & ";Version=3;")
        db.Open()
        Return db
    End Function

    ''' <summary>DELETE * FROM becomes DELETE FROM, SELECT TOP n becomes LIMIT n; the rest SQLite reads as it is.</summary>
    Function Translate(ByVal sql As String) As String
        sql = Regex.Replace(sql, "^\s*DELETE\s+\*\s+FROM\s", "DELETE FROM ", RegexOptions.IgnoreCase)
        Dim m As Match = Regex.Match(sql, "^\s*SELECT\s+TOP\s+(\d+)\s", RegexOptions.IgnoreCase)
        If m.Success Then sql = "SELECT " & sql.Substring(m.Length).Trim().TrimEnd(";"c) & " LIMIT " & m.Groups(1).Value
        If Not Regex.IsMatch(sql, "^\s*(SELECT|DELETE|UPDATE|INSERT)\s", RegexOptions.IgnoreCase) Then sql = "SELECT * FROM [" & sql.Trim() & "]"
        Return sql
    End Function

    ''' <summary>The table of a plain single-table SELECT, which can take writes; Nothing for joins and aggregates.</summary>
    Function BaseTable(ByVal sql As String) As String
        Dim m As Match = Regex.Match(sql, "^\s*SELECT\s+([^()]+?)\s+FROM\s+\[?([^\s\];]+)\]?\s*(WHERE\s|ORDER\s|;|$)", RegexOptions.IgnoreCase)
        If Not m.Success OrElse Regex.IsMatch(sql, "\s(JOIN|GROUP)\s", RegexOptions.IgnoreCase) Then Return Nothing
        Return m.Groups(2).Value
    End Function

    Function ColumnTypes(ByVal db As SqliteConnection, ByVal table As String) As Dictionary(Of String, String)
        Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Using cmd As New SqliteCommand("PRAGMA table_info([" & table & "])", db), reader As SqliteDataReader = cmd.ExecuteReader()
            While reader.Read()
                types(CStr(reader("name"))) = CStr(reader("type")).ToUpperInvariant()
            End While
        End Using
        Return types
    End Function

    Function Bind(ByVal cmd As SqliteCommand, ByVal args As Dictionary(Of String, Object)) As SqliteCommand
        For Each arg As KeyValuePair(Of String, Object) In args
            cmd.Parameters.Add(New SqliteParameter(arg.Key, arg.Value))
        Next
        Return cmd
    End Function

    Sub Run(ByVal db As SqliteConnection, ByVal sql As String, ByVal ParamArray args() As Object)
        Using cmd As New SqliteCommand(Translate(sql), db)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.Add(New SqliteParameter("@p" & i, args(i)))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Turns a value into the column's declared type, as Jet does on assignment (German culture for text).</summary>
    Function Coerce(ByVal value As Object, ByVal declared As String) As Object
        If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
        If declared.Contains("INT") Then
            If TypeOf value Is Boolean Then Return If(CBool(value), -1L, 0L)
            Return CLng(value)
        ElseIf declared.Contains("DOUBLE") OrElse declared.Contains("REAL") Then
            Return CDbl(value)
        ElseIf declared.Contains("DATE") Then
            Return CDate(value)
        ElseIf declared.Contains("BIT") Then
            Return CBool(value)
        End If
        Return CStr(value)
    End Function

    ''' <summary>One Filter or FindFirst term: text compares without case, numbers and yes/no as numbers; NULL never matches.</summary>
    Function Compare(ByVal cell As Object, ByVal op As String, ByVal literal As String) As Boolean
        If cell Is Nothing OrElse IsDBNull(cell) Then Return False
        Dim c As Integer
        If literal.StartsWith("'") Then
            c = String.Compare(CStr(cell), literal.Substring(1, literal.Length - 2).Replace("''", "'"), StringComparison.OrdinalIgnoreCase)
        ElseIf TypeOf cell Is Boolean Then
            c = If(CBool(cell), -1, 0).CompareTo(CInt(literal))
        Else
            c = CDbl(cell).CompareTo(Double.Parse(literal, Globalization.CultureInfo.InvariantCulture))
        End If
        Select Case op
            Case "=" : Return c = 0
            Case "<>" : Return c <> 0
            Case "<" : Return c < 0
            Case ">" : Return c > 0
            Case "<=" : Return c <= 0
            Case Else : Return c >= 0
        End Select
    End Function

End Module
