' Stand-in for the Pit_COM_DLL_1 COM library (FileSystem, Dialogs, Registry). Files are found with
' "\" read as "/", the dialogs are the Windows Forms ones, the registry is Microsoft.Win32.Registry.
' Only the members LohnEx calls are here.
Option Strict Off
Imports System.IO
Imports System.Windows.Forms

Namespace Pit_COM_DLL_1

    Public Class FileSystem
        Public Function FileExists(ByVal FileName As String) As Boolean
            Return File.Exists(LocalPath(FileName))
        End Function

        ''' <summary>Part 5 is the drive and folder of the path, the only part LohnEx asks for.</summary>
        Public Function SplitPath(ByVal Part As Integer, ByVal Path As String) As String
            Return IO.Path.GetDirectoryName(LocalPath(Path))
        End Function

        ''' <summary>The value of Key in [Section] of an INI file, or "" when file, section or key is missing.</summary>
        Public Function GetIniKey(ByVal Section As String, ByVal Key As String, ByVal IniFile As String) As String
            Dim inSection As Boolean = False
            If Not File.Exists(LocalPath(IniFile)) Then Return ""
            For Each line As String In File.ReadAllLines(LocalPath(IniFile))
                line = line.Trim()
                If line.StartsWith("[") Then
                    inSection = String.Equals(line.Trim("["c, "]"c).Trim(), Section, StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso line.Contains("=") AndAlso String.Equals(line.Substring(0, line.IndexOf("="c)).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then
                    Return line.Substring(line.IndexOf("="c) + 1).Trim()
                End If
            Next
            Return ""
        End Function

        Public Sub MakeDir(ByVal Path As String)
            Directory.CreateDirectory(LocalPath(Path))
        End Sub
    End Class

    Public Class Dialogs
        ''' <summary>Filter pairs come separated by Chr(0); returns the chosen file, or "" when cancelled.</summary>
        Public Function OpenFileDialog(ByVal hWnd As Integer, ByVal Filter As String, ByVal Title As String, ByVal InitDir As String) As String
            Using dlg As New System.Windows.Forms.OpenFileDialog
                dlg.Filter = Filter.TrimEnd(ChrW(0)).Replace(ChrW(0), "|")
                dlg.Title = Title
                If Directory.Exists(LocalPath(InitDir)) Then dlg.InitialDirectory = LocalPath(InitDir)
                If dlg.ShowDialog() = DialogResult.OK Then Return dlg.FileName
            End Using
            Return ""
        End Function

        ''' <summary>Returns the file to write, or "" when cancelled.</summary>
        Public Function FileSaveDialog(Optional ByVal hWnd As Integer = 0, Optional ByVal OverwritePrompt As Boolean = False, Optional ByVal DefExt As String = "", Optional ByVal Title As String = "", Optional ByVal InitDir As String = "", Optional ByVal FileName As String = "") As String
            Using dlg As New SaveFileDialog
                dlg.OverwritePrompt = OverwritePrompt
                dlg.DefaultExt = DefExt
                dlg.Title = Title
                dlg.FileName = FileName
                If Directory.Exists(LocalPath(InitDir)) Then dlg.InitialDirectory = LocalPath(InitDir)
                If dlg.ShowDialog() = DialogResult.OK Then Return dlg.FileName
            End Using
            Return ""
        End Function
    End Class

    Public Class Registry
        ''' <summary>hKey as the Win32 constant (&amp;H80000002 = HKEY_LOCAL_MACHINE); "" when the value is missing.</summary>
        Public Function GetRegVal(ByVal hKey As Integer, ByVal SubKey As String, ByVal ValueName As String) As Object
            Dim root As Microsoft.Win32.RegistryKey = If(hKey = &H80000002, Microsoft.Win32.Registry.LocalMachine, Microsoft.Win32.Registry.CurrentUser)
            Using key As Microsoft.Win32.RegistryKey = root.OpenSubKey(SubKey, False)
                If key Is Nothing Then Return ""
                Return key.GetValue(ValueName, "")
            End Using
        End Function
    End Class

    Friend Module Paths
        Function LocalPath(ByVal path As String) As String
            Return (path & "").Replace("\"c, "/"c)
        End Function
    End Module

End Namespace
