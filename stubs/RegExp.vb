' Stand-in for the third-party COM regular expression engine "RegExp" (Engine, EngineClass). It hands
' on to System.Text.RegularExpressions: the POSIX class [:digit:] and \1 back-references are
' read as that engine writes them; a pattern .NET cannot read leaves the text as it is.
Option Strict Off
Imports System.Text.RegularExpressions

Namespace RegExp

    Public Class Engine
        Public Function Replace(ByVal Text As String, ByVal Pattern As String, ByVal Replacement As String) As String
            Dim netPattern As String = Pattern.Replace("[:digit:]", "0-9")
            Try
                Return Regex.Replace(Text & "", netPattern, Regex.Replace(Replacement, "\\(\d)", "$$$1"))
            Catch ex As ArgumentException
                Return Text
            End Try
        End Function
    End Class

    Public Class EngineClass
        Inherits Engine
    End Class

End Namespace
