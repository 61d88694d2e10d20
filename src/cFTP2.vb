Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Client FTP usato da frmTrasfer quando non si e' su Pocket PC: scritto sui socket, senza wininet.
''' Una connessione di controllo per i comandi, una connessione dati passiva (PASV) per ogni
''' elenco, invio o ricezione. Ogni risposta inattesa del server diventa un'eccezione con il testo
''' del server.
''' </summary>
Public Class cFTP2

    'Host remoto, porta di controllo e timeout (0 = quello di sistema)
    Private mRemoteHost As String
    Private mRemotePort As Integer
    Private mTimeout As Integer

    'Connessione di controllo
    Private mControllo As TcpClient
    Private mStream As NetworkStream
    Private mLettore As IO.StreamReader

    'Constructor di default: porta 21, timeout 0
    Public Sub New(ByVal RemoteHost As String)
        Me.New(RemoteHost, 21, 0)
    End Sub

    'Constructor con IP
    Public Sub New(ByVal RemoteHost As IPAddress, ByVal ControlPort As Integer, ByVal Timeout As Integer)
        Me.New(RemoteHost.ToString, ControlPort, Timeout)
    End Sub

    'Constructor con Host: la connessione si apre solo al login
    Public Sub New(ByVal RemoteHost As String, ByVal ControlPort As Integer, ByVal Timeout As Integer)
        mRemoteHost = RemoteHost
        mRemotePort = ControlPort
        mTimeout = Timeout
    End Sub

    ''' <summary>
    ''' Connessione al server e autenticazione (USER/PASS)
    ''' </summary>
    Public Sub login(ByVal UtenteFTP As String, ByVal PasswordFTP As String)
        mControllo = New TcpClient(mRemoteHost, mRemotePort)
        If mTimeout > 0 Then
            mControllo.ReceiveTimeout = mTimeout
            mControllo.SendTimeout = mTimeout
        End If
        mStream = mControllo.GetStream()
        mLettore = New IO.StreamReader(mStream, Encoding.ASCII)
        Risposta(220)
        ' 331: il server chiede la password; 230: utente gia' accettato
        If Comando("USER " & UtenteFTP, 331, 230) = 331 Then Comando("PASS " & PasswordFTP, 230)
    End Sub

    ''' <summary>
    ''' Imposta la cartella corrente sul server
    ''' </summary>
    Public Sub chdir(ByVal Cartella As String)
        Comando("CWD " & Cartella, 250)
    End Sub

    ''' <summary>
    ''' Trasferimento binario (TYPE I) o testo (TYPE A)
    ''' </summary>
    Public Sub setBinaryMode(ByVal Binario As Boolean)
        Comando("TYPE " & IIf(Binario, "I", "A"), 200)
    End Sub

    ''' <summary>
    ''' Nomi dei file nella cartella indicata (NLST), nell'ordine del server. Cartella vuota: elenco vuoto.
    ''' </summary>
    Public Function getFileList(ByVal Cartella As String) As List(Of String)
        Dim Elenco As New List(Of String)
        Using Dati As TcpClient = ApreDati("NLST " & Cartella)
            Dim Lettore As New IO.StreamReader(Dati.GetStream(), Encoding.ASCII)
            Dim Riga As String = Lettore.ReadLine()
            While Riga IsNot Nothing
                If Riga <> "" Then Elenco.Add(Riga)
                Riga = Lettore.ReadLine()
            End While
        End Using
        Risposta(226, 250)
        Return Elenco
    End Function

    ''' <summary>
    ''' Elimina il file sul server
    ''' </summary>
    Public Sub deleteRemoteFile(ByVal NomeFile As String)
        Comando("DELE " & NomeFile, 250)
    End Sub

    ''' <summary>
    ''' Invia il file locale nella cartella corrente del server, con lo stesso nome (STOR, o APPE
    ''' per riprendere un invio)
    ''' </summary>
    Public Sub upload(ByVal FileLocale As String, ByVal Riprendi As Boolean)
        Dim Contenuto As Byte() = IO.File.ReadAllBytes(FileLocale)
        Using Dati As TcpClient = ApreDati(IIf(Riprendi, "APPE ", "STOR ") & IO.Path.GetFileName(FileLocale))
            Dati.GetStream().Write(Contenuto, 0, Contenuto.Length)
        End Using
        Risposta(226, 250)
    End Sub

    ''' <summary>
    ''' Riceve il file remoto (RETR) nel file locale, sovrascrivendolo
    ''' </summary>
    Public Sub download(ByVal FileLocale As String, ByVal FileRemoto As String)
        Using Dati As TcpClient = ApreDati("RETR " & FileRemoto)
            Using Locale As IO.FileStream = IO.File.Create(FileLocale)
                Dati.GetStream().CopyTo(Locale)
            End Using
        End Using
        Risposta(226, 250)
    End Sub

    ''' <summary>
    ''' Chiude la sessione (QUIT). Non solleva eccezioni: si chiama dal Finally del trasferimento.
    ''' </summary>
    Public Sub close()
        If mControllo Is Nothing Then Exit Sub
        Try
            If mControllo.Connected Then Comando("QUIT", 221)
        Catch
        Finally
            mControllo.Close()
            mControllo = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Chiede al server la porta passiva (PASV), vi si collega e invia il comando del trasferimento;
    ''' il server deve rispondere 150 o 125 (dati in arrivo).
    ''' </summary>
    Private Function ApreDati(ByVal ComandoDati As String) As TcpClient
        Comando("PASV", 227)
        Dim m As Match = Regex.Match(mUltimaRisposta, "(\d+),(\d+),(\d+),(\d+),(\d+),(\d+)")
        If Not m.Success Then Throw New Exception("Risposta PASV non valida: " & mUltimaRisposta)
        Dim Indirizzo As String = m.Groups(1).Value & "." & m.Groups(2).Value & "." & m.Groups(3).Value & "." & m.Groups(4).Value
        Dim Dati As New TcpClient(Indirizzo, CInt(m.Groups(5).Value) * 256 + CInt(m.Groups(6).Value))
        If mTimeout > 0 Then
            Dati.ReceiveTimeout = mTimeout
            Dati.SendTimeout = mTimeout
        End If
        Try
            Comando(ComandoDati, 150, 125)
        Catch
            Dati.Close()
            Throw
        End Try
        Return Dati
    End Function

    Private mUltimaRisposta As String

    ''' <summary>
    ''' Invia un comando e ne legge la risposta, che deve avere uno dei codici attesi
    ''' </summary>
    Private Function Comando(ByVal Testo As String, ByVal ParamArray Attesi() As Integer) As Integer
        If mStream Is Nothing Then Throw New Exception("Collegarsi prima al server FTP!")
        Dim Bytes As Byte() = Encoding.ASCII.GetBytes(Testo & vbCrLf)
        mStream.Write(Bytes, 0, Bytes.Length)
        Return Risposta(Attesi)
    End Function

    ''' <summary>
    ''' Legge una risposta del server (anche su piu' righe: "123-" ... "123 ") e la confronta con i
    ''' codici attesi; altrimenti solleva un'eccezione con il testo ricevuto.
    ''' </summary>
    Private Function Risposta(ByVal ParamArray Attesi() As Integer) As Integer
        Dim Riga As String = mLettore.ReadLine()
        If Riga Is Nothing OrElse Riga.Length < 3 Then Throw New Exception("Connessione FTP chiusa dal server")
        mUltimaRisposta = Riga
        If Riga.Length > 3 AndAlso Riga.Chars(3) = "-"c Then
            Dim Fine As String = Riga.Substring(0, 3) & " "
            Do
                Riga = mLettore.ReadLine()
                If Riga Is Nothing Then Throw New Exception("Connessione FTP chiusa dal server")
                mUltimaRisposta &= vbCrLf & Riga
            Loop Until Riga.StartsWith(Fine)
        End If
        Dim Codice As Integer = CInt(mUltimaRisposta.Substring(0, 3))
        If Array.IndexOf(Attesi, Codice) < 0 Then Throw New Exception(Riga)
        Return Codice
    End Function

End Class
