' Starts the settlement export for the month and year shown on the main form. It builds the list
' of header field names for the chosen type: 55 fields for "A" and the single field IRMAZ for "Z".
' It then opens the temporary hours table and the wage-type table through the PayrollDatabase
' connection. If hours rows exist, it hands the connection, the hours recordset, the headers, the
' year and the month to the export routine matching the selected output format. The hours
' recordset and the connection are closed after that call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class PayrollExporter

    '--------------------------------------------------------------------------------
    ' Standardabrechnung starten
    ' * check Eingabeparameter (Jahr, Monat)
    ' * Tabellen BSync öffnen
    ' * Schnittstelle aufrufen - Abrechnung
    '
    ' Übergabe: strTyp - Typ (A = Abrechnung, Z = Mehrarbeit)
    '--------------------------------------------------------------------------------
    Public Function fktStdAbrechnen(ByVal strTyp As String) As Object
        Dim objMDB As PayrollDatabase = New PayrollDatabase
        Dim rsStdTemp As New ADODB.Recordset
        Dim rsLohnarten As New ADODB.Recordset
        Dim strStdTyp As String
        Dim strSql As String
        Dim blnStart As Boolean
        Dim objret As Object
        Dim intStdMon As Short
        Dim intStdJahr As Integer
        Dim fil, persnr As Integer
        Dim Headerfelder() As String

        ' An empty or non-numeric month means nothing has been read in yet, so the function shows
        ' a prompt and returns 0 before the database is touched.
        objret = frmLohnEx1.ctlStdInMonat.Text
        If IsNumeric(objret) = True Then
            ' Option Strict Off lets the Object convert implicitly to Short, so a numeric text
            ' outside the Short range fails here.
            intStdMon = objret
        Else
            objret = MsgBox("Bitte lesen Sie zuerst Daten ein!", MsgBoxStyle.Information, strVersion)
            Return 0
        End If

        ' The year gets the same check and early return as the month.
        objret = frmLohnEx1.ctlStdInJahr.Text
        If IsNumeric(objret) = True Then
            intStdJahr = objret
        Else
            objret = MsgBox("Bitte lesen Sie zuerst Daten ein!", MsgBoxStyle.Information, strVersion)
            Return 0
        End If

        ' The default is a one-element array holding an empty name, which is what the export
        ' routines receive for any type other than "A" or "Z".
        ReDim Headerfelder(0)
        Headerfelder(0) = ""
        Select Case strTyp
            Case Is = "A" 'Abrechnung
                ' Indices run from 0 to 54. The ANleist suffixes skip several numbers, so an index
                ' does not match its suffix; for example, index 31 holds ANleist23.
                ReDim Headerfelder(54)
                Headerfelder(0) = "AStunden"
                Headerfelder(1) = "KStunden"
                Headerfelder(2) = "UStunden"
                Headerfelder(3) = "SStunden"
                Headerfelder(4) = "FStunden"
                Headerfelder(5) = "OTStunden"
                Headerfelder(6) = "WStunden"
                Headerfelder(7) = "TStunden"
                Headerfelder(8) = "VStunden"
                Headerfelder(9) = "KWert"
                Headerfelder(10) = "LZulage"
                Headerfelder(11) = "LZulageUP"
                Headerfelder(12) = "ANleist02"
                Headerfelder(13) = "ANleist03"
                Headerfelder(14) = "ANleist04"
                Headerfelder(15) = "ANleist05"
                Headerfelder(16) = "ANleist06"
                Headerfelder(17) = "ANleist07"
                Headerfelder(18) = "ANleist08"
                Headerfelder(19) = "ANleist09"
                Headerfelder(20) = "ANleist10"
                Headerfelder(21) = "ANleist11"
                Headerfelder(22) = "ANleist12"
                Headerfelder(23) = "ANleist13"
                Headerfelder(24) = "ANleist14"
                Headerfelder(25) = "ANleist15"
                Headerfelder(26) = "ANleist16"
                Headerfelder(27) = "ANleist17"
                Headerfelder(28) = "ANleist18"
                Headerfelder(29) = "ANleist19"
                Headerfelder(30) = "ANleist20"
                Headerfelder(31) = "ANleist23"
                Headerfelder(32) = "ANleist25"
                Headerfelder(33) = "ANleist26"
                Headerfelder(34) = "ANleist27"
                Headerfelder(35) = "ANleist28"
                Headerfelder(36) = "ANleist29"
                Headerfelder(37) = "ANleist30"
                Headerfelder(38) = "ANleist31"
                Headerfelder(39) = "ANleist32"
                Headerfelder(40) = "ANleist33"
                Headerfelder(41) = "ANleist34"
                Headerfelder(42) = "ANleist35"
                Headerfelder(43) = "ANleist36"
                Headerfelder(44) = "ANleist37"
                Headerfelder(45) = "ANleist38"
                Headerfelder(46) = "ANleist39"
                Headerfelder(47) = "ANleist41"
                Headerfelder(48) = "ANleist43"
                Headerfelder(49) = "ANleist44"
                Headerfelder(50) = "ANleist45"
                Headerfelder(51) = "ANleist46"
                Headerfelder(52) = "Gehalt"
                Headerfelder(53) = "ZKonto"
                Headerfelder(54) = "LWert"
            Case Is = "Z" 'Mehrarbeit
                ReDim Headerfelder(0)
                Headerfelder(0) = "IRMAZ"
        End Select

        ' DoEvents lets the form repaint the status text before the blocking database work starts.
        frmLohnEx1.ctlMsg.Text = "Abrechnung wird gestartet..." & vbNewLine
        System.Windows.Forms.Application.DoEvents()

        ' A result above zero ends the function with an empty string before any recordset is
        ' opened.
        If objMDB.ConInit(strMDBFile, "<MDB_PASSWORD>") > 0 Then
            Return ""
        Else
            ' persönlichen Daten öffnen
            strSql = "SELECT * FROM tblStdTemp;"
            ' This recordset stays open past the dispatch below because it is passed to the export
            ' routine, and it is closed only afterwards.
            rsStdTemp.Open(strSql, objMDB.conMDB, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            strSql = "SELECT * FROM tblLohnarten;"
            rsLohnarten.Open(strSql, objMDB.conMDB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            ' EOF directly after opening means the table has no rows, so blnStart stays False and
            ' no export runs.
            If rsStdTemp.EOF = True Then
                blnStart = False
                objret = MsgBox("Es stehen keine Daten zur Abrechnung bereit." & Chr(13) & "Bitte führen Sie zuerst die Arbeitsschritte 'Einlesen' und 'Verarbeiten' aus!", MsgBoxStyle.Information, strVersion)
            Else
                blnStart = True
                ' The loop visits every row and leaves persnr and fil holding the values of the
                ' last row.
                Do
                    persnr = rsStdTemp("persnr").Value
                    fil = rsStdTemp("Fil").Value
                    rsStdTemp.MoveNext()
                Loop Until rsStdTemp.EOF = True
            End If

            ' The wage-type recordset is closed here and is not handed to any export routine.
            rsLohnarten.Close()

            If blnStart = True Then

                strStdTyp = frmLohnEx1.ctlOutputFormat.Text
                ' Matching uses the exact text of the format field. The L&G, LODAS and SBS
                ' routines get the extra argument "L", and the Voks routine does not.
                Select Case strStdTyp
                    Case Is = "Datev L&G"
                        objret = fktAbrBSyncLuG(objMDB, rsStdTemp, "L", Headerfelder, intStdJahr, intStdMon)
                    Case Is = "Datev LODAS"
                        objret = fktAbrBSyncLodas(objMDB, rsStdTemp, "L", Headerfelder, intStdJahr, intStdMon)
                    Case Is = "Voks Lohn"
                        objret = fktAbrBSyncVoks(objMDB, rsStdTemp, Headerfelder, intStdJahr, intStdMon)
                    Case Is = "SBS"
                        objret = fktAbrBSyncSBS(objMDB, rsStdTemp, "L", Headerfelder, intStdJahr, intStdMon)
                    Case Else
                        objret = MsgBox("Bitte legen Sie ein Ausgabeformat fest!", MsgBoxStyle.Information, strVersion)
                End Select
            End If

            ' The recordset is closed before the connection it uses.
            rsStdTemp.Close()

            objMDB.ConClose()

            ' 0 is also returned when there were no rows or no output format was chosen.
            Return 0
        End If

    End Function

End Class
