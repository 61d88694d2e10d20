Imports System.Data.SqlServerCe

''' <summary>
''' Application-wide services shared by the forms through Main.cApp: the screen resolution factor
''' of a form (1 on a 96 dpi QVGA device, 1.333 at 128 dpi, 2 on a 192 dpi VGA device), the state of
''' the keyboard shown in the title bar, the placement of the 240x320 designer layout on the real
''' screen, the Bluetooth printer chosen in this session and a scalar query on a given connection.
''' </summary>
Public Class cApplication

    ''' <summary>
    ''' Printer chosen by CollegaBluetooth: -1 until one is picked, and again after CambiaStampante.
    ''' </summary>
    Public StampanteSelezionata As Integer = -1
    Public StampanteSelezionataNome As String
    Public StampanteSelezionataIndirizzoBT As InTheHand.Net.BluetoothAddress

    ''' <summary>
    ''' Resolution factor of the form. Only the three values the image sets exist for are returned.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal f As Form) As Decimal
        Get
            Dim DpiX As Single
            Using g As Graphics = f.CreateGraphics()
                DpiX = g.DpiX
            End Using
            If DpiX >= 192 Then
                Return 2D
            ElseIf DpiX >= 128 Then
                Return 1.333D
            Else
                Return 1D
            End If
        End Get
    End Property

    Public Function Dpi(ByVal f As Form) As Decimal
        Return Item(f)
    End Function

    Public Function DeviceDPI(ByVal f As Form) As Decimal
        Return Item(f)
    End Function

    Public Function GetRisoluzioneApplicazione(ByVal f As Form) As Decimal
        Return Item(f)
    End Function

    Public Function GetCorrDPI(ByVal f As Form) As Decimal
        Return Item(f)
    End Function

    Public Function dpiX(ByVal f As Form) As Decimal
        Return Item(f)
    End Function

    Public Function DecimalScaleDPI(ByVal f As Form) As Decimal
        Return Item(f)
    End Function

    Public Function Risoluzione(ByVal f As Form) As Decimal
        Return Item(f)
    End Function

    ''' <summary>
    ''' With a hardware keyboard (gTastiera) the title shows its input mode, capitals or not; without
    ''' one it shows the icon that opens the on-screen keyboard instead.
    ''' </summary>
    Public Sub InfoTastiera(ByVal Titolo As LANTAVIATitolo)
        If gTastiera Then
            Titolo.StatoTastiera = IIf(Control.IsKeyLocked(Keys.CapsLock), "TASTI", "Tasti")
        Else
            Titolo.StatoTastiera = ""
        End If
        Titolo.TastieraVisibile = Not gTastiera
    End Sub

    ''' <summary>
    ''' The forms are drawn for a 240x320 screen. From the constructor the form is given the size of
    ''' the screen, so the anchored controls follow; from Load the control named NomeControllo (a grid,
    ''' a list or a text box; "" for none) takes the whole width and the height left down to the first
    ''' control below it, or to the bottom of the form.
    ''' </summary>
    Public Sub PosizionaControlliCE(ByVal f As Form, ByVal NomeControllo As String, ByVal InCostruttore As Boolean)
        If InCostruttore Then
            f.ClientSize = Screen.PrimaryScreen.WorkingArea.Size
        End If
        If NomeControllo = "" Then Exit Sub

        Dim Controllo As Control = f.Controls(NomeControllo)
        If Controllo Is Nothing Then Exit Sub
        Dim Fondo As Integer = f.ClientSize.Height
        For Each c As Control In f.Controls
            If c IsNot Controllo AndAlso c.Visible AndAlso c.Dock = DockStyle.None AndAlso c.Top >= Controllo.Bottom Then
                Fondo = Math.Min(Fondo, c.Top)
            End If
        Next
        Controllo.SetBounds(0, Controllo.Top, f.ClientSize.Width, Fondo - Controllo.Top)
    End Sub

    ''' <summary>
    ''' As Main.EseguiScalar, on the connection given. False on a database error or a NULL value;
    ''' a query with no rows gives True with "".
    ''' </summary>
    Public Function EseguiScalar(ByVal Conn As SqlCeConnection, ByVal ComandoSQL As String, ByRef Risultato As String) As Boolean
        Dim Cmd As SqlCeCommand = Nothing
        Try
            Risultato = ""
            Cmd = New SqlCeCommand(ComandoSQL, Conn)
            Dim oRisultato As Object = Cmd.ExecuteScalar
            If IsDBNull(oRisultato) Then Return False
            Risultato = Convert.ToString(oRisultato)
            Return True
        Catch ex As SqlCeException
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try
    End Function

End Class
