' Shared helpers for a barcode-scanning application. They decode scanned strings into a
' structureBC record (code, lot, quantity, expiry, SSCC), keep the GS1 Application Identifier
' table on disk, and provide text-box, number, registry, sound and log utilities. Decode_Barcode
' chooses a fixed-position layout by barcode type and length or hands the text to the private
' GSI128 class, which consumes the string field by field; it then maps the code to an article code
' through the database. Decode_EAN128 instead matches the text against the module array AI, which
' Load_AICodes must fill first, writing the default table with CreaFileAI when the file is
' missing. The date and decimal text-box helpers work on each edit of the box passed in by
' inspecting the character just typed, and Write_LOG keeps a rolling file of fixed-width records.
Imports System.IO
Imports System.Text

Imports Microsoft.Win32

Module Utility

  ''' <summary>
  ''' One row of the Application Identifier table as Load_AICodes parses it. AI is the identifier
  ''' text, which may end in x or y (interpreted by Decode_EAN128), MaxLEN is the data length used
  ''' for entries without x, and Tipo is the format column. IdxCampo chooses which structureBC field
  ''' receives the value, and 0 means the value is parsed but stored nowhere.
  ''' </summary>
  Friend Structure structureAI
    Dim AI As String
    Dim MaxLEN As Integer
    Dim Tipo As String
    Dim IdxCampo As Integer
  End Structure

  ''' <summary>
  ''' Decoded result returned by Decode_EAN128 and Decode_Barcode; every field is text, so a
  ''' quantity arrives already formatted with ToString in the current culture.
  ''' </summary>
  Friend Structure structureBC
    Dim Codice As String
    Dim Lotto As String
    Dim Quantita As String
    Dim DataScadenza As String
    Dim SSCC As String
  End Structure

  ''' <summary>
  ''' Filled by Load_AICodes and scanned in order by Decode_EAN128; until a load succeeds it is
  ''' Nothing, and Decode_EAN128 then fails on its first non-blank barcode, shows the error and
  ''' returns the reset structure.
  ''' </summary>
  Friend AI() As structureAI
  Friend pBC As structureBC

  ''' <summary>
  ''' Parses one GS1-128 string by consuming it from the front: each recognised identifier is copied
  ''' into its public field, removed from mBarcode, and the parse restarts recursively on what is
  ''' left. Because every frame goes on to test the later prefixes against the shared, already
  ''' shortened mBarcode, identifiers can appear in any order. Errore is only ever set, when a
  ''' fixed-length field is too short; an unrecognised prefix simply ends the parse with the rest
  ''' unread.
  ''' </summary>
  Private Class GSI128
    'http://www.adccuk.com/downloads/adcc-downloads/en-gb/AD344_UK_Rev_5.pdf
    Public SSCC As String

    Public Prodotto As String
    Public Variante As String
    Public Lotto As String
    Public Matricola As String
    ''' <summary>
    ''' The date fields keep the 1900 value assigned in New until their identifier is read, so that
    ''' value means the date was not present.
    ''' </summary>
    Public DataProduzione As DateTime
    Public DataConfezionamento As DateTime
    Public DataScadenza As DateTime
    Public DataValidita As DateTime

    ''' <summary>
    ''' Filled from Convert.ToInt32, so only whole numbers reach this Decimal; 0 means not read.
    ''' </summary>
    Public QuantitaVariabile As Decimal
    'UNIT OF MEASURE WITH IMPLIED DECIMAL POINTS
    Public PesoNetto As Decimal
    ''' <summary>
    ''' Measure fields hold the value already divided by the implied-decimal power of ten; 0 means
    ''' not read, which is also what lets a 330x block fill PesoNetto.
    ''' </summary>
    Public LunghezzaMetri As Decimal
    Public Superficie As Decimal
    Public Volume As Decimal
    'COMMERCIAL UNITS
    Public UnitaCommerciali As Integer

    ''' <summary>
    ''' Empty after a clean decode; callers treat any non-empty text as a failure and show it.
    ''' </summary>
    Public Errore As String

    ''' <summary>
    ''' Working copy that each recognised field shortens as it is read.
    ''' </summary>
    Private mBarcode As String
    ''' <summary>
    ''' Keeps the input exactly as passed to New, unaffected by the decoding.
    ''' </summary>
    Private mBarcodeOriginale As String

    ''' <summary>
    ''' Sets every output to its not-read value; the 1900 dates are parsed from a string whose day
    ''' and month are both 01, so the result does not depend on the culture's day/month order.
    ''' </summary>
    Public Sub New()
      QuantitaVariabile = 0
      SSCC = ""
      PesoNetto = 0
      Prodotto = ""
      LunghezzaMetri = 0
      Lotto = ""
      Superficie = 0
      Matricola = ""
      DataProduzione = DateTime.Parse("01/01/1900")
      Volume = 0
      DataConfezionamento = DateTime.Parse("01/01/1900")
      DataScadenza = DateTime.Parse("01/01/1900")
      DataValidita = DateTime.Parse("01/01/1900")
      UnitaCommerciali = 0

      mBarcode = ""
      mBarcodeOriginale = ""
      Errore = ""
    End Sub

    ''' <summary>
    ''' Chains to New() so all defaults exist before DecodificaGSI128 starts filling fields; any
    ''' exception from the decoder, such as a non-numeric quantity, escapes this constructor to the
    ''' caller.
    ''' </summary>
    Public Sub New(ByVal pBarcode As String)
      Me.New()
      mBarcode = pBarcode
      mBarcodeOriginale = pBarcode
      DecodificaGSI128()
    End Sub

    ''' <summary>
    ''' Trace for 0112345678901234 + 3103001250 + 10ABC: the 01 block keeps 2345678901234 as
    ''' Prodotto and recurses on the rest. The 310 block reads decimals digit 3, so 001250 / 1000 =
    ''' 1.25 goes into PesoNetto. The 10 block finds no GS and takes ABC as Lotto. When the inner
    ''' calls return, the outer frames test the remaining prefixes against the now-empty mBarcode
    ''' and match nothing.
    ''' </summary>
    Private Sub DecodificaGSI128()
      Dim aStr() As Char
      Dim iDivisore As Integer
      Dim sNumDecimali As String
      Dim idx As Integer

      ' eliminazione dei FNC1 tra un GSI128 ed un altro
      If mBarcode.StartsWith(Chr(29)) Then
        mBarcode = mBarcode.Remove(0, 1)
      End If

      ' The 18 digits after 00 are copied as text. Fewer than 20 characters in total sets Errore
      ' and stops this level only; outer recursion levels still test the later prefixes.
      If mBarcode.StartsWith("00") Then
        ' SSCC  1 impegnativo
        ' 00 - [N]2 + SSCC [N]18 
        If mBarcode.Length >= 20 Then
          SSCC = mBarcode.Substring(2, 18)
          mBarcode = mBarcode.Remove(0, 20)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 00 non seguito da 18 caratteri"
          Exit Sub
        End If
      End If

      If mBarcode.StartsWith("01") Then
        ' CODICE PRODOTTO  1 impegnativo
        ' 01 - [N]2 + AI - COD.PRODOTTO [N]14
        If mBarcode.Length >= 16 Then
          ' The identifier is followed by 14 digits but only the 13 from index 3 are kept, so the
          ' first digit after 01 is dropped.
          Prodotto = mBarcode.Substring(3, 13)
          mBarcode = mBarcode.Remove(0, 16)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 01 non seguito da 14 caratteri"
          Exit Sub
        End If
      End If

      ' Read exactly like 01 and written to the same Prodotto field, so whichever of the two comes
      ' later in the barcode wins.
      If mBarcode.StartsWith("02") Then
        ' CODICE PRODOTTO CONTENUTO  1 impegnativo 
        ' 02 - [N]2 + [N]1 + Prodotto [N]13
        If mBarcode.Length >= 16 Then
          Prodotto = mBarcode.Substring(3, 13)
          mBarcode = mBarcode.Remove(0, 16)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 02 non seguito da 14 caratteri"
          Exit Sub
        End If
      End If

      If mBarcode.StartsWith("20") Then
        ' CODICE PRODOTTO VARIANTE  1 impegnativo
        ' 20 - [N]2 + Prodotto Variante [N]2 + ...
        If mBarcode.Length >= 4 Then
          Variante = mBarcode.Substring(2, 2)
          mBarcode = mBarcode.Remove(0, 4)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 20 non seguito da 2 caratteri"
          Exit Sub
        End If
      End If

      If mBarcode.StartsWith("11") Then
        ' DATA DI PRODUZIONE  1 Impegnativo
        ' 11 - [N]2 + DATA - AAMMGG [N]6 + ...
        If mBarcode.Length >= 8 Then
          ' Rebuilds YYMMDD as DD/MM/YY and hands it to DateTime.Parse, so the day/month order and
          ' the century of the two-digit year follow the current culture; an impossible date
          ' throws out of the decoder.
          DataProduzione = DateTime.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
          mBarcode = mBarcode.Remove(0, 8)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 11 non seguito da 6 caratteri"
          Exit Sub
        End If
      End If

      If mBarcode.StartsWith("13") Then
        ' DATA DI CONFEZIONAMENTO 1 Impegnativo
        ' 13 - [N]2 + DATA - AAMMGG [N]6 + ...
        If mBarcode.Length >= 8 Then
          ' Same DD/MM/YY reconstruction as the production date.
          DataConfezionamento = DateTime.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
          mBarcode = mBarcode.Remove(0, 8)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 13 non seguito da 6 caratteri"
          Exit Sub
        End If
      End If

      ' SCADENZA  1 impegnativo
      If mBarcode.StartsWith("15") Then
        ' 15 - [N]2 + DATA - AAMMGG [N]6 + ...
        If mBarcode.Length = 8 Then
          ' When the 15 block is the whole remaining text it is read but not removed; the later
          ' checks recognise nothing starting with 15, so mBarcode keeps it.
          DataScadenza = DateTime.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
        ElseIf mBarcode.Length >= 8 Then
          DataScadenza = DateTime.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
          mBarcode = mBarcode.Remove(0, 8)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 15 non seguito da 6 caratteri"
          Exit Sub
        End If
      End If

      ' VALIDITA'  1 impegnativo
      If mBarcode.StartsWith("17") Then
        ' 17 - [N]2 + DATA - AAMMGG [N]6 + ...
        If mBarcode.Length >= 8 Then
          ' Same DD/MM/YY reconstruction, into DataValidita.
          DataValidita = DateTime.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
          mBarcode = mBarcode.Remove(0, 8)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 17 non seguito da 6 caratteri"
          Exit Sub
        End If
      End If

      ' NETTO x NUM DECIMALI
      If mBarcode.StartsWith("310") Then
        ' 310x - [N]3 + [N]6 + ...
        sNumDecimali = ""
        iDivisore = 0
        If mBarcode.Length >= 10 Then
          iDivisore = CInt(10 ^ Convert.ToDouble(mBarcode.Substring(3, 1)))
          sNumDecimali = mBarcode.Substring(4, 6)
          PesoNetto = Convert.ToDecimal(sNumDecimali) / iDivisore
          mBarcode = mBarcode.Remove(0, 10)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 310 non seguito da 6 caratteri"
          Exit Sub
        End If
      End If

      ' LUNGHEZZA IN METRI x NUM DECIMALI
      If mBarcode.StartsWith("311") Then
        ' 311x - [N]3 + [N]6 + ...
        sNumDecimali = ""
        iDivisore = 0
        If mBarcode.Length >= 10 Then
          ' Same implied-decimal rule as 310x; 3112000150 gives 150 / 100 = 1.5 metres.
          iDivisore = CInt(10 ^ Convert.ToDouble(mBarcode.Substring(3, 1)))
          sNumDecimali = mBarcode.Substring(4, 6)
          LunghezzaMetri = Convert.ToDecimal(sNumDecimali) / iDivisore
          mBarcode = mBarcode.Remove(0, 10)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 311 non seguito da 6 caratteri"
          Exit Sub
        End If
      End If

      ' SUPERFICIE IN METRI QUADRI x NUM DECIMALI
      If mBarcode.StartsWith("314") Then
        ' 314x - [N]3 + [N]6 + ...
        sNumDecimali = ""
        iDivisore = 0
        If mBarcode.Length >= 10 Then
          ' Same rule; 3140000500 uses 10^0 = 1 and stores 500.
          iDivisore = CInt(10 ^ Convert.ToDouble(mBarcode.Substring(3, 1)))
          sNumDecimali = mBarcode.Substring(4, 6)
          Superficie = Convert.ToDecimal(sNumDecimali) / iDivisore
          mBarcode = mBarcode.Remove(0, 10)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 314 non seguito da 6 caratteri"
          Exit Sub
        End If
      End If

      ' VOLUME IN METRI CUBI x NUM DECIMALI
      If mBarcode.StartsWith("315") Then
        ' 315x -  [N]3 + [N]6 + ...
        sNumDecimali = ""
        iDivisore = 0
        If mBarcode.Length >= 10 Then
          ' Same rule; 3151012345 gives 12345 / 10 = 1234.5.
          iDivisore = CInt(10 ^ Convert.ToDouble(mBarcode.Substring(3, 1)))
          sNumDecimali = mBarcode.Substring(4, 6)
          Volume = Convert.ToDecimal(sNumDecimali) / iDivisore
          mBarcode = mBarcode.Remove(0, 10)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 315 non seguito da 6 caratteri"
          Exit Sub
        End If
      End If

      ' NETTO CON LOGISTICO x NUM DECIMALI
      If mBarcode.StartsWith("330") Then
        ' 330x - [N]3 + [N]6 + ...
        sNumDecimali = ""
        iDivisore = 0
        If mBarcode.Length >= 10 Then
          iDivisore = CInt(10 ^ Convert.ToDouble(mBarcode.Substring(3, 1)))
          sNumDecimali = mBarcode.Substring(4, 6)
          ' This writes PesoNetto only when no 310x was read before it; a 310x read after it
          ' overwrites it.
          If PesoNetto = 0 Then PesoNetto = Convert.ToDecimal(sNumDecimali) / iDivisore
          ' The 10 characters are removed whether or not PesoNetto was written, so parsing
          ' continues past this block.
          mBarcode = mBarcode.Remove(0, 10)
          DecodificaGSI128()
        Else
          Errore = "Prefisso 330 non seguito da 6 caratteri"
          Exit Sub
        End If
      End If

      ' NUMERO DI LOTTO  3 impegnativo
      ' 10 - ALPHANUMERIC UP TO 20 CHARS VARIABLE LENGTH [AN]20 + FNC1 (if not the last data field in the barcode message)	 1-5
      If mBarcode.StartsWith("10") Then
        ' 10 - [N]2 + [AN]20 + ...
        If mBarcode.Length >= 2 Then
          aStr = mBarcode.ToCharArray
          ' The first GS anywhere in the remaining text ends the lot; the lot and that GS are
          ' removed, and decoding continues on what follows.
          idx = Array.IndexOf(aStr, Chr(29), 0, aStr.Length)
          If idx > -1 Then
            Lotto = mBarcode.Substring(2, idx - 2)
            mBarcode = mBarcode.Remove(0, idx + 1)
            DecodificaGSI128()
          ElseIf mBarcode.Length = 15 Then
            Lotto = mBarcode.Substring(2, 8)
            mBarcode = ""
          Else
            Lotto = mBarcode.Substring(2)
            mBarcode = ""
          End If
        Else
          Errore = "Prefisso 10 non seguito da caratteri corretti"
          Exit Sub
        End If
      End If

      ' MATRICOLA  2 impegnativo
      ' 21 - ALPHANUMERIC UP TO 20 CHARS VARIABLE LENGTH [AN]20 + FNC1 (if not the last data field in the barcode message)	1-5

      If mBarcode.StartsWith("21") Then
        ' 21 - [N]2 + [AN]20 + ...
        If mBarcode.Length >= 2 Then
          aStr = mBarcode.ToCharArray
          idx = Array.IndexOf(aStr, Chr(29), 0, aStr.Length)
          ' Same GS-terminated handling as the lot but without the 15-character case; with no GS
          ' the serial runs to the end of the barcode.
          If idx > -1 Then
            Matricola = mBarcode.Substring(2, idx - 2)
            mBarcode = mBarcode.Remove(0, idx + 1)
            DecodificaGSI128()
          Else
            Matricola = mBarcode.Substring(2)
            mBarcode = ""
          End If
        Else
          Errore = "Prefisso 21 non seguito da caratteri corretti"
          Exit Sub
        End If
      End If


      ' QUANTITA' VARIABILE FISSA PER TUTTE LE UC CONTENUTE Nel Barcode
      If mBarcode.StartsWith("30") Then
        ' 30 VARIABLE QUANTITY ALPHANUMERIC UP TO 8 CHARS VARIABLE LENGTH	[N]8 + FNC1 (if not the last data field in the barcode message)	1-9
        ' 30 - [N]2 + [N]8 + ...
        If mBarcode.Length >= 2 Then
          aStr = mBarcode.ToCharArray
          idx = Array.IndexOf(aStr, Chr(29), 0, aStr.Length)
          If idx > -1 Then
            ' The text up to the GS must be an integer for Convert.ToInt32, or the exception
            ' leaves the decoder; 30, then 12, then GS stores 12.
            QuantitaVariabile = Convert.ToInt32(mBarcode.Substring(2, idx - 2))
            mBarcode = mBarcode.Remove(0, idx + 1)
            DecodificaGSI128()
          Else
            QuantitaVariabile = Convert.ToInt32(mBarcode.Substring(2))
            mBarcode = ""
          End If
        Else
          Errore = "Prefisso 30 non seguito da caratteri corretti"
          Exit Sub
        End If
      End If

      If mBarcode.StartsWith("37") Then
        ' 37 - [N]2 + [N]...8 + ...
        ' NUMERO DI UNITA'COMMERCIALI SENZA INDICAZIONE DEL TIPO DI UNITA'
        If mBarcode.Length >= 2 Then
          aStr = mBarcode.ToCharArray
          idx = Array.IndexOf(aStr, Chr(29), 0, aStr.Length)
          If idx > -1 Then
            ' Same GS-terminated integer reading as AI 30, into UnitaCommerciali.
            UnitaCommerciali = Convert.ToInt32(mBarcode.Substring(2, idx - 2))
            mBarcode = mBarcode.Remove(0, idx + 1)
            DecodificaGSI128()
          Else
            UnitaCommerciali = Convert.ToInt32(mBarcode.Substring(2))
            mBarcode = ""
          End If
        Else
          Errore = "Prefisso 37 non seguito da caratteri corretti"
          Exit Sub
        End If
      End If

      If mBarcode.StartsWith("90") Then
        ' 90 - [N]2 + [AN]30 + ...
        ' PRODOTTO INFORMAZIONI AGGIUNTIVE PER INTERMEDIARI
        If mBarcode.Length >= 2 Then
          aStr = mBarcode.ToCharArray
          idx = Array.IndexOf(aStr, Chr(29), 0, aStr.Length)
          If idx > -1 Then
            ' The free text after 90 replaces Prodotto, overriding any value read earlier from 01
            ' or 02.
            Prodotto = mBarcode.Substring(2, idx - 2)
            mBarcode = mBarcode.Remove(0, idx + 1)
            DecodificaGSI128()
          Else
            Prodotto = mBarcode.Substring(2)
            mBarcode = ""
          End If
        Else
          Errore = "Prefisso 90 non seguito da caratteri corretti"
          Exit Sub
        End If
      End If


    End Sub
  End Class

  ''' <summary>
  ''' Builds the module array AI from the table file, creating the default table first when the file
  ''' is absent. Each line is fixed-width: columns 0-3 hold the identifier, 4-5 MaxLEN, 6-11 Tipo
  ''' and 12 IdxCampo, so "10  20A     2" gives AI 10, MaxLEN 20, Tipo A and IdxCampo 2. Returns
  ''' True after a full read and False after a message box on error; when the file still cannot be
  ''' found, no path assigns the result, so it is False as well.
  ''' </summary>
  Friend Function Load_AICodes() As Boolean

    Dim fs As FileStream
    Dim AIInfo As String
    Dim stReader As StreamReader
    Dim idx As Integer
    Dim strAI As String

    If Not File.Exists(Main.gFileAI) Then
      CreaFileAI()
    End If

    If File.Exists(Main.gFileAI) Then
      Try
        ' idx starts at -1 and the first ReDim Preserve sizes the array to one element, so a file
        ' with at least one valid line rebuilds AI from index 0 without stale rows.
        idx = -1
        fs = New FileStream(Main.gFileAI, FileMode.OpenOrCreate, FileAccess.ReadWrite)
        stReader = New StreamReader(fs, Encoding.Default)
        stReader.BaseStream.Seek(0, SeekOrigin.Begin)

        Do While stReader.Peek() > -1
          AIInfo = stReader.ReadLine()
          ' Lines shorter than 13 characters, blank ones included, are skipped without using an
          ' index.
          If AIInfo.Length >= 13 Then
            idx += 1
            ReDim Preserve AI(idx)
            AI(idx).AI = AIInfo.Substring(0, 4).Trim
            ' A non-numeric length column throws and ends the load with False, while the rows read
            ' so far, including this partly filled one, stay in AI.
            AI(idx).MaxLEN = Convert.ToInt32(AIInfo.Substring(4, 2).Trim())
            AI(idx).Tipo = AIInfo.Substring(6, 6).Trim()
            strAI = AIInfo.Substring(12, 1).Trim()
            ' A blank column 12 becomes IdxCampo 0, which Decode_EAN128 parses but does not store.
            If strAI = "" Then
              AI(idx).IdxCampo = 0
            Else
              AI(idx).IdxCampo = Convert.ToInt32(strAI)
            End If
          End If
        Loop

        Load_AICodes = True
      Catch ex As Exception
        Load_AICodes = False
        MessageBox.Show("Load_AICodes. Errore: " & ex.Message)
      Finally
        ' The reader is closed before the stream; both are Nothing when the open itself failed.
        If Not (stReader Is Nothing) Then
          stReader.Close()
          stReader = Nothing
        End If
        If Not (fs Is Nothing) Then
          fs.Close()
          fs = Nothing
        End If
      End Try
    End If


  End Function

  ''' <summary>
  ''' Writes the default identifier table in the fixed-width layout Load_AICodes reads: the
  ''' identifier padded to 4, a two-digit length, the type padded to 6, then the IdxCampo digit or a
  ''' space. A trailing x on an identifier means a length digit follows it in the barcode, and y
  ''' means an implied-decimal digit follows. Returns True once every line is written and False
  ''' after a message box on error.
  ''' </summary>
  Friend Function CreaFileAI() As Boolean

    Dim fs As FileStream
    Dim AIInfo As String


    Dim stWriter As StreamWriter

    Try
      ' OpenOrCreate does not truncate, so the lines are written from the start of whatever file
      ' is there; Load_AICodes calls this only when the file does not exist.
      fs = New FileStream(Main.gFileAI, FileMode.OpenOrCreate, FileAccess.ReadWrite)
      stWriter = New StreamWriter(fs, Encoding.Default)

      ' The last column chooses the structureBC target (1 Codice, 2 Lotto, 3 Quantita, 4
      ' DataScadenza, 5 SSCC), so 00 fills SSCC, 01, 02, 21 and 240 fill Codice, 10 and 23x fill
      ' Lotto, 15 and 17 fill DataScadenza, and 37 fills Quantita.
      AIInfo = "00  18N     5"  'SSCC
      stWriter.WriteLine(AIInfo)
      AIInfo = "01  14N     1"  'GTIN
      stWriter.WriteLine(AIInfo)
      AIInfo = "02  14N     1"  'CONTENT
      stWriter.WriteLine(AIInfo)
      AIInfo = "10  20A     2"	 'BATCH/LOT
      stWriter.WriteLine(AIInfo)
      AIInfo = "11  06YYMMDD "  'PROD DATE
      stWriter.WriteLine(AIInfo)
      AIInfo = "13  06YYMMDD "  'PACK DATE
      stWriter.WriteLine(AIInfo)
      AIInfo = "15  06YYMMDD4"	 'BEST BEFORE or BEST BY
      stWriter.WriteLine(AIInfo)
      AIInfo = "17  06YYMMDD4"	 'USE BY or EXPIRY
      stWriter.WriteLine(AIInfo)
      AIInfo = "20  02N      "	 'VARIANT
      stWriter.WriteLine(AIInfo)

      AIInfo = "21  20A     1"	 'SERIAL
      stWriter.WriteLine(AIInfo)
      AIInfo = "22  29A      "	 'QTY/DATE/BATCH
      stWriter.WriteLine(AIInfo)
      AIInfo = "23x 19A     2"	 'LOT NUMBER
      stWriter.WriteLine(AIInfo)
      AIInfo = "240 30A     1"	 'Additional product identification
      stWriter.WriteLine(AIInfo)
      AIInfo = "250 30A      "  'SECOND SERIAL
      stWriter.WriteLine(AIInfo)

      AIInfo = "30  00A      "	 'QUANTITY
      stWriter.WriteLine(AIInfo)

      ' For y entries the character after the three-digit code is the decimal count, so 310y is
      ' matched on 310 and its value divided by a power of ten; these rows have no IdxCampo and
      ' are not stored.
      AIInfo = "310y06N      "	 'NET WEIGHT
      stWriter.WriteLine(AIInfo)
      AIInfo = "311y06N      "	 'LENGTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "312y06N      "	 'WIDTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "313y06N      "	 'DEPTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "314y06N      "	 'AREA
      stWriter.WriteLine(AIInfo)
      AIInfo = "315y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)
      AIInfo = "316y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)

      AIInfo = "320y06N      "	 'NET WEIGHT
      stWriter.WriteLine(AIInfo)
      AIInfo = "321y06N      "	 'LENGTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "322y06N      "	 'WIDTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "323y06N      "	 'DEPTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "324y06N      "	 'AREA
      stWriter.WriteLine(AIInfo)
      AIInfo = "325y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)
      AIInfo = "326y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)

      AIInfo = "327y06N      "	 'NET WEIGHT
      stWriter.WriteLine(AIInfo)
      AIInfo = "328y06N      "	 'LENGTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "329y06N      "	 'WIDTH
      stWriter.WriteLine(AIInfo)

      AIInfo = "330y06N      "	 'NET WEIGHT
      stWriter.WriteLine(AIInfo)
      AIInfo = "331y06N      "	 'LENGTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "332y06N      "	 'WIDTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "333y06N      "	 'DEPTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "334y06N      "	 'AREA
      stWriter.WriteLine(AIInfo)
      AIInfo = "335y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)
      AIInfo = "336y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)

      AIInfo = "340y06N      "	 'NET WEIGHT
      stWriter.WriteLine(AIInfo)
      AIInfo = "341y06N      "	 'LENGTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "342y06N      "	 'WIDTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "343y06N      "	 'DEPTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "344y06N      "	 'AREA
      stWriter.WriteLine(AIInfo)
      AIInfo = "345y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)
      AIInfo = "346y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)

      AIInfo = "347y06N      "	 'NET WEIGHT
      stWriter.WriteLine(AIInfo)
      AIInfo = "348y06N      "	 'LENGTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "349y06N      "	 'WIDTH
      stWriter.WriteLine(AIInfo)

      AIInfo = "350y06N      "	 'NET WEIGHT
      stWriter.WriteLine(AIInfo)
      AIInfo = "351y06N      "	 'LENGTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "352y06N      "	 'WIDTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "353y06N      "	 'DEPTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "354y06N      "	 'AREA
      stWriter.WriteLine(AIInfo)
      AIInfo = "355y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)
      AIInfo = "356y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)

      AIInfo = "360y06N      "	 'NET WEIGHT
      stWriter.WriteLine(AIInfo)
      AIInfo = "361y06N      "	 'LENGTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "362y06N      "	 'WIDTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "363y06N      "	 'DEPTH
      stWriter.WriteLine(AIInfo)
      AIInfo = "364y06N      "	 'AREA
      stWriter.WriteLine(AIInfo)
      AIInfo = "365y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)
      AIInfo = "366y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)
      AIInfo = "367y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)
      AIInfo = "368y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)
      AIInfo = "369y06N      "	 'NET VOLUME
      stWriter.WriteLine(AIInfo)

      AIInfo = "37  08N     3"	 'NUMBER OF CONSUMER UNITS CONTAINED IN A LOGISTIC UNIT
      stWriter.WriteLine(AIInfo)

      AIInfo = "400 29A      "  'CUSTOMER PURCHASE ORDER
      stWriter.WriteLine(AIInfo)

      AIInfo = "410 13N      "	 'SHIP TO - DELIVER TO GLN
      stWriter.WriteLine(AIInfo)
      AIInfo = "411 13N      "	 'BILL TO / INVOICE GLN
      stWriter.WriteLine(AIInfo)
      AIInfo = "412 13N      "	 'PURCHASE FROM GLN 
      stWriter.WriteLine(AIInfo)
      AIInfo = "420 09A      "	 'SHIP TO POSTAL CODE
      stWriter.WriteLine(AIInfo)
      AIInfo = "421 12A      "	 'SHIP TO COUNTRY CODE
      stWriter.WriteLine(AIInfo)

      AIInfo = "800114N      "	 'UPS TRACKING NUMBER
      stWriter.WriteLine(AIInfo)
      AIInfo = "800220A      "	 'MATERIAL NUMBER
      stWriter.WriteLine(AIInfo)
      AIInfo = "800316A      "	 'LOGISTIC UNIT SERIAL NR
      stWriter.WriteLine(AIInfo)
      AIInfo = "800430A      "	 'OTHER
      stWriter.WriteLine(AIInfo)
      AIInfo = "800506N      "	 'SUM OF DATA STRING LENGTHS
      stWriter.WriteLine(AIInfo)
      AIInfo = "810006N      "	 'PROCESSOR CODE
      stWriter.WriteLine(AIInfo)
      AIInfo = "810110N      "	 'NDC CODE
      stWriter.WriteLine(AIInfo)
      AIInfo = "810202N      "	 'PACKAGE TYPE
      stWriter.WriteLine(AIInfo)

      AIInfo = "90  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)
      AIInfo = "91  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)
      AIInfo = "92  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)
      AIInfo = "93  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)
      AIInfo = "94  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)
      AIInfo = "95  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)
      AIInfo = "96  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)
      AIInfo = "97  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)
      AIInfo = "98  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)
      AIInfo = "99  30A      "	 'INTERNAL USE (message link, license plate, rep liability, promotions tier)
      stWriter.WriteLine(AIInfo)

      ' Closing here flushes the writer before True is returned; the Finally block closes them a
      ' second time, which has no effect.
      stWriter.Close()
      fs.Close()
      CreaFileAI = True

    Catch ex As Exception
      CreaFileAI = False
      MessageBox.Show("CreaFileAI. Errore: " & ex.Message)
    Finally
      If Not (stWriter Is Nothing) Then
        stWriter.Close()
        stWriter = Nothing
      End If
      If Not (fs Is Nothing) Then
        fs.Close()
        fs = Nothing
      End If
    End Try

  End Function

  ''' <summary>
  ''' Table-driven decoder. The barcode is split at every GS, and each piece is matched repeatedly
  ''' against AI in table order: the first entry whose code, minus a trailing x or y, is a prefix of
  ''' the piece wins. The value is cut to its field length and written to structureBC according to
  ''' IdxCampo, and any leftover text is matched again. On an exception a message box is shown, and
  ''' the fields decoded so far are still returned by the Finally block.
  ''' </summary>
  Friend Function Decode_EAN128(ByVal sBarcode As String) As structureBC
    ' http://www.tracebarcode.net/page.asp?pageid=23
    ' http://www.adccuk.com/downloads/adcc-downloads/en-gb/AD344_UK_Rev_5.pdf
    Dim b_KeepGoing As Boolean
    Dim sFoundAI As String
    Dim iFoundAI_Index As Integer
    Dim b_HasSequenceLength As Boolean
    Dim b_Float As Boolean
    Dim sCountLength As String
    Dim sSequenceLength As String
    Dim iSequencelength As Integer
    Dim iAI_Index As Integer
    Dim sSeqTail As String
    Dim pDEColl As structureBC
    Dim sIDENTIFIER As Char

    Try
      Azzera_structureBC(pDEColl)

      ' Blank or whitespace-only input returns the reset structure without touching AI.
      If sBarcode.Trim() <> "" Then
        For Each sSingleBarCodeValue As String In sBarcode.Split(Chr(29)) ' sottostringhe separate dal carattere FNC1 (GS)
          Do
            b_KeepGoing = False
            iFoundAI_Index = -1
            For iAI_Index = 0 To AI.GetUpperBound(0)
              ' The last character of the table identifier sets the mode: X means a length digit
              ' follows and Y an implied-decimal digit follows; other identifiers are compared in
              ' full.
              sIDENTIFIER = Convert.ToChar(AI(iAI_Index).AI.Substring(AI(iAI_Index).AI.Length - 1, 1).ToUpper())
              If sIDENTIFIER = "X" Or sIDENTIFIER = "Y" Then
                sFoundAI = AI(iAI_Index).AI.Substring(0, AI(iAI_Index).AI.Length - 1)
              Else
                sFoundAI = AI(iAI_Index).AI
              End If
              ' A piece shorter than the identifier makes Substring throw, and this also covers
              ' the empty piece left by a trailing or doubled GS; the throw ends the whole decode
              ' through the Catch. A piece that matches no entry leaves iFoundAI_Index at -1 and
              ' is ignored.
              If sSingleBarCodeValue.Substring(0, sFoundAI.Length) = sFoundAI Then
                b_HasSequenceLength = False : b_Float = False
                If sIDENTIFIER = "X" Then b_HasSequenceLength = True
                If sIDENTIFIER = "Y" Then b_Float = True
                iFoundAI_Index = iAI_Index
                Exit For
              End If
            Next
            If iFoundAI_Index <> -1 Then
              If b_HasSequenceLength Then
                sCountLength = sSingleBarCodeValue.Substring(sFoundAI.Length, 1)
                ' For x entries the field length is twice the digit plus one, so digit 2 gives 5
                ' characters.
                iSequencelength = Convert.ToInt32(sCountLength) * 2 + 1
              Else
                ' For the other entries the character after the code is kept in sSequenceLength,
                ' which only y entries use as the decimal count; the field length comes from
                ' MaxLEN.
                sSequenceLength = sSingleBarCodeValue.Substring(sFoundAI.Length, 1)
                iSequencelength = AI(iFoundAI_Index).MaxLEN
              End If
              ' Skips the whole table identifier, including the x or y position, so for 310y the
              ' decimals digit is not part of the value.
              sSingleBarCodeValue = sSingleBarCodeValue.Substring(AI(iFoundAI_Index).AI.Length)
              ' A value longer than the field length is split: the first iSequencelength
              ' characters form this field, and the rest is matched again on the next pass. With
              ' MaxLEN 0, as on the 30 entry, nothing is taken and the whole remainder is matched
              ' as if it began with an identifier.
              If (sSingleBarCodeValue.Length > iSequencelength) Then
                sSeqTail = sSingleBarCodeValue.Substring(0, iSequencelength)
                sSingleBarCodeValue = sSingleBarCodeValue.Substring(iSequencelength)
                b_KeepGoing = True
              Else
                sSeqTail = sSingleBarCodeValue
              End If
              If b_Float Then
                ' Example: 3103001250 matches 310y, takes the six digits 001250 and divides by
                ' 10^3, giving 1.25, formatted in the current culture.
                Dim dVal As Double = Convert.ToInt32(sSeqTail) / Math.Pow(10, Convert.ToInt32(sSequenceLength))
                sSeqTail = dVal.ToString()
              End If

              Select Case AI(iFoundAI_Index).IdxCampo
                Case 1
                  pDEColl.Codice = sSeqTail
                Case 2
                  pDEColl.Lotto = sSeqTail
                Case 3
                  pDEColl.Quantita = sSeqTail
                Case 4
                  pDEColl.DataScadenza = sSeqTail
                Case 5
                  ' An SSCC is stored only when its digits form a positive number; all zeros leave
                  ' SSCC empty, and non-digits throw into the Catch.
                  If Convert.ToInt64(sSeqTail) > 0 Then
                    pDEColl.SSCC = sSeqTail
                  End If
              End Select
            End If
          Loop While b_KeepGoing
        Next
      End If

    Catch ex As Exception
      MessageBox.Show("Decode_EAN128. Errore: " & ex.Message)
    Finally
      Decode_EAN128 = pDEColl
    End Try
  End Function

  ''' <summary>
  ''' Same as the full overload with Lotto False, so the result also goes through the article-code
  ''' lookup.
  ''' </summary>
  Friend Function Decode_Barcode(ByVal Barcode As String, ByVal TipoBC As String, ByVal CodeID As String, ByVal SymModifier As String) As structureBC
    Return Decode_Barcode(Barcode, TipoBC, CodeID, SymModifier, False)
  End Function

  ''' <summary>
  ''' Decodes a scanned string according to TipoBC and its length, by fixed positions, through
  ''' GSI128, or by taking it whole. Unless Lotto is set, it then replaces Codice with the article
  ''' code found for it in the database. Unhandled types or lengths and decoder errors produce
  ''' message boxes, and the partly filled structure is still returned from the Finally block.
  ''' </summary>
  Friend Function Decode_Barcode(ByVal Barcode As String, ByVal TipoBC As String, ByVal CodeID As String, ByVal SymModifier As String, ByVal Lotto As Boolean) As structureBC
    Dim gBC25 As String
    Dim pDEColl As structureBC
    Dim gBC39, gBCPeso, gBC128 As String
    Dim gs1 As GSI128
    Dim peso As Decimal = 0
    Dim pesostr As String

    Try
      Utility.Azzera_structureBC(pDEColl)

      Select Case TipoBC
        Case gBCPeso
          ' A barcode starting with 2 carries a 6-character code after the prefix and a 5-digit
          ' weight in thousandths: 2123456012345 gives Codice 123456 and 1234 / 1000 = 1.234.
          ' Anything else is taken whole as the code.
          If Barcode.StartsWith("2") Then
            pDEColl.Codice = Barcode.Substring(1, 6)
            peso = CDec(Barcode.Substring(7, 5)) / 1000D
            pDEColl.Quantita = peso.ToString()
          Else
            pDEColl.Codice = Barcode
          End If
        Case gBC39
          ' Thirteen characters are taken unchanged as the code. Any other length is parsed as
          ' GS1-128, and on a decoder error only the message is shown and the fields stay empty.
          If Barcode.Length = 13 Then
            pDEColl.Codice = Barcode
          Else
            gs1 = New GSI128(Barcode)
            If gs1.Errore > "" Then
              MessageBox.Show("Tipo di barcode non gestito: " & TipoBC & " Caratteri: " & Barcode.Length & " " & gs1.Errore, "Dorvalin")
            Else
              pDEColl.Codice = gs1.Prodotto
              pDEColl.Lotto = gs1.Lotto
              peso = gs1.PesoNetto
              pDEColl.Quantita = peso.ToString()
            End If

          End If
        Case gBC128
          ' Length 28 is read by fixed positions: the code from 1 to 4, the lot from 8 to 13, and
          ' the weight from the 5 digits at 18 divided by 10 to the power of the digit at 23
          ' (01250 with digit 3 gives 1.25). Length 14 keeps the last 13 characters; other lengths
          ' leave the result empty without a message.
          If Barcode.Length = 28 Then
            pDEColl.Codice = Barcode.Substring(1, 4)
            pDEColl.Lotto = Barcode.Substring(8, 6)
            peso = Convert.ToDecimal(Barcode.Substring(18, 5))
            peso = peso / CInt(10 ^ Convert.ToInt16(Barcode.Substring(23, 1)))
            pDEColl.Quantita = peso.ToString()
          ElseIf Barcode.Length = 14 Then
            pDEColl.Codice = Barcode.Substring(1, 13)
          End If
        Case gBC25
          ' For length 20 the first 6 characters are the code and the last 4 the lot. Length 14
          ' goes through GSI128 but only its lot is used, while length 43 uses the product, lot
          ' and net weight.
          If Barcode.Length = 20 Then
            pDEColl.Codice = Barcode.Substring((0), 6)
            pDEColl.Lotto = Barcode.Substring(16, 4)
          ElseIf Barcode.Length = 14 Then
            gs1 = New GSI128(Barcode)
            If gs1.Errore > "" Then
              MessageBox.Show("Tipo di barcode non gestito: " & TipoBC & " Caratteri: " & Barcode.Length & " " & gs1.Errore, "Dorvalin")
            Else
              pDEColl.Lotto = gs1.Lotto
            End If
          ElseIf Barcode.Length = 43 Then
            Dim Barcode128 As GSI128
            Barcode128 = New GSI128(Barcode)
            If Barcode128.Errore > "" Then
              MessageBox.Show("Tipo di barcode non gestito: " & TipoBC & " Caratteri: " & Barcode.Length & " " & Barcode128.Errore, "Dorvalin")
            Else
              pDEColl.Codice = Barcode128.Prodotto
              pDEColl.Lotto = Barcode128.Lotto
              peso = Barcode128.PesoNetto
              pDEColl.Quantita = peso.ToString()
            End If
          ElseIf Barcode.Length = 6 Then
            ' For 6, 3 and 8 characters the text is taken whole: normally as Codice, or as Lotto
            ' with Codice cleared when Lotto is True, because the single-line Else runs both
            ' statements after it.
            If Lotto = False Then pDEColl.Codice = Barcode Else pDEColl.Codice = "" : pDEColl.Lotto = Barcode
          ElseIf Barcode.Length = 3 Then
            If Lotto = False Then pDEColl.Codice = Barcode Else pDEColl.Codice = "" : pDEColl.Lotto = Barcode
          ElseIf Barcode.Length = 8 Then
            If Lotto = False Then pDEColl.Codice = Barcode Else pDEColl.Codice = "" : pDEColl.Lotto = Barcode
          Else
            MessageBox.Show("Tipo di barcode non gestito: " & TipoBC & " Caratteri: " & Barcode.Length(), "Dorvalin")
          End If
        Case Else
          MessageBox.Show("Tipo di barcode non gestito: " & TipoBC, "Dorvalin")

      End Select

      ' The lookup runs only for codes of two or more characters, matching the barcodes table
      ' joined to articoli with quotes doubled. If the first query succeeds but finds nothing, it
      ' is retried with the last character removed, so 80012345 becomes 8001234; a failed first
      ' query skips the retry. Codice is replaced only when an article code is found, otherwise
      ' the scanned code stays.
      If Lotto = False Then
        If pDEColl.Codice.Length > 1 Then
          Dim sql As String
          Dim codiceArticolo As String
          sql = "SELECT A.codice FROM barcodes B INNER JOIN articoli A ON A.Articolo = B.Articolo WHERE B.barcode = '" & pDEColl.Codice.Replace("'", "''") & "'"
          codiceArticolo = ""
          If Main.cApp.EseguiScalar(Main.gConn, sql, codiceArticolo) Then
            If codiceArticolo = "" Then
              sql = "SELECT A.codice FROM barcodes B INNER JOIN articoli A ON A.Articolo = B.Articolo WHERE B.barcode = '" & pDEColl.Codice.Substring(0, pDEColl.Codice.Length - 1).Replace("'", "''") & "'"
              If (Main.cApp.EseguiScalar(Main.gConn, sql, codiceArticolo) = False) Then
                codiceArticolo = ""
              End If
            End If
          End If
          If codiceArticolo > "" Then
            pDEColl.Codice = codiceArticolo
          End If
        End If
      End If

    Catch ex As Exception
      MessageBox.Show("Decode_Barcode. Errore: " & ex.Message)
    Finally
      Decode_Barcode = pDEColl
    End Try

  End Function

  ''' <summary>
  ''' Resets the fields the decoders fill; DataScadenza is not assigned here and keeps whatever it
  ''' held, which is Nothing for a freshly declared structure.
  ''' </summary>
  Friend Sub Azzera_structureBC(ByRef structVar As structureBC)

    structVar.Codice = ""
    structVar.Lotto = ""
    structVar.Quantita = ""
    structVar.SSCC = ""

  End Sub

  ''' <summary>
  ''' Returns the weekday name of Data in title case, in Italian when ITALIANO is True and otherwise
  ''' in the current culture; a Monday with ITALIANO gives Lunedì.
  ''' </summary>
  Friend Function GiornoSettimanale(ByVal Data As DateTime, Optional ByVal ITALIANO As Boolean = False) As String

    Dim sitCulture As Globalization.CultureInfo
    Dim nfoDateTime As New Globalization.DateTimeFormatInfo
    Dim CurrentDay As DayOfWeek

    CurrentDay = Data.DayOfWeek

    If ITALIANO Then
      sitCulture = New Globalization.CultureInfo("it-IT", True)
    Else
      sitCulture = Globalization.CultureInfo.CurrentCulture
    End If

    nfoDateTime = Globalization.DateTimeFormatInfo.GetInstance(sitCulture)
    Return sitCulture.TextInfo.ToTitleCase(nfoDateTime.GetDayName(CurrentDay))

  End Function

  ''' <summary>
  ''' Looks only at the last character, so it assumes typing at the end. Any of . , space / # *
  ''' becomes the culture decimal separator when decimals are allowed and none is present yet, and
  ''' is deleted otherwise. Other characters are deleted when they push the decimals past MaxDec or,
  ''' with no separator, the length past MaxInt. With MaxInt 3, MaxDec 2 and a comma separator, 12.
  ''' becomes 12, then 12,345 loses the 5 and 1234 loses the 4.
  ''' </summary>
  Friend Sub DecimalTextBox_TextChanged(ByRef sender As TextBox, ByVal MaxInt As Short, ByVal MaxDec As Short)

    Dim ultimo_carattere As String

    If sender.Text.Trim() = "" Then
      Exit Sub
    Else
      ultimo_carattere = sender.Text.Substring(sender.TextLength - 1, 1)
      If ultimo_carattere = "." Or ultimo_carattere = "," Or ultimo_carattere = " " Or _
          ultimo_carattere = "/" Or ultimo_carattere = "#" Or ultimo_carattere = "*" Then
        If MaxDec > 0 Then
          If sender.Text.Substring(0, sender.TextLength - 1).IndexOf(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) >= 0 Then
            sender.Text = sender.Text.Substring(0, sender.TextLength - 1)
          Else
            sender.Text = sender.Text.Substring(0, sender.TextLength - 1) & Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
          End If
        Else
          sender.Text = sender.Text.Substring(0, sender.TextLength - 1)
        End If
        ' The caret is put back at the end because assigning Text moves it to the start of the
        ' box.
        sender.SelectionStart = sender.TextLength
      Else
        Dim idx As Integer
        idx = sender.Text.IndexOf(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If idx >= 0 And (sender.TextLength - (idx + 1)) > MaxDec Then
          sender.Text = sender.Text.Substring(0, sender.TextLength - 1)
          sender.SelectionStart = sender.TextLength
        ElseIf idx = -1 And sender.TextLength > MaxInt Then
          sender.Text = sender.Text.Substring(0, sender.TextLength - 1)
          sender.SelectionStart = sender.TextLength
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Rounds half away from zero to NumDec decimals by adding half a unit of the last kept digit,
  ''' scaling by 10^NumDec, formatting, and keeping only the digits before the currency decimal
  ''' separator. For 2.345 with 2 decimals, (2.345 + 0.005) × 100 = 235.00, so the integer is 235
  ''' and the result 2.35. A negative value goes through its absolute value, so -2.345 gives -2.35,
  ''' and scaled values beyond Int32 throw from Convert.ToInt32.
  ''' </summary>
  Friend Function RoundCent(ByVal Value As Decimal, ByVal NumDec As Integer) As Decimal

    Dim Delta As Decimal = 5 / (10 ^ (NumDec + 1))
    Dim Muti As Decimal = 10 ^ NumDec
    Dim appo As String
    Dim idx As Integer

    Dim formato As String = "########0." & "".PadRight(NumDec, "0"c)

    If Value < 0 Then
      appo = ((Math.Abs(Value) + Delta) * Muti).ToString(formato)
      idx = Convert.ToInt32(appo.Substring(0, appo.IndexOf(Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)))
      Return -(idx / Muti)
    End If
    appo = ((Value + Delta) * Muti).ToString(formato)
    idx = Convert.ToInt32(appo.Substring(0, appo.IndexOf(Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)))
    Return (idx / Muti)
  End Function

  ''' <summary>
  ''' Removes the culture group separator and converts with the current culture; blank, unparsable
  ''' or Nothing input all return 0 through the Catch. With . for groups and , for decimals, 1.234,5
  ''' becomes 1234.5.
  ''' </summary>
  Friend Function strToDouble(ByVal strValue As String) As Double

    Dim appo As Double

    Try
      If strValue.Trim() = "" Then
        appo = 0.0
      Else
        appo = Convert.ToDouble(strValue.Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator, ""))
      End If
    Catch ex As Exception
      appo = 0
    Finally
      strToDouble = appo
    End Try

  End Function

  ''' <summary>
  ''' Decimal counterpart of strToDouble, with the same 0 result for blank, unparsable or Nothing
  ''' input.
  ''' </summary>
  Friend Function strToDecimal(ByVal strValue As String) As Decimal

    Dim appo As Decimal

    Try
      If strValue.Trim() = "" Then
        appo = 0
      Else
        appo = Convert.ToDecimal(strValue.Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator, ""))
      End If
    Catch ex As Exception
      appo = 0
    Finally
      strToDecimal = appo
    End Try

  End Function

  ''' <summary>
  ''' Escapes text for use inside a quoted SQL LIKE pattern: quotes are doubled and %, *, [ and ]
  ''' are wrapped in brackets by OnLikeEscapeEvaluate, so 50%'s becomes 50[%]''s. Characters outside
  ''' that set pass through unchanged.
  ''' </summary>
  Friend Function PreparaRICERCA(ByVal Value As String) As String

    PreparaRICERCA = System.Text.RegularExpressions.Regex.Replace(Value, "['%*\[\]]", New System.Text.RegularExpressions.MatchEvaluator(AddressOf OnLikeEscapeEvaluate))

  End Function

  ''' <summary>
  ''' Called once per character matched by the class in PreparaRICERCA, so the two must list the
  ''' same characters.
  ''' </summary>
  Public Function OnLikeEscapeEvaluate(ByVal match As System.Text.RegularExpressions.Match) As String
    Select Case match.Value
      Case "%" : Return "[%]"
      Case "*" : Return "[*]"
      Case "[" : Return "[[]"
      Case "]" : Return "[]]"
      Case "'" : Return "''"
      Case Else : Return match.Value
    End Select
  End Function

  ''' <summary>
  ''' Looks up a window by class and title through FullScreen.FindWindow and posts message 16 to it
  ''' only when a non-zero handle comes back; nothing happens when no window matches.
  ''' </summary>
  Friend Sub Destroy_Window(ByVal className As String, ByVal windowName As String)
    Dim m_hWnd As IntPtr
    Dim ris As Integer

    m_hWnd = FullScreen.FindWindow(className.ToCharArray, windowName.ToCharArray)
    If m_hWnd <> IntPtr.Zero Then
      ris = FullScreen.PostMessage(m_hWnd, 16, 0, 0)
    End If

  End Sub

  ''' <summary>
  ''' Sets the SessionTimeout value under the shell key in HKLM to 0 when it exists and is non-zero,
  ''' reporting through RegistryChanged whether a write happened. Returns False only after an
  ''' exception and its message box; a missing key or value returns True with RegistryChanged False.
  ''' The key is opened writable, so the process needs write access to HKLM.
  ''' </summary>
  Friend Function DisableTodayScreen(ByRef RegistryChanged As Boolean) As Boolean

    Dim rk As RegistryKey = Nothing
    Dim sKey() As String
    Dim tempDWORD As UInt32
    Dim timeOutDWORD As UInt32
    Dim appo As Boolean


    Try
      appo = True
      ' Cleared first, so every path that does not write reports False.
      RegistryChanged = False

      rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Shell\Rai", True)
      If (Not rk Is Nothing) Then
        sKey = rk.GetValueNames()
        For Each name As String In sKey
          If name = "SessionTimeout" Then
            timeOutDWORD = Convert.ToUInt32(rk.GetValue(name))
            tempDWORD = Convert.ToUInt32(0)
            ' Writes only when the value differs, so once it is 0, later calls leave
            ' RegistryChanged False.
            If Not timeOutDWORD.Equals(tempDWORD) Then
              rk.SetValue(name, tempDWORD)
              RegistryChanged = True
            End If
          End If
        Next
        rk.Close()
      End If

    Catch ex As Exception
      appo = False
      MessageBox.Show("DisableTodayScreen. Errore: " & ex.Message)
    Finally
      If (Not (rk Is Nothing)) Then
        rk.Close()
      End If
      DisableTodayScreen = appo
    End Try

  End Function

  ''' <summary>
  ''' Returns the LaunchBtn registry value as decimal text, or 1 when the key or value is absent;
  ''' after an exception the message is shown and whatever appo held is returned.
  ''' </summary>
  Friend Function Get_PDALaserButton() As String

    Dim rk As RegistryKey
    Dim sKey() As String
    Dim tempDWORD As UInt32
    Dim appo As String

    Try
      appo = "1"

      rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Apps\Opticon", True)
      If (Not rk Is Nothing) Then
        sKey = rk.GetValueNames()
        For Each name As String In sKey
          If name = "LaunchBtn" Then
            tempDWORD = Convert.ToUInt32(rk.GetValue(name))
            appo = tempDWORD.ToString()
          End If
        Next
        rk.Close()
      End If

    Catch ex As Exception
      MessageBox.Show("Get_PDALaserButton. Errore: " & ex.Message)
    Finally
      Get_PDALaserButton = appo
    End Try

  End Function

  ''' <summary>
  ''' Returns silently when the file is missing. Otherwise SoundPlayer.Play plays the file on its
  ''' own thread and returns at once, and load or format errors are shown in a message box.
  ''' </summary>
  Friend Sub PlaySOUND(ByVal FileWAV As String)

    Dim Player As System.Media.SoundPlayer
    Dim str As System.IO.Stream

    If File.Exists(FileWAV) = False Then Exit Sub

    Try
      Player = New System.Media.SoundPlayer(FileWAV)
      Player.Play()

    Catch ex As Exception
      MessageBox.Show("PlaySOUND. Errore: " & ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Shifts the date in the box by Inc days, months or years for DatePartFocused 1, 2 or 3 and
  ''' writes it back as dd/MM/yyyy; text that CDate cannot parse is replaced by today before the
  ''' shift. Any other part number leaves DateF at its default, DateInterval.Year. DateAdd clamps
  ''' month steps to the month's last day, so the 31st moved one month into a 30-day month lands on
  ''' the 30th.
  ''' </summary>
  Friend Sub DateTextBox_UpDown(ByRef sender As TextBox, ByVal DatePartFocused As Int16, ByVal Inc As Integer)

    Dim Data As DateTime
    Dim DateF As DateInterval

    Try
      Data = CDate(sender.Text)
    Catch ex As Exception
      Data = Today
    End Try

    Select Case DatePartFocused
      Case 1
        DateF = DateInterval.Day
      Case 2
        DateF = DateInterval.Month
      Case 3
        DateF = DateInterval.Year
    End Select

    Data = DateAdd(DateF, Inc, Data)
    sender.Text = Data.ToString("dd/MM/yyyy")

  End Sub

  ''' <summary>
  ''' When the box holds a full 10-character dd/MM/yyyy date, selects the day, month or year for
  ''' DatePartFocused 1, 2 or 3, the same parts DateTextBox_UpDown shifts, and everything otherwise.
  ''' It then shows the Italian weekday of the parsed text in lblGiorno, or ERRATA in red when CDate
  ''' fails.
  ''' </summary>
  Friend Sub DateTextBox_Refresh(ByRef sender As TextBox, ByRef lblGiorno As Label, ByVal DatePartFocused As Int16)

    Dim Data As DateTime
    Dim sitCulture As Globalization.CultureInfo
    Dim nfoDateTime As Globalization.DateTimeFormatInfo

    If sender.TextLength = 10 Then
      Select Case DatePartFocused
        Case 1
          sender.SelectionStart = 0
          sender.SelectionLength = 2
        Case 2
          sender.SelectionStart = 3
          sender.SelectionLength = 2
        Case 3
          sender.SelectionStart = 6
          sender.SelectionLength = sender.TextLength - 6
        Case Else
          sender.SelectAll()
      End Select
    End If

    Try
      ' CDate parses with the current culture, so the dd/MM/yyyy text built by the other helpers
      ' is read as intended only where that culture puts the day first.
      Data = CDate(sender.Text)
      sitCulture = New Globalization.CultureInfo("it-IT", True)
      nfoDateTime = New Globalization.DateTimeFormatInfo
      nfoDateTime = Globalization.DateTimeFormatInfo.GetInstance(sitCulture)
      lblGiorno.Text = sitCulture.TextInfo.ToTitleCase(nfoDateTime.GetDayName(Data.DayOfWeek))
      lblGiorno.ForeColor = System.Drawing.SystemColors.ControlText
    Catch ex As Exception
      lblGiorno.Text = "ERRATA"
      lblGiorno.ForeColor = Color.Red
    End Try

  End Sub

  ''' <summary>
  ''' Auto-formats typing into dd/MM/yyyy by reacting to the character just before the caret, or to
  ''' the last character when the caret is at 0, and uses the caret position to tell which part is
  ''' being typed. Separator-like characters complete the day or month, padding a single digit and
  ''' filling in the current year. Digits at positions 2 or 5 append the slash, plus the year after
  ''' the month, and a digit typed where a slash belongs gets one inserted before it. Any other
  ''' character, or a separator where none fits, is removed.
  ''' </summary>
  Friend Sub DateTextBox_TextChanged(ByRef sender As TextBox)

    Dim ultimo_carattere As String
    Dim nonDigit, digit As Char()
    Dim err As Boolean
    Dim pos As Integer
    Dim stato As String

    nonDigit = New Char() {"."c, ","c, "+"c, "-"c, "/"c, " "c}
    digit = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c}

    If sender.Text = "" Then
      Exit Sub
    Else
      stato = sender.Text
      pos = sender.SelectionStart
      If pos > 0 Then
        ultimo_carattere = sender.Text.Substring(sender.SelectionStart - 1, 1)
      Else
        ultimo_carattere = sender.Text.Substring(sender.TextLength - 1, 1)
      End If

      err = False
      If ultimo_carattere.IndexOfAny(nonDigit) >= 0 Then
        Select Case pos
          Case 1
            If pos < stato.Length Then
              ' A separator typed as the first character clears the box when more text follows it;
              ' at the end it is treated as an error and removed below.
              sender.Text = ""
              sender.SelectionStart = sender.TextLength
            Else
              err = True
            End If
          Case 2, 3
            ' A separator after the day pads it and adds the slash, so 5. with the caret at 2
            ' becomes 05/; text after the caret is dropped.
            sender.Text = stato.Substring(0, pos - 1).PadLeft(2, "0"c) & "/"
            If pos < stato.Length Then sender.SelectionStart = pos + 1 Else sender.SelectionStart = sender.TextLength
          Case 4
            ' Right after the slash, a separator is simply deleted, together with any text after
            ' it.
            sender.Text = stato.Substring(0, pos - 1)
            If pos < stato.Length Then sender.SelectionStart = pos + 1 Else sender.SelectionStart = sender.TextLength
          Case 5
            ' A single-digit month before a separator is padded and the current year appended, so
            ' 05/3. becomes 05/03/ followed by the year.
            If pos < stato.Length Then
              sender.Text = stato.Substring(0, 3) & stato.Substring(3, 1).PadLeft(2, "0"c) & "/" & Today.ToString("yyyy")
              sender.SelectionStart = pos + 1
            Else
              sender.Text = stato.Substring(0, 3) & stato.Substring(3, stato.Length - pos + 1).PadLeft(2, "0"c) & "/" & Today.ToString("yyyy")
              sender.SelectionStart = sender.TextLength
            End If
          Case 6
            If pos < stato.Length Then
              ' A separator after a two-digit month becomes the slash; the year is added only when
              ' text follows the caret.
              sender.Text = stato.Substring(0, pos - 1) & "/" & Today.ToString("yyyy")
              sender.SelectionStart = pos + 1
            Else
              sender.Text = stato.Substring(0, pos - 1) & "/"
              sender.SelectionStart = sender.TextLength
            End If
          Case 7, 8, 9, 10
            If pos < stato.Length Then
              ' A separator inside the year replaces it with the current year when typed mid-text;
              ' at the end it is removed as an error.
              sender.Text = stato.Substring(0, 6) & Today.ToString("yyyy")
              sender.SelectionStart = sender.TextLength
            Else
              err = True
            End If
        End Select
      ElseIf ultimo_carattere.IndexOfAny(digit) >= 0 Then
        Select Case pos
          ' A second day or month digit typed at the end adds the slash, and after the month the
          ' current year too, so 05/03 becomes 05/03/ plus the year; typed mid-text, the caret
          ' just skips past the existing slash.
          Case 2, 5
            If pos = stato.Length Then
              If pos = 2 Then
                sender.Text = stato & "/"
              Else
                sender.Text = stato & "/" & Today.ToString("yyyy")
              End If
              sender.SelectionStart = sender.TextLength
            Else
              sender.SelectionStart = pos + 1
            End If

          Case 3, 6
            ' A digit typed where a slash belongs gets the slash inserted before it: 123 becomes
            ' 12/3, and 05/034 becomes 05/03/4.
            sender.Text = stato.Substring(0, pos - 1).PadLeft(2, "0"c) & "/" & ultimo_carattere
            If pos < stato.Length Then sender.SelectionStart = pos + 1 Else sender.SelectionStart = pos
        End Select
      Else
        err = True
      End If

      If err Then
        ' Removes the offending character just before the caret, keeping any text after it.
        If pos < stato.Length Then
          sender.Text = sender.Text.Substring(0, pos - 1) & sender.Text.Substring(pos)
          sender.SelectionStart = pos - 1
        Else
          sender.Text = sender.Text.Substring(0, pos - 1)
          sender.SelectionStart = pos
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Busy-waits while pumping the message loop with Application.DoEvents, so the form keeps
  ''' responding and its event handlers can run during the wait. It stops once DateDiff reports more
  ''' than Secondi whole seconds, so Secondi 2 waits about 3 seconds.
  ''' </summary>
  Friend Sub Attendi(ByVal Secondi As Integer)

    Dim OraInizio As DateTime
    OraInizio = Now

    Do
      Application.DoEvents()
    Loop While DateDiff(DateInterval.Second, OraInizio, Now) <= Secondi

  End Sub

  ''' <summary>
  ''' Appends one fixed-width record to the log and keeps at most 100 records by dropping the
  ''' oldest. A record is the message padded or cut to 40 characters, ErrCode and ErrLine as three
  ''' digits each, then -ddMMyyyy-HHmmss. That is 62 characters plus CR LF, the 64 bytes the size
  ''' arithmetic relies on with single-byte Encoding.Default text. Failures are shown with MsgBox.
  ''' </summary>
  Friend Sub Write_LOG(ByVal LOGLine As String, ByVal ErrCode As Integer, ByVal ErrLine As Integer)

    Dim fs As FileStream
    Dim stReader As StreamReader
    Dim idocNameTemp As String
    Dim stWriter As StreamWriter
    Dim lRead As String
    Dim iNumRecords As Integer

    Try
      ' Codes or line numbers above 999 or below 0 format wider than three digits (-5 gives -005),
      ' making the record longer than 62 characters.
      LOGLine = LOGLine.PadRight(40).Substring(0, 40) & ErrCode.ToString("000") & ErrLine.ToString("000") & "-" & Now.ToString("ddMMyyyy") & "-" & Now.ToString("HHmmss")
      If File.Exists(Main.gFileLOG) Then
        fs = File.Open(Main.gFileLOG, FileMode.Open, FileAccess.Read)
        ' The record count comes from the file size alone, so 6400 bytes gives 100; a missing file
        ' leaves it at 0, and the record is appended to a newly created file.
        iNumRecords = CInt(fs.Length / 64)      '62 (testo della linea) + 2 (CR LF)
        fs.Close()
      End If

      If iNumRecords >= 100 Then 'Se viene raggiunta la soglia eliminiamo il vecchio record 
        ' Rotation copies everything after the first 64 bytes to a .TMP file beside the log, adds
        ' the new line, copies the result over the log and deletes it, so a full log stays at 100
        ' records. File.Delete first removes any leftover .TMP and does nothing when there is
        ' none.
        idocNameTemp = Path.Combine(Path.GetDirectoryName(Main.gFileLOG), Path.GetFileNameWithoutExtension(Main.gFileLOG) & ".TMP")
        File.Delete(idocNameTemp)
        stWriter = New StreamWriter(idocNameTemp, True, Encoding.Default)
        stReader = New StreamReader(Main.gFileLOG, Encoding.Default)
        ' Seeking the base stream before the first read takes effect because the reader has not
        ' buffered anything yet; the bytes skipped are the oldest record.
        stReader.BaseStream.Seek(64, SeekOrigin.Begin)
        Do While stReader.Peek() >= 0
          lRead = stReader.ReadLine
          stWriter.WriteLine(lRead)
        Loop

        stWriter.WriteLine(LOGLine)

        stWriter.Close()
        stReader.Close()
        File.Copy(idocNameTemp, Main.gFileLOG, True)
        File.Delete(idocNameTemp)
      Else
        stWriter = New StreamWriter(Main.gFileLOG, True, Encoding.Default)
        stWriter.WriteLine(LOGLine)
        stWriter.Close()
      End If

    Catch ex As Exception
      MsgBox(ex.Message)
    Finally
      ' Closes whatever an exception left open; closing an already closed writer, reader or stream
      ' has no effect.
      If Not (stWriter Is Nothing) Then
        stWriter.Close()
        stWriter = Nothing
      End If
      If Not (stReader Is Nothing) Then
        stReader.Close()
        stReader = Nothing
      End If
      If Not (fs Is Nothing) Then
        fs.Close()
        fs = Nothing
      End If
    End Try


  End Sub


End Module
