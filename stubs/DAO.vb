' Stand-in for DAO (Data Access Objects) over the Jet engine, which cannot be had here. It hands on
' to SQLite through the ADODB stand-in's Recordset: the .mdb file is an SQLite file. Only the members
' LohnEx calls are here.
Option Strict Off
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace DAO

    Public Enum RecordsetTypeEnum
        dbOpenDynaset = 2
    End Enum

    Public Enum RecordsetOptionEnum
        dbSeeChanges = 512
    End Enum

    Public Enum LockTypeEnum
        dbOptimistic = 3
    End Enum

    Public Class DBEngine
        ''' <summary>Opens the database file; the connect string (password) has no meaning for SQLite.</summary>
        Public Function OpenDatabase(ByVal Name As String, ByVal Exclusive As Object, ByVal [ReadOnly] As Object, ByVal Connect As Object) As Database
            Return New Database(Jet.Connect(Name))
        End Function
    End Class

    Public Class Database
        Private ReadOnly connection As New ADODB.Connection

        Friend Sub New(ByVal db As SqliteConnection)
            connection.Db = db
        End Sub

        ''' <summary>A table name or a SELECT, read as a dynaset that takes writes.</summary>
        Public Function OpenRecordset(ByVal Name As String, ByVal Type As RecordsetTypeEnum, ByVal Options As RecordsetOptionEnum, ByVal LockEdit As LockTypeEnum) As Recordset
            Dim rs As New Recordset
            rs.Open(Name, connection)
            Return rs
        End Function

        Public Function CreateQueryDef(ByVal Name As String, ByVal SQLText As String) As QueryDef
            Return New QueryDef(connection, SQLText)
        End Function

        Public Sub Close()
            connection.Close()
        End Sub
    End Class

    ''' <summary>A query whose PARAMETERS clause declares the [names] that Parameters sets before OpenRecordset.</summary>
    Public Class QueryDef
        Private ReadOnly connection As ADODB.Connection
        Private ReadOnly sql As String
        Public ReadOnly Parameters As New Dictionary(Of String, Parameter)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal connection As ADODB.Connection, ByVal SQLText As String)
            Me.connection = connection
            Dim m As Match = Regex.Match(SQLText, "^\s*PARAMETERS\s+([^;]+);", RegexOptions.IgnoreCase)
            sql = SQLText.Substring(m.Length)
            If Not m.Success Then Return
            For Each declaration As String In m.Groups(1).Value.Split(","c)
                Dim name As String = declaration.Trim().Split(" "c)(0).Trim("["c, "]"c)
                Parameters.Add(name, New Parameter)
                sql = sql.Replace("[" & name & "]", "@" & name)
            Next
        End Sub

        Public Function OpenRecordset(ByVal Type As RecordsetTypeEnum, ByVal Options As RecordsetOptionEnum, ByVal LockEdit As LockTypeEnum) As Recordset
            Dim rs As New Recordset
            For Each p As KeyValuePair(Of String, Parameter) In Parameters
                rs.Arguments("@" & p.Key) = p.Value.Value
            Next
            rs.Open(sql, connection)
            Return rs
        End Function
    End Class

    Public Class Parameter
        Public Property Value As Object
    End Class

    ''' <summary>
    ''' A DAO dynaset: changes are kept only by Update, a move drops them, and after AddNew and Update
    ''' the record current before AddNew is current again.
    ''' </summary>
    Public Class Recordset
        Inherits ADODB.Recordset

        Public Sub New()
            daoRules = True
        End Sub

        Public Property NoMatch As Boolean

        ''' <summary>0 = none, 1 = Edit in progress, 2 = AddNew in progress.</summary>
        Public ReadOnly Property EditMode As Integer
            Get
                If adding Then Return 2
                If editing Then Return 1
                Return 0
            End Get
        End Property

        Public Sub Edit()
            CurrentRow()
            editing = True
        End Sub

        Public Sub FindFirst(ByVal Criteria As String)
            NoMatch = Not Find(Criteria)
        End Sub

        Public Overloads Sub Update(Optional ByVal UpdateType As Integer = 1, Optional ByVal Force As Boolean = False)
            MyBase.Update()
        End Sub

        Public Sub CancelUpdate()
            pending.Clear()
            adding = False : editing = False
        End Sub

        Public Sub Delete()
            DeleteCurrent()
        End Sub
    End Class

End Namespace
