' Stand-in for the file members of Visual Basic's run-time library that LohnEx calls (FileOpen,
' FreeFile, FileClose, EOF, Seek, FileGet, InputString, PrintLine). On a German Windows they read
' and write text in the system's ANSI code page, Windows-1252; Mono's Microsoft.VisualBasic always
' uses UTF-8, so umlauts in import files come in as U+FFFD, character counts no longer match the
' byte counts the imports rely on, and the exports write umlauts as two bytes. This module lies in
' the global namespace, so the program's unqualified calls bind to it ahead of the project import
' of Microsoft.VisualBasic. Text goes through Windows-1252, one byte a character. Only the
' overloads LohnEx calls are here.
Option Strict Off
Imports System.Collections.Generic
Imports System.IO
Imports Microsoft.VisualBasic

Public Module AnsiFiles

    Private ReadOnly Ansi As Text.Encoding = Text.Encoding.GetEncoding(1252)
    Private ReadOnly Files As New Dictionary(Of Integer, FileStream)

    ''' <summary>The lowest file number not in use.</summary>
    Public Function FreeFile() As Integer
        Dim FileNumber As Integer = 1
        Do While Files.ContainsKey(FileNumber)
            FileNumber += 1
        Loop
        Return FileNumber
    End Function

    ''' <summary>Input reads an existing file, Output creates or empties it, Binary reads and writes, creating it when missing.</summary>
    Public Sub FileOpen(ByVal FileNumber As Integer, ByVal FileName As String, ByVal Mode As OpenMode, Optional ByVal Access As OpenAccess = OpenAccess.Default, Optional ByVal Share As OpenShare = OpenShare.Default, Optional ByVal RecordLength As Integer = -1)
        If Files.ContainsKey(FileNumber) Then Throw New IOException("Datei bereits geöffnet.")
        FileName = FileName.Replace("\"c, "/"c)
        If Mode = OpenMode.Input Then
            Files(FileNumber) = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        ElseIf Mode = OpenMode.Output Then
            Files(FileNumber) = New FileStream(FileName, FileMode.Create, FileAccess.Write, FileShare.None)
        Else
            Files(FileNumber) = New FileStream(FileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
        End If
    End Sub

    ''' <summary>Closes the given files, or every open file when none is given; a number not in use is passed over.</summary>
    Public Sub FileClose(ByVal ParamArray FileNumbers() As Integer)
        If FileNumbers.Length = 0 Then FileNumbers = New List(Of Integer)(Files.Keys).ToArray()
        For Each FileNumber As Integer In FileNumbers
            If Files.ContainsKey(FileNumber) Then
                Files(FileNumber).Dispose()
                Files.Remove(FileNumber)
            End If
        Next
    End Sub

    Public Function EOF(ByVal FileNumber As Integer) As Boolean
        Return Opened(FileNumber).Position >= Opened(FileNumber).Length
    End Function

    ''' <summary>Moves to a byte position; the first byte is at 1.</summary>
    Public Sub Seek(ByVal FileNumber As Integer, ByVal Position As Long)
        Opened(FileNumber).Position = Position - 1
    End Sub

    Public Sub FileGet(ByVal FileNumber As Integer, ByRef Value As Byte)
        Dim read As Integer = Opened(FileNumber).ReadByte()
        If read < 0 Then Throw New EndOfStreamException("Einlesen hinter Dateiende.")
        Value = CByte(read)
    End Sub

    ''' <summary>The next CharCount bytes as Windows-1252 text.</summary>
    Public Function InputString(ByVal FileNumber As Integer, ByVal CharCount As Integer) As String
        Dim bytes(CharCount - 1) As Byte
        If Opened(FileNumber).Read(bytes, 0, CharCount) < CharCount Then Throw New EndOfStreamException("Einlesen hinter Dateiende.")
        Return Ansi.GetString(bytes)
    End Function

    ''' <summary>Writes the text in Windows-1252 and ends the line with CR LF.</summary>
    Public Sub PrintLine(ByVal FileNumber As Integer, ByVal Output As String)
        Dim bytes() As Byte = Ansi.GetBytes(Output & vbCrLf)
        Opened(FileNumber).Write(bytes, 0, bytes.Length)
    End Sub

    Private Function Opened(ByVal FileNumber As Integer) As FileStream
        If Not Files.ContainsKey(FileNumber) Then Throw New IOException("Dateiname oder -nummer falsch.")
        Return Files(FileNumber)
    End Function

End Module
