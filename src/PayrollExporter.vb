' Imports personnel master records from a fixed-width text file into the database opened from
' strMDBFile, using the field layout rows stored in tblJalleFenportStamm. The length of the file's
' first line, counted up to its first line feed, selects the layout rows whose VerRowSize matches.
' The field widths of those rows, summed for the format chosen on frmLohnEx1, must agree with that
' length. Each line is then cut into fields in LfdNr order and written into the shared mdbRecord
' array, and StammAdd and AustrittAdd are called once per line. intSchritt records the step
' reached, so ErrHandler can report where the import stopped.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class PayrollExporter

  ''' <summary>
  ''' Returns Chr(34) when every line was imported and an empty string on any abort or error.
  ''' Callers can therefore test for a non-empty result. With no As clause, the result is typed
  ''' Object.
  ''' </summary>
  Function fktStImpProc(ByVal strImpFile As String)
    'Stammdaten vom Personalstamm vom TARGET-System in tblLohnExportStamm importieren
    Dim strImpLine As Object
    Dim bytImpChar As Byte
    Dim intFeldLänge As Short
    Dim strTabelle As String
    Dim lngImpLineLength As Integer
    Dim iImpLine As Integer
    Dim intImpFile As Integer
    Dim iLine As Integer
    Dim iRow As Short
    Dim iLineCount As Integer
    Dim strSQLCmd As String
    Dim strRecTyp As String
    Dim strValue As Object
    Dim strFeld As String
    Dim aktRow As Short
    Dim intSchritt As Short
    Dim HistoryImport As Boolean
    Dim strInfoMsg As String
    Dim adoPM1 As PayrollDatabase
    Dim adoRS1 As ADODB.Recordset
    Dim PMRecordsetCount As Short
    Dim currStFormat As Short

    ' Reused for message box answers, raw field values and status codes, so its content depends on
    ' the step just run.
    Dim objRetVal As Object

    strImpLine = ""
    strValue = ""
    strTabelle = ""

    adoPM1 = New PayrollDatabase
    adoRS1 = New ADODB.Recordset
    HistoryImport = False

    On Error GoTo ErrHandler

    intSchritt = 1
    ' A positive result from ConInit ends the import with an empty result before anything is
    ' cleared or read.
    If adoPM1.ConInit(strMDBFile, "<DB_PASSWORD>") > 0 Then
      fktStImpProc = ""
      Exit Function
    End If
    intSchritt = 2
    ' Both clears run before the file is checked. An import cancelled later because of a wrong
    ' line length has still run them.
    adoPM1.StammClear()
    intSchritt = 3
    adoPM1.AustrittClear()

    frmLohnEx1.ctlDatensätze.Text = ""
    frmLohnEx1.ctlFil.Text = ""
    frmLohnEx1.ctlMsg.Text = "Verbindung zu Datenbank " & strMDBFile & " hergestellt..." & Chr(13)

    'Tabelle tblJalleFenportStamm lesen und Anzahl der Datensätze feststellen
    '--------------------------------------------------------------
    intSchritt = 4
    ' The counter is incremented before each EOF test, so n rows give n, and the minus one after
    ' the loop leaves n - 1. That value is the upper bound for ReDim mdbRecord. For example, 40
    ' rows give 39, which is slots 0 to 39. An empty table makes MoveNext fail and jumps to
    ' ErrHandler.
    PMRecordsetCount = 0
    strSQLCmd = "SELECT * FROM tblJalleFenportStamm;"
    adoRS1.Open(strSQLCmd, adoPM1.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
    Do
      PMRecordsetCount = PMRecordsetCount + 1
      adoRS1.MoveNext()
    Loop Until adoRS1.EOF
    adoRS1.Close()
    PMRecordsetCount = PMRecordsetCount - 1

    'format
    '-----------------------------------------------------
    intSchritt = 5
    ' Later checks win, so Unix overrides Windows, which overrides melvaTix. With none checked,
    ' the format stays 0.
    If frmLohnEx1.ctlFormatWebOpti.Checked = True Then currStFormat = FORMAT_WEBOPTI
    If frmLohnEx1.ctlFomatWindows.Checked = True Then currStFormat = FORMAT_WINDOWS
    If frmLohnEx1.ctlFormatUnix.Checked = True Then currStFormat = FORMAT_LINUX

    'Linienlänge des Importfiles feststellen
    'Linienlänge muss der PMRowSize entsprechen
    '--------------------------------------------------
    intSchritt = 6
    intImpFile = FreeFile()
    FileOpen(intImpFile, strImpFile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
    iLine = 1
    ' Counts bytes up to and including the first line feed. For "AB" followed by CR LF, the count
    ' goes 1, 2, 3, 4 and stops at the LF, giving 4. A file without any line feed yields its
    ' length plus one.
    Do While Not EOF(intImpFile)
      FileGet(intImpFile, bytImpChar)
      If bytImpChar = 10 Then
        Exit Do
      Else
        iLine = iLine + 1
      End If
    Loop
    FileClose(intImpFile)

    'Linienlänge der Zeile ermitteln
    'Tabelle durchgehen und die Feldlänge zusammenzählen.
    '--------------------------------------------------
    intSchritt = 7
    lngImpLineLength = 0
    iRow = 0
    intSchritt = 8
    ' The measured length is the key into the layout table, so each line length stands for one
    ' layout. If no row matches, the import ends whichever button is pressed.
    strSQLCmd = "SELECT * FROM tblJalleFenportStamm WHERE VerRowSize=" & iLine & ";"
    adoRS1.Open(strSQLCmd, adoPM1.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
    If adoRS1.EOF = True Then
      objRetVal = MsgBox("Die Zeilenlänge " & iLine & " ist nicht kompatibel zu diesem Dateiformat!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, strVersion)
      adoRS1.Close()
      adoPM1.ConClose()
      fktStImpProc = ""
      Exit Function
    End If

    Do
      ' Typed fields take a fixed width that depends on the selected format. Any other type takes
      ' its width from the Len column. Row order does not matter here because only the sum is
      ' needed.
      strRecTyp = adoRS1.Fields("Type").Value
      Select Case strRecTyp
      Case "N"
        Select Case currStFormat
        Case FORMAT_WEBOPTI 'melvaTix
          intFeldLänge = LEN_DOUBLE_WEBOPTI
        Case FORMAT_LINUX 'Unix
          intFeldLänge = LEN_DOUBLE_LINUX
        Case FORMAT_WINDOWS 'windows
          intFeldLänge = LEN_DOUBLE_WINDOWS
        End Select
      Case "B"
        Select Case currStFormat
        Case FORMAT_WEBOPTI 'melvaTix
          intFeldLänge = LEN_BIT_WEBOPTI
        Case FORMAT_LINUX 'Unix
          intFeldLänge = LEN_BIT_LINUX
        Case FORMAT_WINDOWS 'windows
          intFeldLänge = LEN_BIT_WINDOWS
        End Select
      Case "D"
        Select Case currStFormat
        Case FORMAT_WEBOPTI 'melvaTix
          intFeldLänge = LEN_DATE_WEBOPTI
        Case FORMAT_LINUX 'Unix
          intFeldLänge = LEN_DATE_LINUX
        Case FORMAT_WINDOWS 'windows
          intFeldLänge = LEN_DATE_WINDOWS
        End Select
      Case "Y"
        Select Case currStFormat
        Case FORMAT_WEBOPTI 'melvaTix
          intFeldLänge = LEN_BYTE_WEBOPTI
        Case FORMAT_LINUX 'Unix
          intFeldLänge = LEN_BYTE_LINUX
        Case FORMAT_WINDOWS 'windows
          intFeldLänge = LEN_BYTE_WINDOWS
        End Select
      Case "I"
        Select Case currStFormat
        Case FORMAT_WEBOPTI 'melvaTix
          intFeldLänge = LEN_INTEGER_WEBOPTI
        Case FORMAT_LINUX 'Unix
          intFeldLänge = LEN_INTEGER_LINUX
        Case FORMAT_WINDOWS 'windows
          intFeldLänge = LEN_INTEGER_WINDOWS
        End Select
      Case "S"
        Select Case currStFormat
        Case FORMAT_WEBOPTI 'melvaTix
          intFeldLänge = LEN_SMALLINT_WEBOPTI
        Case FORMAT_LINUX 'Unix
          intFeldLänge = LEN_SMALLINT_LINUX
        Case FORMAT_WINDOWS 'windows
          intFeldLänge = LEN_SMALLINT_WINDOWS
        End Select
      Case Else
        intFeldLänge = adoRS1.Fields("Len").Value
      End Select
      lngImpLineLength = lngImpLineLength + intFeldLänge
      iRow = iRow + 1
      adoRS1.MoveNext()
    Loop Until adoRS1.EOF
    intSchritt = 9
    adoRS1.Close()

    ' Adds the line end, which is one byte for LF or two for CR LF, so the sum is comparable with
    ' the measured count that includes the line feed.
    Select Case currStFormat
    Case FORMAT_WEBOPTI 'melvaTix
      lngImpLineLength = lngImpLineLength + 1 'Linefeed nach letzter Spalte
    Case FORMAT_LINUX 'Unix
      lngImpLineLength = lngImpLineLength + 1 'Linefeed nach letzter Spalte
    Case FORMAT_WINDOWS 'windows
      lngImpLineLength = lngImpLineLength + 2 'Carriage Return und Linefeed nach letzter Spalte
    End Select

    'Linienlänge der Tabelle prüfen
    'die Linienlänge wird aufgrund PMFormat berechnet
    '--------------------------------------------------
    intSchritt = 10
    ' Choosing OK continues with the computed length lngImpLineLength, not the measured one. Seek
    ' positions and the line count below then use the computed value.
    If iLine <> lngImpLineLength Then
      objRetVal = MsgBox("ACHTUNG: Die erwartete Zeilenlänge (" & lngImpLineLength & ") stimmt nicht mit der tatsächlichen Zeilenlänge (" & iLine & ") überein!" & Chr(13) & "BITTE ÜBERPRÜFEN SIE DAS DATEIFORMAT!", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, strVersion)
      If objRetVal = MsgBoxResult.Cancel Then
        adoPM1.ConClose()
        fktStImpProc = ""
        Exit Function
      End If
    End If

    'Linienanzahl prüfen und aufzählen
    'Linienanzahl wird aufgrund Importfile und der Linienlänge errechnet
    '--------------------------------------------------
    iLineCount = FileLen(strImpFile) / lngImpLineLength

    '=============================================================
    'DATEI EINLESEN UND DATENBANKSTRUKTUR ABFRAGEN
    '=============================================================

    intSchritt = 11
    ' iLineCount is FileLen divided by lngImpLineLength, rounded, e.g. 3000 / 300 = 10.
    intImpFile = FreeFile()
    FileOpen(intImpFile, strImpFile, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)

    intSchritt = 12
    frmLohnEx1.ProgressBar1.Maximum = iLineCount
    frmLohnEx1.ProgressBar1.Value = 0
    frmLohnEx1.ProgressBar1.Visible = True
    strInfoMsg = "Geliefertes Import-Format:" & vbNewLine

    intSchritt = 13
    Erase mdbRecord
    ' Each line overwrites the slots from 0 upward. Every line uses the same layout rows, so the
    ' same slots are refilled and none are left over from an earlier line.
    ReDim mdbRecord(PMRecordsetCount)
    iImpLine = 0
    Do While Not EOF(intImpFile)
      intSchritt = 14
      ' File positions start at 1. With a line length of 302, line index 2 starts at 2 * 302 + 1 =
      ' 605, regardless of how earlier lines were read.
      Seek(intImpFile, (iImpLine * lngImpLineLength) + 1)
      ' A last line without its line end is read up to the end of the file.
      strImpLine = InputString(intImpFile, Math.Min(lngImpLineLength, FileLen(strImpFile) - iImpLine * lngImpLineLength))
      iRow = 0
      aktRow = 1
      ' The layout is queried again for every line, this time sorted by LfdNr, because field
      ' offsets depend on that order. The key is still iLine, the measured length of the first
      ' line.
      strSQLCmd = "SELECT * FROM tblJalleFenportStamm WHERE VerRowSize=" & iLine & " ORDER BY LfdNr;"
      adoRS1.Open(strSQLCmd, adoPM1.conMDB, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
      HistoryImport = False
      Do
        objRetVal = adoRS1.Fields("Type").Value
        ' An empty Type, Zieltabelle or Contd stops the import.
        If objRetVal & "" = "" Then
          intSchritt = 15
          GoTo ErrHandler
        End If
        strRecTyp = objRetVal
        Select Case strRecTyp
        Case "N"
          Select Case currStFormat
          Case FORMAT_WEBOPTI 'melvaTix
            intFeldLänge = LEN_DOUBLE_WEBOPTI
          Case FORMAT_LINUX 'Unix
            intFeldLänge = LEN_DOUBLE_LINUX
          Case FORMAT_WINDOWS 'windows
            intFeldLänge = LEN_DOUBLE_WINDOWS
          End Select
        Case "B"
          Select Case currStFormat
          Case FORMAT_WEBOPTI 'melvaTix
            intFeldLänge = LEN_BIT_WEBOPTI
          Case FORMAT_LINUX 'Unix
            intFeldLänge = LEN_BIT_LINUX
          Case FORMAT_WINDOWS 'windows
            intFeldLänge = LEN_BIT_WINDOWS
          End Select
        Case "D"
          Select Case currStFormat
          Case FORMAT_WEBOPTI 'melvaTix
            intFeldLänge = LEN_DATE_WEBOPTI
          Case FORMAT_LINUX 'Unix
            intFeldLänge = LEN_DATE_LINUX
          Case FORMAT_WINDOWS 'windows
            intFeldLänge = LEN_DATE_WINDOWS
          End Select
        Case "Y"
          Select Case currStFormat
          Case FORMAT_WEBOPTI 'melvaTix
            intFeldLänge = LEN_BYTE_WEBOPTI
          Case FORMAT_LINUX 'Unix
            intFeldLänge = LEN_BYTE_LINUX
          Case FORMAT_WINDOWS 'windows
            intFeldLänge = LEN_BYTE_WINDOWS
          End Select
        Case "I"
          Select Case currStFormat
          Case FORMAT_WEBOPTI 'melvaTix
            intFeldLänge = LEN_INTEGER_WEBOPTI
          Case FORMAT_LINUX 'Unix
            intFeldLänge = LEN_INTEGER_LINUX
          Case FORMAT_WINDOWS 'windows
            intFeldLänge = LEN_INTEGER_WINDOWS
          End Select
        Case "S"
          Select Case currStFormat
          Case FORMAT_WEBOPTI 'melvaTix
            intFeldLänge = LEN_SMALLINT_WEBOPTI
          Case FORMAT_LINUX 'Unix
            intFeldLänge = LEN_SMALLINT_LINUX
          Case FORMAT_WINDOWS 'windows
            intFeldLänge = LEN_SMALLINT_WINDOWS
          End Select
        Case Else
          intFeldLänge = adoRS1.Fields("Len").Value
        End Select

        objRetVal = adoRS1.Fields("Zieltabelle").Value
        If objRetVal & "" = "" Then
          intSchritt = 16
          GoTo ErrHandler
        End If
        strTabelle = objRetVal

        objRetVal = adoRS1.Fields("Contd").Value
        If objRetVal & "" = "" Then
          intSchritt = 17
          GoTo ErrHandler
        End If
        strFeld = objRetVal

        intSchritt = 18
        ' Mid is 1-based, so aktRow starts at 1. Trim removes the padding of the fixed-width
        ' field.
        strValue = Trim(Mid(strImpLine, aktRow, intFeldLänge))

        intSchritt = 19
        ' Only the first line supplies the Dokument1 and Dokument2 version values. They are shown
        ' once, after that line is parsed.
        If iImpLine = 0 Then
          Select Case strFeld
          Case "Dokument1"
            strInfoMsg = strInfoMsg & "melvaTix.PM Datenbankversion: " & CStr(strValue) & vbNewLine
          Case "Dokument2"
            strInfoMsg = strInfoMsg & "melvaTix.PM Build: " & CStr(strValue) & vbNewLine
          End Select
        End If

        intSchritt = 20
        mdbRecord(iRow).strTable = strTabelle 'Table, wohin der Record gehört
        mdbRecord(iRow).strFeld = strFeld 'Name des Feldes
        mdbRecord(iRow).varWert = strValue 'Inhalt des Recordfeldes
        mdbRecord(iRow).strTyp = strRecTyp 'Recordtyp
        intSchritt = 21
        ' Moves to the next field's start. For widths 6 and 30, the first field is read at 1, the
        ' second at 7, and the next would start at 37.
        aktRow = aktRow + intFeldLänge
        iRow = iRow + 1
        intSchritt = 22
        adoRS1.MoveNext()
      Loop Until adoRS1.EOF
      intSchritt = 23
      adoRS1.Close()

      '-------------------------------------------------------------
      'Zeile in Datenbank abfüllen
      '-------------------------------------------------------------
      If iImpLine = 0 Then
        frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & strInfoMsg & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        Application.DoEvents()
      End If

      intSchritt = 24
      ' The first field in LfdNr order is shown as the personnel number.
      frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "Personalnummer: " & mdbRecord(0).varWert.ToString() & "..."

      'tblPerson, tblMitarbeiter
      '................................
      intSchritt = 25
      ' StammAdd and AustrittAdd take no arguments and are called only after mdbRecord is filled
      ' for the current line. A non-zero return becomes intSchritt, so the error message shows
      ' that code instead of a step number.
      objRetVal = adoPM1.StammAdd()
      If objRetVal <> 0 Then
        intSchritt = CShort(objRetVal)
        GoTo ErrHandler
      End If

      intSchritt = 26
      objRetVal = adoPM1.AustrittAdd()
      If objRetVal <> 0 Then
        intSchritt = CShort(objRetVal)
        GoTo ErrHandler
      End If

      '................................

      intSchritt = 27
      frmLohnEx1.ProgressBar1.Value = iImpLine
      frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & "OK" & Chr(13) & Chr(10)
      Application.DoEvents()

      iImpLine = iImpLine + 1
      ' Stops after iLineCount lines, even before EOF. With 3100 bytes and 300 per line, the
      ' rounded count is 10, so the last 100 bytes are never imported. With 3160 bytes the count
      ' is 11, and the shortened last line is read.
      If iImpLine >= iLineCount Then Exit Do
    Loop
    intSchritt = 28
    FileClose(intImpFile)

    frmLohnEx1.ctlDatensätze.Text = CStr(adoPM1.StammCount())
    frmLohnEx1.ctlFil.Text = CStr(adoPM1.StammFil())
    frmLohnEx1.ProgressBar1.Visible = False
    frmLohnEx1.ctlMsg.Text = frmLohnEx1.ctlMsg.Text & iImpLine & " Datensätze erfolgreich importiert."
    frmLohnEx1.ctlStammOK.CheckState = CheckState.Checked
    intSchritt = 29
    adoPM1.ConClose()
    ' Chr(34) is the success marker checked by callers, who compare the result with an empty
    ' string.
    fktStImpProc = Chr(34)

    Exit Function
ErrHandler:
    ' Reached from any run-time error and from the explicit jumps above. The file and the
    ' connection are closed before the step number is shown.
    FileClose(intImpFile)
    adoPM1.ConClose()
    ' intSchritt holds the last step reached, or the code returned by StammAdd or AustrittAdd.
    objRetVal = MsgBox("Ein Fehler ist aufgetreten." & Chr(13) & "Fehler-ID=" & CStr(intSchritt), MsgBoxStyle.Exclamation, strVersion)
    fktStImpProc = ""
  End Function

End Class
