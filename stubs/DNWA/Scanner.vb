' Stands in for Denso's DNWA.BHTCL (the BHT handheld's class library): the barcode Scanner, with
' only the members Dorvalin uses.
'
' The scanner is a device simulated by a file. It is named by the environment variable
' DORVALIN_SCANNER; when it is unset or empty, it is "Scanner.txt" beside the exe. While a port is
' open, each line appended to that file is one read: the symbology letter that LastType gives, a
' space and the code, e.g. "A 8001234567906" (EAN-13) or "W 010800555500001110L261201" (GS1-128,
' GTIN and lot; a GS character, Chr(29), may end a variable field). Lines already in the file when
' the port opens are not read. OnDone is raised on the thread that opened the port.
Namespace DNWA.BHTCL

    Public Class Scanner
        Implements IDisposable

        Private mPortOpen As Boolean
        Private mLetto As String = ""
        Private mTipo As Char = ChrW(0)
        Private mLetti As Long
        Private mThread As SynchronizationContext
        Private mAttesa As Timer

        ''' <summary>Raised when a barcode has been read.</summary>
        Public Event OnDone(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New()
        End Sub

        Private Shared ReadOnly Property Percorso() As String
            Get
                Dim Nome As String = Environment.GetEnvironmentVariable("DORVALIN_SCANNER")
                If String.IsNullOrEmpty(Nome) Then Nome = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Scanner.txt")
                Return Nome
            End Get
        End Property

        ''' <summary>Opening starts reading the lines appended from now on; closing stops it.</summary>
        Public Property PortOpen() As Boolean
            Get
                Return mPortOpen
            End Get
            Set(ByVal value As Boolean)
                SyncLock Me
                    If value = mPortOpen Then Return
                    mPortOpen = value
                    If value Then
                        mThread = If(SynchronizationContext.Current, New SynchronizationContext)
                        mLetti = If(File.Exists(Percorso), New FileInfo(Percorso).Length, 0)
                        mAttesa = New Timer(AddressOf Leggi, Nothing, 100, 100)
                    Else
                        mAttesa.Dispose()
                        mAttesa = Nothing
                    End If
                End SyncLock
            End Set
        End Property

        ''' <summary>Hands each complete line appended since the last look to the opening thread.</summary>
        Private Sub Leggi(ByVal Stato As Object)
            SyncLock Me
                If Not mPortOpen OrElse Not File.Exists(Percorso) Then Return
                Dim Nuovi As Byte()
                Using s As New FileStream(Percorso, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                    If s.Length < mLetti Then mLetti = 0
                    s.Position = mLetti
                    Nuovi = New Byte(CInt(s.Length - mLetti) - 1) {}
                    s.Read(Nuovi, 0, Nuovi.Length)
                End Using
                Dim Fine As Integer = Array.LastIndexOf(Nuovi, CByte(10))
                If Fine < 0 Then Return
                mLetti += Fine + 1
                For Each Riga As String In Text.Encoding.UTF8.GetString(Nuovi, 0, Fine).Split(ChrW(10))
                    Riga = Riga.TrimEnd(ChrW(13))
                    If Riga.Length > 2 Then mThread.Post(AddressOf Letto, Riga)
                Next
            End SyncLock
        End Sub

        Private Sub Letto(ByVal Riga As Object)
            If Not mPortOpen Then Return
            mTipo = CStr(Riga)(0)
            mLetto = CStr(Riga).Substring(2)
            RaiseEvent OnDone(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The code of the last read: count characters of it, or all of it with -1.</summary>
        Public Function Input(ByVal count As Integer) As String
            If count < 0 OrElse count > mLetto.Length Then Return mLetto
            Return mLetto.Substring(0, count)
        End Function

        ''' <summary>The symbology of the last read, as its code letter.</summary>
        Public ReadOnly Property LastType() As Char
            Get
                Return mTipo
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            PortOpen = False
        End Sub
    End Class

End Namespace
