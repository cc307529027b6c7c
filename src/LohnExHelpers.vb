Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Module LohnExHelpers

    Public Const conStammINI As String = "tblJalleFenportStamm"
    Public Const conLohnINI As String = "tblJalleFenportLohn"
    Public Const conLAINI As String = "tblJalleFenportLohnarten"
    Public Const conStdINI As String = "tblJalleFenportStd"
    Public Const conStd2INI As String = "tblJalleFenportStd2"
    Public Const conVWLINI As String = "tblJalleFenportVWL"
    Public Const conSAbrINI As String = "tblJalleFenportSAbr"
	
    Public Const conLuGINI As String = "LuG.INI"
    Public Const conLodasINI As String = "LODAS.INI"
    Public Const conVoksINI As String = "Voks.INI"
    Public Const conKHKCLINI As String = "KHKCL.INI"
    Public Const conSBSINI As String = "SBS.INI"
	
	Public Structure RecordField
		Dim strFeld As String
		Dim varWert As Object
		Dim strTable As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Dim strTyp() As Char
	End Structure
	
	Public mdbRecord() As RecordField
	
	Public strMDBFile As String 'Pfad zur LohnEx.mdb
	Public strVersion As String

    ' Standard Input- und Output-Verzeichnisse 
    Public Const conStandardInputVerzeichnis As String = "C:\TEMP"
    Public Const conStandardOutputVerzeichnis As String = "C:\TEMP"
    Public Const conTempDirKey As String = "Software\\MELSARIO\\LohnEx"
	
	Public Const conDateValidLength As Integer = 10
	
	' MySQL-Server Updates
    Public Const conMySQLDriver1 As String = "{MySQL ODBC 5.1 Driver}"
    Public Const conMySQLServer1 As String = "mysql.updates.example"
    Public Const conMySQLDatabase1 As String = "<DATABASE_1>"
    Public Const conMySQLUser1 As String = "<DB_USER_1>"
    Public Const conMySQLPassword1 As String = "<DB_PASSWORD_1>"
    Public Const conMySQLOption1 As String = "16384"

	' MySQL-Server (PM/LohnEx)
    Public Const conMySQLDriver2 As String = "{MySQL ODBC 5.1 Driver}"
    Public Const conMySQLServer2 As String = "db2.vendor.example"
    Public Const conMySQLDatabase2 As String = "<DATABASE_2>"
    Public Const conMySQLUser2 As String = "<DB_USER_2>"
    Public Const conMySQLPassword2 As String = "<DB_PASSWORD_2>"
    Public Const conMySQLOption2 As String = "16384"

	Public Const conDBPWD As String = "<MDB_PASSWORD>"

	
	' Diverse Konstanten zur Formatierung von Datentypen
	Public Const FORMAT_LINUX As Short = 1
	Public Const FORMAT_WINDOWS As Short = 2
	Public Const FORMAT_WEBOPTI As Short = 0
	
	Public Const LEN_DOUBLE_LINUX As Short = 30
	Public Const LEN_DOUBLE_WINDOWS As Short = 85
	Public Const LEN_DOUBLE_WEBOPTI As Short = 15
	Public Const LEN_BIT_LINUX As Short = 3
	Public Const LEN_BIT_WINDOWS As Short = 1
	Public Const LEN_BIT_WEBOPTI As Short = 1
	Public Const LEN_DATE_LINUX As Short = 10
	Public Const LEN_DATE_WINDOWS As Short = 10
	Public Const LEN_DATE_WEBOPTI As Short = 10
	Public Const LEN_INTEGER_LINUX As Short = 11
	Public Const LEN_INTEGER_WINDOWS As Short = 11
	Public Const LEN_INTEGER_WEBOPTI As Short = 10
	Public Const LEN_SMALLINT_LINUX As Short = 6
	Public Const LEN_SMALLINT_WINDOWS As Short = 6
	Public Const LEN_SMALLINT_WEBOPTI As Short = 5
	Public Const LEN_BYTE_LINUX As Short = 3
	Public Const LEN_BYTE_WINDOWS As Short = 5
    Public Const LEN_BYTE_WEBOPTI As Short = 3

    Public Function fktSafeLog() As Object

        Dim nr As Integer
        Dim re As New RegExp.Engine
        Dim strLogFile As Object
        Dim rkStamm As Microsoft.Win32.RegistryKey

        Dim strVerz As String = ""

        rkStamm = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(conTempDirKey, False)
        If (rkStamm Is Nothing) Then
            strVerz = "C:\TEMP"
        Else
            strVerz = rkStamm.GetValue("LastOutputDir")
        End If
        strLogFile = Pit_COM_DLL_1Dialogs_definst.FileSaveDialog(0, False, "TXT", "LohnEx Protokoll", strVerz, "LOHNEX.TXT")

        strLogFile = re.Replace(strLogFile, "*.", "\1")

        If strLogFile & "" = "" Then
            fktSafeLog = 0
            Exit Function
        End If

        strLogFile = Trim(strLogFile)

        'Pfad abspeichern
        rkStamm = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(conTempDirKey, True)
        If rkStamm Is Nothing Then
            rkStamm = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(conTempDirKey)
        End If
        rkStamm.SetValue("LastOutputDir", Pit_COM_DLL_1FileSystem_definst.SplitPath(5, strLogFile))

        If Pit_COM_DLL_1FileSystem_definst.FileExists(strLogFile) Then
            Kill(strLogFile)
        End If
        nr = FreeFile
        FileOpen(nr, strLogFile, OpenMode.Output)
        PrintLine(nr, "Protokoll " & strVersion)
        PrintLine(nr, VB.Today & " / " & VB.TimeOfDay)
        PrintLine(nr, frmLohnEx1.ctlMsg.Text)
        FileClose(nr)
        fktSafeLog = 0

    End Function

    Public Function fktNumDot(ByVal varWert As Object, Optional ByRef varDecDigits As Object = Nothing) As String
        Dim re As New RegExp.Engine
        Dim dblWert As Double
        Dim strFormat As String
        Dim strTemp As String

        If IsNumeric(varWert) Then
            dblWert = CDbl(varWert)
        Else
            dblWert = CDbl(0)
        End If
        If IsNothing(varDecDigits) Then
            strFormat = "#.00000"
        Else
            If IsNumeric(varDecDigits) Then
                strFormat = "#." & New String("0"c, CInt(varDecDigits))
            Else
                strFormat = "#.00000"
            End If
        End If
        strTemp = re.Replace(VB6.Format(dblWert, strFormat), "[^[+-]?[:digit:],]", "")
        fktNumDot = re.Replace(strTemp, ",", ".")
    End Function

    '---------------------------------------------------------------------------------------------------------------------------------
    Function fktKW_To_Date(ByVal Jahr As Object, ByVal Woche As Object, ByVal Wochentag As Object) As Object

        Dim DatumKW1T1 As Date
        Dim Tagdiff As Long
        Dim WochentagKW1T1 As Short 'Wochentag des 1.Tages der ersten Woche im Jahr

        If Jahr > 1900 And Jahr < 2050 And Wochentag > 0 And Wochentag < 8 Then
            DatumKW1T1 = DateSerial(Jahr, 1, 1)
            WochentagKW1T1 = DatePart(Microsoft.VisualBasic.DateInterval.Weekday, DatumKW1T1, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
            If WochentagKW1T1 < 5 Then
                Tagdiff = ((Woche - 1) * 7 + Wochentag) - WochentagKW1T1
            Else
                Tagdiff = ((Woche - 1) * 7 + Wochentag) - WochentagKW1T1 + 7
            End If
            fktKW_To_Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, Tagdiff, DatumKW1T1)
            If Year(fktKW_To_Date) < Jahr Then
                'Das heisst es ist letztes Jahrn der 53.KW!
                fktKW_To_Date = Nothing
            Else
                If Year(fktKW_To_Date) > Jahr Then
                    'Das heisst es ist nächstes Jahrn der 1.KW!
                    fktKW_To_Date = Nothing
                    If Tagdiff = 371 Then
                        If WochentagKW1T1 >= 5 Then
                            fktKW_To_Date = DateSerial(Jahr, 1, 1)
                        End If
                    ElseIf Tagdiff = 372 Then
                        If WochentagKW1T1 = 5 Or WochentagKW1T1 = 6 Then
                            fktKW_To_Date = DateSerial(Jahr, 1, 2)
                        End If
                    ElseIf Tagdiff = 373 Then
                        If WochentagKW1T1 = 5 Then
                            fktKW_To_Date = DateSerial(Jahr, 1, 3)
                        End If
                    End If
                End If
            End If
        Else
            fktKW_To_Date = Nothing
        End If

    End Function

    Public Function fktMonatBeg(ByVal lngJahr As Integer, ByVal lngMonat As Integer) As Date

        fktMonatBeg = CDate("01." & lngMonat & "." & lngJahr)

    End Function

    Function fktMonatEnd(ByVal lngJahr As Integer, ByVal lngMonat As Integer) As Date

        Dim i As Short

        Select Case lngMonat
            Case 4, 6, 9, 11
                i = 30
            Case 2
                i = 28
                If lngJahr / 4 - Int(lngJahr / 4) = 0 Then
                    i = 29
                End If
                If lngJahr / 100 - Int(lngJahr / 100) = 0 Then
                    i = 28
                End If
                If lngJahr / 400 - Int(lngJahr / 400) = 0 Then
                    i = 29
                End If
            Case 1, 3, 5, 7, 8, 10, 12
                i = 31
        End Select
        fktMonatEnd = CDate(i & "." & lngMonat & "." & lngJahr)

    End Function


    Function NZ(ByVal varValue As Object, ByVal lngAternative As Long) As Long
        If (varValue & "" = "") Then
            NZ = lngAternative
        Else
            NZ = varValue
        End If
    End Function


    Function NZD(ByVal varValue As Object, ByVal dblAternative As Double) As Double
        If (varValue & "" = "") Then
            NZD = dblAternative
        Else
            NZD = varValue
        End If
    End Function


    '---------------------------------------------------------------------------------------------------------------------------------
    Public Function AutoUpdate(ByRef CommandLine As String, ByVal bolUserAction As Boolean) As Integer

        Dim strDateiName As String
        Dim strHttp As String = "ftp://updates.vendor.example/"
        Dim strHttpUser As String = "<FTP_USER>"
        Dim strHttpPwd As String = "<FTP_PASSWORD>"

        Dim intResult As Integer = 0
        Dim intResultValidate As Integer = 0
        Dim Restart As Boolean = False

        Dim strCMD As String = "&**#@!"

        Dim i As Integer = 0
        Dim j As Integer = 0

        Dim strFileRedir As String = "redir.dat"
        Dim strFileUpdate As String = "update.dat"
        Dim strRedirURL As String

        'String AssemblyName bereitstellen
        strDateiName = System.Reflection.Assembly.GetEntryAssembly.GetName.Name
        strRedirURL = strHttp & strDateiName & "/"

        CommandLine = Replace(VB.Command, strCMD, "")

        If InStr(VB.Command(), strCMD, CompareMethod.Binary) > 0 And bolUserAction = False Then
            Try
                System.IO.File.Delete(System.Windows.Forms.Application.StartupPath & "\AutoUpdate.exe")
            Catch ex As Exception
                'Angemeldet bleiben, Fehlermeldung unterdrücken
            End Try
            Process.Start("notepad.exe", My.Application.Info.DirectoryPath & "\BUILDS.TXT")
            Return intResult
        End If

        Try

            Dim objCredentials As New System.Net.NetworkCredential(strHttpUser, strHttpPwd)
            Dim objWebClient As New System.Net.WebClient
            objWebClient.Credentials = objCredentials
            Dim fStream As New IO.StreamReader(objWebClient.OpenRead(strRedirURL & strFileRedir))
            Dim strGelesen As String
            strGelesen = fStream.ReadToEnd()
            fStream.Close()

            If strGelesen <> "" Then
                Dim RedirValues() As String = Split(strGelesen, "|")

                If RedirValues(0).ToString <> "" Then
                    strHttp = RedirValues(0)
                    strHttpUser = RedirValues(1)
                    strHttpPwd = RedirValues(2)
                End If
            End If

            objWebClient.Dispose()

            Dim objCred As New System.Net.NetworkCredential(strHttpUser, strHttpPwd)

            Dim objWC As New System.Net.WebClient

            objWC.Credentials = objCred

            Dim strUpdateURL As String = strHttp & strDateiName & "/"
            Dim fS As New IO.StreamReader(objWC.OpenRead(strUpdateURL & strFileUpdate))
            Dim s As String
            s = fS.ReadToEnd()
            fS.Close()

            If s <> "" Then

                Dim UpdValues() As String = Split(s, "|")
                Dim strServerVersion() As String = Split(UpdValues(0), ".")
                Dim strLocalVersion() As String = Split(System.Windows.Forms.Application.ProductVersion, ".")

                Dim z As Integer = 1
                For a As Integer = strLocalVersion.Length - 1 To 0 Step -1
                    i = i + CInt(strLocalVersion(a)) * z
                    j = j + CInt(strServerVersion(a)) * z
                    z = z * 10
                Next
                System.Windows.Forms.Application.DoEvents()

                If j > i Then Restart = True

                If Restart Then
                    'Update on Server is validated

                    Dim strCMDTxt As String = System.Windows.Forms.Application.ExecutablePath & "|" & strUpdateURL & "|" _
                                              & strHttpUser & "|" & strHttpPwd & "|" & UpdValues(1) & "|" & strCMD & "|" & VB.Command()

                    'now update the Updater Filename!
                    objWC.DownloadFile(strUpdateURL & "AutoUpdate.exe", System.Windows.Forms.Application.StartupPath & "\AutoUpdate.exe")
                    System.Windows.Forms.Application.DoEvents()

                    ' Check permission to continue
                    intResultValidate = fktUpdPermission(0)
                    System.Windows.Forms.Application.DoEvents()

                    'Stop here if license is not valid
                    If intResultValidate > 0 Then
                        MsgBox("Update auf Version " & UpdValues(0) & " steht zur Verfügung," & vbCr & "aber Ihre Programmwartung ist abgelaufen." & vbCr & "Bitte setzen Sie sich mit dem Hersteller in Verbindung." & vbCr & "www.vendor.example", MsgBoxStyle.Information)
                    Else
                        Process.Start(System.Windows.Forms.Application.StartupPath & "\AutoUpdate.exe", strCMDTxt)
                        intResult = 1
                        MsgBox("Update auf Version " & UpdValues(0) & " wird geladen," & vbCr & "danach startet LohnEx neu." & vbCr & "Bitte haben Sie einen Augenblick Geduld.", MsgBoxStyle.Information)
                    End If

                Else
                    If bolUserAction = True Then
                        MsgBox("Ihre Programmversion " & System.Windows.Forms.Application.ProductVersion & " ist aktuell.", MsgBoxStyle.Information)
                    End If
                End If

            End If

            objWC.Dispose()

        Catch ex As Exception

            intResult = 2
            MsgBox("Das Update über das Internet konnte nicht ausgeführt werden." & vbCr & "Keine Verbindung zum Updateserver.", MsgBoxStyle.Critical)

        End Try

        Return intResult
    End Function

    Public Function fktPermission(ByVal intKDNR As Integer) As Integer
        Dim intReturn As Integer = 1
        Dim m_strKeyInfo As String = ""
        Dim m_strSN As Object
        Dim m_intStatus As Integer = 100
        Dim objReg As New Pit_COM_DLL_1.Registry
        Dim m_hashSend As Byte()
        Dim myReqStream As IO.Stream
        'HTTP Web Request
        Dim myHttpWebRequest As System.Net.HttpWebRequest
        'HTTP Web Response
        Dim myHttpWebResponse As System.Net.HttpWebResponse = Nothing
        'Automatic redirection flag
        Dim m_boolRedirection As Boolean = True
        Dim m_intTimeOut As Integer = -1
        'Messages
        'HTTP Web Response
        Dim respMessage As String
        Dim readStream As IO.Stream
        Dim respEncoding As System.Text.Encoding
        Dim responseReader As IO.StreamReader
        m_strSN = objReg.GetRegVal(&H80000002, "SOFTWARE\LohnEx", "SN") ' HKEY_LOCAL_MACHINE
        Dim m_strSNx As String

        If m_strSN & "" = "" Then
            m_strSNx = "0"
        Else
            m_strSNx = CStr(m_strSN)
        End If
        m_strKeyInfo = "sn=" & m_strSNx & "&kdnr=" & intKDNR
        'The string we are going to send to the Web Server

        'ASCII Encoding the string to send
        m_hashSend = System.Text.Encoding.ASCII.GetBytes(m_strKeyInfo)
        Try
            'Send using HTTP POST

            'Set up our Http Request
            myHttpWebRequest = DirectCast(System.Net.HttpWebRequest.Create("http://updates.vendor.example/scripts/validateLERun.php"), System.Net.HttpWebRequest)
            'Set the Method
            myHttpWebRequest.Method = "POST"
            myHttpWebRequest.Accept = "*/*"
            'Set automatic redirection flag
            myHttpWebRequest.AllowAutoRedirect = m_boolRedirection
            myHttpWebRequest.Timeout = m_intTimeOut
            'Set the Content Type
            myHttpWebRequest.ContentType = "application/x-www-form-urlencoded"
            'Set the Content Length
            myHttpWebRequest.ContentLength = m_hashSend.Length
            'Open the Request Stream
            myReqStream = myHttpWebRequest.GetRequestStream()
            'Write the data to the request stream
            myReqStream.Write(m_hashSend, 0, m_hashSend.Length)
            'Close the stream
            myReqStream.Close()
            'Try to get the HttpWebResponse; catch any error.
            Try
                myHttpWebResponse = DirectCast(myHttpWebRequest.GetResponse(), System.Net.HttpWebResponse)
                Select Case (myHttpWebResponse.StatusCode)
                    'Everything seems to be good
                    Case System.Net.HttpStatusCode.OK
                        'Use Stream object to read response
                        readStream = myHttpWebResponse.GetResponseStream()
                        respEncoding = System.Text.Encoding.UTF8
                        responseReader = New IO.StreamReader(readStream, respEncoding)
                        'Read response
                        respMessage = responseReader.ReadToEnd()
                        Select Case CStr(respMessage)
                            Case "801"
                                intReturn = 0
                            Case Else
                                m_strSN = MsgBox(respMessage, MsgBoxStyle.Critical, strVersion)
                        End Select

                    Case System.Net.HttpStatusCode.Redirect, _
                         System.Net.HttpStatusCode.Moved, _
                         System.Net.HttpStatusCode.MovedPermanently
                        m_strSN = MsgBox("Unable to read response content.  URL has moved. StatusCode={0}.", MsgBoxStyle.Critical, strVersion)
                    Case System.Net.HttpStatusCode.NotFound
                        m_strSN = MsgBox("Unable to read response content. URL not found. StatusCode={0}.", MsgBoxStyle.Critical, strVersion)
                    Case Else
                        m_strSN = MsgBox("Unable to read response content. StatusCode={0}.", MsgBoxStyle.Critical, strVersion)
                        'Response problem, unknown to us
                End Select
            Catch e As System.Net.WebException
                m_strSN = MsgBox("Unable to execute URL.", MsgBoxStyle.Critical, strVersion)
                'Fatal error, report this error to the user
            Finally
                If Not (IsNothing(myHttpWebResponse)) Then
                    myHttpWebResponse.Close()
                End If
            End Try
        Catch e As Exception
            m_strSN = MsgBox("Unable to execute URL.", MsgBoxStyle.Critical, strVersion)
            'Fatal error, report this error to the user
        End Try

        Return intReturn
    End Function

    Public Function fktUpdPermission(ByVal intKDNR As Integer) As Integer
        Dim intReturn As Integer = 1
        Dim m_strKeyInfo As String = ""
        Dim m_strSN As Object
        Dim m_intStatus As Integer = 100
        Dim objReg As New Pit_COM_DLL_1.Registry
        Dim m_hashSend As Byte()
        Dim myReqStream As IO.Stream
        'HTTP Web Request
        Dim myHttpWebRequest As System.Net.HttpWebRequest
        'HTTP Web Response
        Dim myHttpWebResponse As System.Net.HttpWebResponse = Nothing
        'Automatic redirection flag
        Dim m_boolRedirection As Boolean = True
        Dim m_intTimeOut As Integer = -1
        'Messages
        'HTTP Web Response
        Dim respMessage As String
        Dim readStream As IO.Stream
        Dim respEncoding As System.Text.Encoding
        Dim responseReader As IO.StreamReader
        m_strSN = objReg.GetRegVal(&H80000002, "SOFTWARE\LohnEx", "SN") ' HKEY_LOCAL_MACHINE
        Dim m_strSNx As String

        If m_strSN & "" = "" Then
            m_strSNx = "0"
        Else
            m_strSNx = CStr(m_strSN)
        End If
        m_strKeyInfo = "sn=" & m_strSNx & "&kdnr=" & intKDNR
        'The string we are going to send to the Web Server

        'ASCII Encoding the string to send
        m_hashSend = System.Text.Encoding.ASCII.GetBytes(m_strKeyInfo)
        Try
            'Send using HTTP POST

            'Set up our Http Request
            myHttpWebRequest = DirectCast(System.Net.HttpWebRequest.Create("http://updates.vendor.example/scripts/validateLEUpdate.php"), System.Net.HttpWebRequest)
            'Set the Method
            myHttpWebRequest.Method = "POST"
            myHttpWebRequest.Accept = "*/*"
            'Set automatic redirection flag
            myHttpWebRequest.AllowAutoRedirect = m_boolRedirection
            myHttpWebRequest.Timeout = m_intTimeOut
            'Set the Content Type
            myHttpWebRequest.ContentType = "application/x-www-form-urlencoded"
            'Set the Content Length
            myHttpWebRequest.ContentLength = m_hashSend.Length
            'Open the Request Stream
            myReqStream = myHttpWebRequest.GetRequestStream()
            'Write the data to the request stream
            myReqStream.Write(m_hashSend, 0, m_hashSend.Length)
            'Close the stream
            myReqStream.Close()
            'Try to get the HttpWebResponse; catch any error.
            Try
                myHttpWebResponse = DirectCast(myHttpWebRequest.GetResponse(), System.Net.HttpWebResponse)
                Select Case (myHttpWebResponse.StatusCode)
                    'Everything seems to be good
                    Case System.Net.HttpStatusCode.OK
                        'Use Stream object to read response
                        readStream = myHttpWebResponse.GetResponseStream()
                        respEncoding = System.Text.Encoding.UTF8
                        responseReader = New IO.StreamReader(readStream, respEncoding)
                        'Read response
                        respMessage = responseReader.ReadToEnd()
                        Select Case CStr(respMessage)
                            Case "801"
                                intReturn = 0
                            Case Else
                                m_strSN = MsgBox("Der Updateserver hat folgende Meldung zurückgegeben:" & vbCr & respMessage, MsgBoxStyle.Information, strVersion)
                        End Select

                    Case System.Net.HttpStatusCode.Redirect, _
                         System.Net.HttpStatusCode.Moved, _
                         System.Net.HttpStatusCode.MovedPermanently
                        m_strSN = MsgBox("Unable to read response content.  URL has moved. StatusCode={0}.", MsgBoxStyle.Critical, strVersion)
                    Case System.Net.HttpStatusCode.NotFound
                        m_strSN = MsgBox("Unable to read response content. URL not found. StatusCode={0}.", MsgBoxStyle.Critical, strVersion)
                    Case Else
                        m_strSN = MsgBox("Unable to read response content. StatusCode={0}.", MsgBoxStyle.Critical, strVersion)
                        'Response problem, unknown to us
                End Select
            Catch e As System.Net.WebException
                m_strSN = MsgBox("Unable to execute URL.", MsgBoxStyle.Critical, strVersion)
                'Fatal error, report this error to the user
            Finally
                If Not (IsNothing(myHttpWebResponse)) Then
                    myHttpWebResponse.Close()
                End If
            End Try
        Catch e As Exception
            m_strSN = MsgBox("Unable to execute URL.", MsgBoxStyle.Critical, strVersion)
            'Fatal error, report this error to the user
        End Try

        Return intReturn
    End Function


    Function PosHsNrInStrasse(ByVal Strasse As String) As Integer
        Dim lngLenStr As Integer
        Dim strTemp As String
        Dim i As Integer

        PosHsNrInStrasse = 0

        lngLenStr = Len(Strasse)
        For i = lngLenStr To 3 Step -1
            strTemp = Mid(Strasse, i, 1)
            If IsNumeric(strTemp) Then
                PosHsNrInStrasse = InStr(Strasse, strTemp, CompareMethod.Binary)
            End If
        Next

    End Function

    Function HsNr(ByVal Strasse As String) As String
        Dim lngPosHs As Integer
        Dim lngLenStr As Integer

        lngPosHs = PosHsNrInStrasse(Strasse)

        lngLenStr = Len(Strasse)
        If lngPosHs > 0 Then
            HsNr = VB.Right(Strasse, lngLenStr - lngPosHs + 1)
        Else
            HsNr = ""
        End If

    End Function

    Function StrName(ByVal Strasse As String) As String
        Dim lngPosHs As Integer
        Dim lngLenStr As Integer

        lngPosHs = PosHsNrInStrasse(Strasse)

        lngLenStr = Len(Strasse)

        If lngPosHs > 0 Then
            StrName = Trim(VB.Left(Strasse, lngPosHs - 1))
        Else
            StrName = Strasse
        End If

    End Function

	Function fktStPruefen() As Integer
        Dim varTemp As Object
        Dim datGeb As Date
        Dim dblKinder As Double
        Dim strMsg As String = ""
        Dim strVS As String = ""
        Dim lngTemp As Integer = 0
        Dim rs As New ADODB.Recordset
        Dim rsAux As New ADODB.Recordset
        Dim strSQL As String
        Dim lngZeroCheck, lngQSMV, lngPersNr, lngVS, lngFil As Integer

        Dim conLohnExDB As New PayrollDatabase

        On Error GoTo errLohnExExport

        lngZeroCheck = 1000
        frmLohnEx1.ctlMsg.Text = ""
        lngZeroCheck = 1001
        conLohnExDB.ConInit(strMDBFile, conDBPWD)

        strSQL = "SELECT * FROM tblPTemp;"
        lngZeroCheck = 1002
        rs.Open(strSQL, conLohnExDB.conMDB, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If rs.EOF Then
            frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Es sind keine Stammdaten zur Überprüfung vorhanden."
            rs.Close()
            fktStPruefen = 0
            Exit Function
        End If

        lngVS = 0
        Do
            ' Alle Stammsätze zählen
            lngVS = lngVS + 1
            rs.MoveNext()
            If rs.EOF Then Exit Do
        Loop

        rs.Close()
        lngZeroCheck = 1003

        
        frmLohnEx1.ProgressBar1.Maximum = lngVS
        frmLohnEx1.ProgressBar1.Value = 0
        frmLohnEx1.ProgressBar1.Visible = True
        lngVS = 0

        strSQL = "SELECT * FROM tblPTemp;"
        lngZeroCheck = 1004
        rs.Open(strSQL, conLohnExDB.conMDB, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Do


            lngZeroCheck = 1005

            '***************************************************************************
            lngPersNr = NZ(rs.Fields("persnr").Value, 0)
            If lngPersNr > 0 Then
                lngZeroCheck = 1006
                lngFil = rs.Fields("Fil").Value

                '**** Textausgabe des aktuellen Datensatzes
                lngZeroCheck = 1007

                frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Personalnummer: " & lngPersNr.ToString & " "
                System.Windows.Forms.Application.DoEvents()


                strMsg = ""

                '************************************************************************************
                '1.Prüfung Tablle Banken

                lngZeroCheck = 1008

                lngTemp = NZ(rs.Fields("BLZ").Value, 0)
                If lngTemp > 0 Then
                    strSQL = "SELECT * FROM tblBanken WHERE Bankleitzahl=" & lngTemp & ";"
                    rsAux.Open(strSQL, conLohnExDB.conMDB, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                    If rsAux.EOF Then
                        strMsg = strMsg & "Die BLZ " & lngTemp & " ist unbekannt." & vbCrLf
                    End If
                    rsAux.Close()
                Else
                    If rs.Fields("IBAN").Value & "" = "" Then
                        strMsg = strMsg & "Keine Bankverbindung angegeben." & vbCrLf
                    End If
                End If

                '************************************************************************************
                '2.Prüfung GebDatum

                lngZeroCheck = 1009

                If rs.Fields("geb").Value & "" = "" Then
                    strMsg = strMsg & "Kein Geburtsdatum angegeben." & vbCrLf
                Else
                    datGeb = rs.Fields("geb").Value
                    If Year(datGeb) > VB.Year(Now) - 19 Then
                        strMsg = strMsg & "Das Geburtsjahr " & Year(datGeb).ToString & " scheint nicht zu stimmen." & vbCrLf
                    End If
                    If Year(datGeb) < VB.Year(Now) - 70 Then
                        strMsg = strMsg & "Das Geburtsjahr " & Year(datGeb).ToString & " scheint nicht zu stimmen." & vbCrLf
                    End If
                End If

                '************************************************************************************
                '3.Prüfung Eintrittsdatum

                lngZeroCheck = 1010

                If rs.Fields("ein").Value & "" = "" Then
                    strMsg = strMsg & "Kein Eintrittsdatum angegeben." & vbCrLf
                End If


                '************************************************************************************
                '3.Prüfung Kinderfreibetrag

                lngZeroCheck = 1011

                dblKinder = NZD(rs.Fields("kinder").Value, 0)
                If dblKinder > 0 And dblKinder < 0.5 Then
                    strMsg = strMsg & "Der Kinderfreibetrag von " & Format(dblKinder, "0.00") & " ist nicht möglich." & vbCrLf
                End If

                '************************************************************************************
                '4.Prüfung RentenVersNr

                lngZeroCheck = 1012

                strVS = rs.Fields("rv_nr").Value & ""
                If strVS <> "" Then
                    If Len(strVS) = 12 Then
                        ' Prüfung der RV-Nummer
                        lngTemp = 0
                        lngQSMV = 0
                        varTemp = Mid(strVS, 1, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp) * 2)
                        Else
                            lngTemp = 1
                        End If

                        varTemp = Mid(strVS, 2, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp))
                        Else
                            lngTemp = 2
                        End If

                        varTemp = Mid(strVS, 3, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp) * 2)
                        Else
                            lngTemp = 3
                        End If

                        varTemp = Mid(strVS, 4, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp) * 5)
                        Else
                            lngTemp = 4
                        End If

                        varTemp = Mid(strVS, 5, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp) * 7)
                        Else
                            lngTemp = 5
                        End If

                        varTemp = Mid(strVS, 6, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp))
                        Else
                            lngTemp = 6
                        End If

                        varTemp = Mid(strVS, 7, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp) * 2)
                        Else
                            lngTemp = 7
                        End If

                        varTemp = Mid(strVS, 8, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp))
                        Else
                            lngTemp = 8
                        End If

                        varTemp = UCase(Mid(strVS, 9, 1))
                        lngQSMV = lngQSMV + Quersumme(Fix((Asc(varTemp) - 64) / 10) * 2)

                        lngQSMV = lngQSMV + Quersumme(Fix((Asc(varTemp) - 64) Mod 10))
                        varTemp = Mid(strVS, 10, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp) * 2)
                        Else
                            lngTemp = 10
                        End If

                        varTemp = Mid(strVS, 11, 1)
                        If IsNumeric(varTemp) Then
                            lngQSMV = lngQSMV + Quersumme(CInt(varTemp))
                        Else
                            lngTemp = 11
                        End If
                        If lngTemp > 0 Then
                            strMsg = strMsg & "Die Versicherungsnummer " & strVS & " ist nicht möglich (Stelle " & lngTemp.ToString & ")." & vbCrLf
                        Else
                            lngQSMV = lngQSMV Mod 10
                            varTemp = Mid(strVS, 12, 1)
                            If IsNumeric(varTemp) Then
                                If CInt(varTemp) <> lngQSMV Then
                                    strMsg = strMsg & "Die Versicherungsnummer " & strVS & " ist nicht möglich (Prüfziffer)." & vbCrLf
                                End If
                            Else
                                strMsg = strMsg & "Die Versicherungsnummer " & strVS & " ist nicht möglich (Stelle 12)." & vbCrLf
                            End If
                        End If
                    Else
                        strMsg = strMsg & "Die Versicherungsnummer " & strVS & " ist nicht möglich (immer 12 Stellen)." & vbCrLf

                    End If
                End If

                '************************************************************************************
                '5.Prüfung SV-Schlüssel

                lngZeroCheck = 1013

                strVS = rs.Fields("sv").Value & ""
                lngTemp = Len(strVS)
                If (lngTemp > 1) And (lngTemp < 4) Then
                    strMsg = strMsg & "Der SV-Schlüssel " & strVS & " scheint nicht zu stimmen." & vbCrLf
                End If

                '************************************************************************************
                '6.Prüfung FiNr

                lngZeroCheck = 1014

                strVS = Trim(rs.Fields("fa_nr").Value & "")
                If strVS <> "" Then
                    If IsNumeric(strVS) Then
                        lngTemp = CInt(strVS)
                        strSQL = "SELECT * FROM tblFinanzämter WHERE Feld2=" & lngTemp & ";"
                        rsAux.Open(strSQL, conLohnExDB.conMDB, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                        If rsAux.EOF Then
                            strMsg = strMsg & "Die Finanzamt-Nummer " & lngTemp & " ist unbekannt." & vbCrLf
                        End If
                        rsAux.Close()
                    Else
                        strMsg = strMsg & "Die Finanzamt-Nummer " & strVS & " ist falsch." & vbCrLf
                    End If
                Else
                    If rs.Fields("ttg").Value & "" <> "A" Then
                        strMsg = strMsg & "Keine Finanzamt-Nummer bei Tätigkeitsschlüssel " & rs.Fields("ttg").Value & " angegeben." & Chr(13) & Chr(10)
                    End If
                End If

                lngZeroCheck = 1015

                If strMsg = "" Then
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK." & vbCrLf
                Else
                    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & vbCrLf & strMsg & vbCrLf
                End If
                System.Windows.Forms.Application.DoEvents()
            End If

            lngZeroCheck = 1016

            lngVS = lngVS + 1
            frmLohnEx1.ProgressBar1.Value = lngVS


            '*****************************************************************************
            rs.MoveNext()
            If rs.EOF Then Exit Do
        Loop
        lngZeroCheck = 1017
        frmLohnEx1.ProgressBar1.Visible = False
        System.Windows.Forms.Application.DoEvents()

        lngZeroCheck = 1018
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & vbCrLf & "Überprüfung der Stammdaten abgeschlossen."


        Exit Function

errLohnExExport:
        varTemp = MsgBox("Es ist ein Fehler aufgetreten." & vbCr & Err.Description & vbCr & "Fehler-ID=" & CStr(lngZeroCheck), MsgBoxStyle.Exclamation, strVersion)

    End Function

    '---------------------------------------------------------------------------------------------------------------------------------
    Private Function Quersumme(ByVal vZahl As Object) As Long
        Dim sZahl As String
        Dim lngLen As Long
        Dim lngNum As Long
        sZahl = vZahl
        lngLen = Len(sZahl)
        Quersumme = 0
        For lngNum = 1 To lngLen
            If IsNumeric(Mid(sZahl, CInt(lngNum), 1)) Then
                Quersumme = Quersumme + Val(Mid(sZahl, CInt(lngNum), 1))
            End If
        Next lngNum
    End Function

    '---------------------------------------------------------------------------------------------------------------------------------
    Function GenerateSVNr(ByVal varSVNr As Object) As String
        Dim strSVNr As String
        Dim i, lngQsumme, mult As Integer
        Dim strSVNum As String
        Dim strSVNrNum As String

        If varSVNr & "" = "" Then
            GenerateSVNr = ""
            Exit Function
        End If
        strSVNr = varSVNr
        strSVNum = "212571212121" '(2-1-2-5-7-1-2-1-2-1-2-1) Multiplikator
        ' RV-NR normieren:
        ' Schreibweise: 12 STT MMTTJJ Buchstabe MMJJ
        ' 12 = Versicherungsnummer
        ' STT = SV-Schlüssel und Taetigkeitsschlüssel
        ' MMTTJJ = Geburtstag
        ' Buchstabe = erster Buchstabe des Vornamens aus der Tabelle 1 (z. B. A=01 ... W=23, Z=26)
        ' MMJJ = Monat und Jahr der ersten Familienversicherung
        strSVNrNum = Left(strSVNr, 8) & Format(Asc(Mid(strSVNr, 9, 1)) - 64, "00") & Mid(strSVNr, 10, 2)

        lngQsumme = 0
        For i = 1 To Len(strSVNrNum)
            'Multiplizieren je zwei Werte im Wechsel
            mult = Val(Mid(strSVNrNum, i, 1)) * Val(Mid(strSVNum, i, 1))
            '...dann die Einzelziffern der Produkte addieren
            'und Summe bilden
            lngQsumme = lngQsumme + mult \ 10 + mult Mod 10
        Next i
        GenerateSVNr = strSVNr & (lngQsumme Mod 10)
    End Function

End Module
