Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Module mdlVoks

    ''' <summary>
    ''' blnConnect True: opens the Voks Lohn database of the branch, named by the key "Datenbank" in
    ''' the branch's section of Voks.INI, and returns True; without that entry or file it shows a
    ''' message and returns False. blnConnect False: closes the database if it is open.
    ''' </summary>
    Function fktVoksConnect(ByVal lngFil As Integer, ByVal blnConnect As Boolean, ByVal lngJahr As Integer) As Boolean
        Dim varTemp As Object

        If blnConnect Then
            varTemp = Pit_COM_DLL_1FileSystem_definst.GetIniKey(VB6.Format(lngFil, "000000"), "Datenbank", My.Application.Info.DirectoryPath & "\Voks.INI")
            If varTemp & "" = "" Then
                varTemp = MsgBox("Die Voks Lohn-Datenbank für '" & VB6.Format(lngFil, "000000") & "' ist nicht festgelegt." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\Voks.INI).", MsgBoxStyle.Critical, strVersion)
                fktVoksConnect = False
            ElseIf Not Pit_COM_DLL_1FileSystem_definst.FileExists(varTemp) Then
                varTemp = MsgBox("Die Voks Lohn-Datenbank " & varTemp & " existiert nicht." & vbCr & "Bitte bearbeiten Sie die INI-Datei (" & My.Application.Info.DirectoryPath & "\Voks.INI).", MsgBoxStyle.Critical, strVersion)
                fktVoksConnect = False
            Else
                ConInitDAO(varTemp)
                fktVoksConnect = True
            End If
        Else
            If Not dbDAO Is Nothing Then
                dbDAO.Close()
                dbDAO = Nothing
            End If
            fktVoksConnect = True
        End If

    End Function

End Module
