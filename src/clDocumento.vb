Imports System.Data.SqlServerCe

''' <summary>
''' Holds one document type's settings, read from TipiDocumento when the object is built, plus the
''' agent's counter for its numbering type. GetNumeroDoc must run before IncrNumeroDoc or
''' DecrNumeroDoc, because their skip test reads pNumero and only GetNumeroDoc loads it.
''' </summary>
Public Class clDocumento
    Public pTipoDocumento As String = ""
    Public pDescrizione As String = ""
    Public pTipoNumerazione As String = ""
    Public pGestioneNumerazione As Boolean = False
    Public pGestioneBarCode As Boolean = False
    Public pGestioneGiacenze As Boolean = False
    Public pGestioneCliente As Boolean = False
    Public pGestioneDataConsegna As Boolean = False
    Public pGestioneValore As Boolean = False
    Public pTipoValorizzazione As String = ""
    Public pGestioneIVA As Boolean = False
    Public pGestionePagamenti As Boolean = False
    Public pSegnoValore As Int16 = 0
    Public pSegnoScarico As Int16 = 0
    Public pRabboccoCamion As Boolean = False
    ''' <summary>
    ''' This is not a TipiDocumento column: the constructor sets it from the global gTipoDocumento
    ''' table.
    ''' </summary>
    Public pDocMagazzino As Boolean = False
    Public pVisibileInElenco As Boolean = False
    Public pVisualizzaPrezzi As Boolean = False
    Public pStampaPrezzi As Boolean = False
    Public pClienteNuovo As Boolean = False
    Public pTipoDefault As Boolean = False
    ''' <summary>
    ''' Anno, Numeratore and Numero are filled only by GetNumeroDoc and are not refreshed when the
    ''' stored counter changes.
    ''' </summary>
    Public pAnno As String = ""
    Public pNumeratore As String = ""
    Public pNumero As Integer = 0

    Public Sub New(ByVal aTipoDocumento As String)
        Dim loCmd As SqlCeCommand
        Dim loRs As SqlCeDataReader

        pTipoDocumento = aTipoDocumento
        loCmd = New SqlCeCommand("SELECT * FROM TipiDocumento WHERE TipoDocumento = @TipoDocumento", gConn)
        ' If(..., "") turns a Nothing code into an empty string, so the query still runs and
        ' simply finds no row.
        loCmd.Parameters.AddWithValue("@TipoDocumento", If(pTipoDocumento, ""))

        loRs = loCmd.ExecuteReader

        ' Only the first matching row is read. With no row, every field keeps its declared default
        ' and a message is shown, but the object is still returned. Convert.ToString turns a
        ' DBNull column into "", while Convert.ToBoolean and Convert.ToInt16 raise
        ' InvalidCastException on DBNull.
        If loRs.Read Then
            pDescrizione = Convert.ToString(loRs("Descrizione"))
            pTipoNumerazione = Convert.ToString(loRs("TipoNumerazione"))
            pGestioneNumerazione = Convert.ToBoolean(loRs("GestioneNumerazione"))
            pGestioneBarCode = Convert.ToBoolean(loRs("GestioneBarCode"))
            pGestioneGiacenze = Convert.ToBoolean(loRs("GestioneGiacenze"))
            pGestioneCliente = Convert.ToBoolean(loRs("GestioneCliente"))
            pGestioneDataConsegna = Convert.ToBoolean(loRs("GestioneDataConsegna"))
            pGestioneValore = Convert.ToBoolean(loRs("GestioneValore"))
            pTipoValorizzazione = Convert.ToString(loRs("TipoValorizzazione"))
            pGestioneIVA = Convert.ToBoolean(loRs("GestioneIVA"))
            pGestionePagamenti = Convert.ToBoolean(loRs("GestionePagamenti"))
            pSegnoValore = Convert.ToInt16(loRs("SegnoValore"))
            pSegnoScarico = Convert.ToInt16(loRs("SegnoScarico"))
            pRabboccoCamion = Convert.ToBoolean(loRs("RabboccoCamion"))
            pVisibileInElenco = Convert.ToBoolean(loRs("VisibileInElenco"))
            pVisualizzaPrezzi = Convert.ToBoolean(loRs("VisualizzaPrezzi"))
            pStampaPrezzi = Convert.ToBoolean(loRs("StampaPrezzi"))
            pClienteNuovo = Convert.ToBoolean(loRs("ClienteNuovo"))
            pTipoDefault = Convert.ToBoolean(loRs("TipoDefault"))

            ' The document counts as a warehouse document when its code equals the Sigla of
            ' entries 10 to 13 of gTipoDocumento. A code that matches none of them leaves the flag
            ' False.
            For i As Int16 = 10 To 13
                If pTipoDocumento = CStr(gTipoDocumento(i).Sigla) Then
                    pDocMagazzino = True
                    Exit For
                End If
            Next

        Else
            MessageBox.Show("Documento non trovato!", "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
        End If

        loRs.Close()
        loCmd.Dispose()

    End Sub

    Public Function GetNumeroDoc() As Integer
        Dim loRs As SqlCeDataReader
        Dim loSQL As String
        Dim loCmd As SqlCeCommand

        ' The agent is inserted into the text as it is, while the numbering type goes in as a
        ' parameter.
        loSQL = "SELECT Anno, Numeratore, Numero FROM Numeratori WHERE Agente = " & gAgente & " AND TipoNumerazione = @TipoNumerazione"

        If loSQL <> "" Then
            loCmd = New SqlCeCommand(loSQL, gConn)
            loCmd.Parameters.AddWithValue("@TipoNumerazione", If(pTipoNumerazione, ""))

            loRs = loCmd.ExecuteReader

            ' With no counter row for this agent and type, all three fields are reset, so the
            ' function returns 0.
            If loRs.Read Then
                pAnno = Convert.ToString(loRs("Anno"))
                pNumeratore = Convert.ToString(loRs("Numeratore"))
                pNumero = Convert.ToInt32(loRs("Numero"))
            Else
                pAnno = ""
                pNumeratore = ""
                pNumero = 0
            End If

            loRs.Close()
            loCmd.Dispose()
        End If

        ' Returns the number currently stored, without advancing it. The stored counter moves only
        ' through IncrNumeroDoc or DecrNumeroDoc.
        Return pNumero
    End Function

    Public Sub IncrNumeroDoc()
        Dim loSQL As String

        ' The update is relative in the database and leaves pNumero unchanged in memory, so a
        ' later call made without GetNumeroDoc tests the old value.
        loSQL = "UPDATE Numeratori SET Numero = Numero + 1 WHERE Agente = " & gAgente & " AND TipoNumerazione = '" & pTipoNumerazione & "'"
        ' Example: numbering type "3" with pNumero 9999999 empties loSQL, so nothing is executed;
        ' any other type or number runs the update.
        If pTipoNumerazione = "3" And pNumero = 9999999 Then loSQL = "" ' Numeratore non Numerico
        If loSQL <> "" Then EseguiSQL(loSQL, True)
    End Sub

    Public Sub DecrNumeroDoc()
        Dim loSQL As String

        ' Mirrors IncrNumeroDoc, subtracting one under the same numbering-type "3" skip rule.
        loSQL = "UPDATE Numeratori SET Numero = Numero - 1 WHERE Agente = " & gAgente & " AND TipoNumerazione = '" & pTipoNumerazione & "'"
        If pTipoNumerazione = "3" And pNumero = 9999999 Then loSQL = "" ' Numeratore non Numerico
        If loSQL <> "" Then EseguiSQL(loSQL, True)
    End Sub

End Class
