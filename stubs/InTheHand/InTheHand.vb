' Stands in for 32feet.NET (InTheHand.Net.Personal): the Bluetooth radio, discovery, pairing and
' serial-port (SPP) connections, with only the members Dorvalin uses.
'
' The Bluetooth printers are a device simulated by files. The folder is named by the environment
' variable DORVALIN_BT_PRINTERS; when it is unset or empty, it is the folder "BTPrinters" beside
' the exe. Each file "<name>.txt" in that folder is one printer in range, named <name>; create an
' empty file to switch a printer on, delete it to take the printer away. Whatever the program
' writes to the stream of a client connected to a printer is appended to that printer's file, so
' the file reads like the printer's paper. Connecting to a printer whose file is missing fails
' with a SocketException (connection timed out), as with a printer that is off or out of range.
Imports System.IO
Imports System.Net.Sockets

Namespace InTheHand.Net

    ''' <summary>The address of a printer: six bytes taken from its name, so it stays the same.</summary>
    Public NotInheritable Class BluetoothAddress
        Friend ReadOnly Nome As String

        Friend Sub New(ByVal nome As String)
            Me.Nome = nome
        End Sub

        Public Overrides Function ToString() As String
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                Dim h As Byte() = md5.ComputeHash(Text.Encoding.UTF8.GetBytes(Nome))
                Return BitConverter.ToString(h, 0, 6).Replace("-", "")
            End Using
        End Function
    End Class

    Public Class BluetoothEndPoint
        Friend ReadOnly Indirizzo As BluetoothAddress
        Friend ReadOnly Servizio As Guid

        Public Sub New(ByVal address As BluetoothAddress, ByVal service As Guid)
            Indirizzo = address
            Servizio = service
        End Sub
    End Class

End Namespace

Namespace InTheHand.Net.Bluetooth

    Public Enum RadioMode
        PowerOff
        Connectable
        Discoverable
    End Enum

    ''' <summary>The local radio; it starts on (Connectable) and keeps the mode it is given.</summary>
    Public NotInheritable Class BluetoothRadio
        Private Shared ReadOnly mPrimaria As New BluetoothRadio()
        Private mModo As RadioMode = RadioMode.Connectable

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property PrimaryRadio() As BluetoothRadio
            Get
                Return mPrimaria
            End Get
        End Property

        Public Property Mode() As RadioMode
            Get
                Return mModo
            End Get
            Set(ByVal value As RadioMode)
                mModo = value
            End Set
        End Property
    End Class

    Public NotInheritable Class BluetoothService
        Private Sub New()
        End Sub

        ''' <summary>The Serial Port Profile service class.</summary>
        Public Shared ReadOnly SerialPort As New Guid("00001101-0000-1000-8000-00805F9B34FB")
    End Class

    ''' <summary>Pairing: a printer given a PIN counts as authenticated for the rest of the run.</summary>
    Public NotInheritable Class BluetoothSecurity
        Private Shared ReadOnly mAccoppiate As New HashSet(Of String)

        Private Sub New()
        End Sub

        Public Shared Function SetPin(ByVal device As BluetoothAddress, ByVal pin As String) As Boolean
            SyncLock mAccoppiate
                mAccoppiate.Add(device.Nome)
            End SyncLock
            Return True
        End Function

        Friend Shared Function Accoppiata(ByVal device As BluetoothAddress) As Boolean
            SyncLock mAccoppiate
                Return mAccoppiate.Contains(device.Nome)
            End SyncLock
        End Function
    End Class

End Namespace

Namespace InTheHand.Net.Sockets

    Public Class BluetoothDeviceInfo
        Private ReadOnly mIndirizzo As BluetoothAddress

        Friend Sub New(ByVal nome As String)
            mIndirizzo = New BluetoothAddress(nome)
        End Sub

        Public ReadOnly Property DeviceName() As String
            Get
                Return mIndirizzo.Nome
            End Get
        End Property

        Public ReadOnly Property DeviceAddress() As BluetoothAddress
            Get
                Return mIndirizzo
            End Get
        End Property

        Public ReadOnly Property Authenticated() As Boolean
            Get
                Return Bluetooth.BluetoothSecurity.Accoppiata(mIndirizzo)
            End Get
        End Property
    End Class

    ''' <summary>A client of one printer's serial port; see the file header for where prints go.</summary>
    Public Class BluetoothClient
        Private mStream As FileStream

        Public Sub New()
        End Sub

        ''' <summary>The printer folder, from DORVALIN_BT_PRINTERS or "BTPrinters" beside the exe.</summary>
        Private Shared Function CartellaStampanti() As String
            Dim cartella As String = Environment.GetEnvironmentVariable("DORVALIN_BT_PRINTERS")
            If String.IsNullOrEmpty(cartella) Then cartella = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BTPrinters")
            Return cartella
        End Function

        ''' <summary>One device per "*.txt" file in the printer folder, sorted by name.</summary>
        Public Function DiscoverDevices() As BluetoothDeviceInfo()
            Dim cartella As String = CartellaStampanti()
            If Not Directory.Exists(cartella) Then Return New BluetoothDeviceInfo() {}
            Dim files As String() = Directory.GetFiles(cartella, "*.txt")
            Array.Sort(files, StringComparer.Ordinal)
            Return Array.ConvertAll(files, Function(f) New BluetoothDeviceInfo(Path.GetFileNameWithoutExtension(f)))
        End Function

        Public Sub Connect(ByVal remoteEP As BluetoothEndPoint)
            Dim nomeFile As String = Path.Combine(CartellaStampanti(), remoteEP.Indirizzo.Nome & ".txt")
            If Not File.Exists(nomeFile) Then Throw New SocketException(10060)
            mStream = New FileStream(nomeFile, FileMode.Append, FileAccess.Write, FileShare.Read)
        End Sub

        Public Function GetStream() As Stream
            If mStream Is Nothing Then Throw New InvalidOperationException("Not connected.")
            Return mStream
        End Function

        Public Sub Close()
            If mStream IsNot Nothing Then mStream.Dispose()
            mStream = Nothing
        End Sub
    End Class

End Namespace
