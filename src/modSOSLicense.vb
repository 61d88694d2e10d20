' Checks the application's license file through the native License.dll and, when the check fails,
' asks the same library to write a license request file for the user to send on. AutenticaLicenza
' first validates license.lic in the given folder, then reads the last FINOAL item as an expiry
' date and compares it with today. Any positive result code triggers request creation. Both result
' codes are then turned into a two-line message for the user, and the function returns True only
' when the license check yielded zero.
Imports System.Runtime.InteropServices

Module modSOSLicense

    <DllImport("oleaut32.dll", EntryPoint:="SysFreeString")>
    Private Sub SysFreeString(ByVal bSTR As IntPtr)
    End Sub

    Public Declare Function CreateLicenseRequest Lib "License.dll" (ByRef LicenseName As String) As Integer
    Public Declare Function CreateLicenseRequestSN Lib "License.dll" (ByRef LicenseName As String, ByRef SerialNumber As String) As Integer
    Public Declare Function CheckLicense Lib "License.dll" (ByRef LicenseName As String) As Integer
    Public Declare Function CheckLicenseSN Lib "License.dll" (ByRef LicenseName As String, ByRef SerialNumber As String) As Integer
    Public Declare Function ItemCount Lib "License.dll" (ByRef LicenseName As String, ByRef Item As String) As Integer
    Public Declare Sub ItemValue Lib "License.dll" (ByRef LicenseName As String, ByRef Item As String, ByVal Number As Integer, ByRef pValue As IntPtr)

    ''' <summary>
    ''' Both names are joined to the PathLicenza folder; because they are public fields, changing
    ''' them redirects every later check and request.
    ''' </summary>
    Public gFileLic As String = "license.lic"
    Public gFileReqLic As String = "license.req"

    ''' <summary>
    ''' When no SerialNumber is passed, any request is created with CreateLicenseRequest, which
    ''' takes no serial number; otherwise CreateLicenseRequestSN is used.
    ''' </summary>
    Public Function AutenticaLicenza(ByVal PathLicenza As String, ByVal ApplicationName As String, Optional ByVal SerialNumber As String = "") As Boolean
        Dim dataFine As String
        Dim puntatore As IntPtr
        Dim esitoRichiesta As Integer
        Dim dataOggi As String
        Dim fileLicenza As String = System.IO.Path.Combine(PathLicenza, gFileLic)
        Dim fileRichiesta As String = System.IO.Path.Combine(PathLicenza, gFileReqLic)
        Dim numeroVoci As Integer
        Dim messaggio As String
        Dim esitoLicenza As Integer

        If System.IO.File.Exists(fileLicenza) Then
            Try
                ' Any exception here, such as License.dll failing to load, is mapped to -1, which
                ' skips request creation and selects the "cannot load" message.
                esitoLicenza = CheckLicenseSN(fileLicenza, SerialNumber)
            Catch ex As Exception
                esitoLicenza = -1
            End Try
            If esitoLicenza = 0 Then
                dataFine = ""
                ' When several FINOAL items exist, index numeroVoci - 1 picks the last one; a
                ' count of zero leaves dataFine empty.
                numeroVoci = ItemCount(fileLicenza, "FINOAL")
                If numeroVoci > 0 Then
                    Try
                        ItemValue(fileLicenza, "FINOAL", numeroVoci - 1, puntatore)
                        ' The native side hands back a Unicode string pointer that the caller must
                        ' free; the Finally releases it with SysFreeString even when marshaling
                        ' throws, and the Zero test skips freeing when no pointer was set.
                        dataFine = Marshal.PtrToStringUni(puntatore)
                    Catch ex As Exception
                        dataFine = ""
                        MessageBox.Show("ItemValue. Errore:" & ex.Message, "AutenticaLicenza")
                    Finally
                        If Not puntatore.Equals(IntPtr.Zero) Then SysFreeString(puntatore)
                    End Try
                End If
                ' A missing expiry falls back to a fixed early date, so the license counts as
                ' expired whenever today is later than that date.
                If dataFine = "" Then
                    dataFine = "2000/01/01"
                Else
                    ' Reorders a day-first date into year/month/day by character position, e.g.
                    ' "dd/mm/yyyy" gives "yyyy/mm/dd"; the input separators are discarded, but the
                    ' positions must match.
                    dataFine = Mid(dataFine, 7, 4) & "/" & Mid(dataFine, 4, 2) & "/" & Mid(dataFine, 1, 2)
                End If
                ' Builds today's date in the same zero-padded year/month/day form, so that
                ' DateDiff compares like with like.
                dataOggi = Right("0000" & DatePart("yyyy", Now), 4) & "/" & Right("00" & DatePart("m", Now), 2) & "/" & Right("00" & DatePart("d", Now), 2)
                ' DateDiff is negative only when the end date is before today, so the license
                ' stays valid through its last day; code 96 marks it as expired.
                If DateDiff("d", dataOggi, dataFine) < 0 Then esitoLicenza = 96
            End If
        Else
            ' Code 99 means the file is missing; being positive, it also leads to a request file
            ' being created.
            esitoLicenza = 99
        End If

        ' Only positive codes create a request; a -1 from a failed check skips this block, so
        ' esitoRichiesta stays at 0 and the second message line falls to Case Else.
        If esitoLicenza > 0 Then
            Try
                If SerialNumber = "" Then
                    esitoRichiesta = CreateLicenseRequest(fileRichiesta)
                Else
                    esitoRichiesta = CreateLicenseRequestSN(fileRichiesta, SerialNumber)
                End If
            Catch ex As NotSupportedException
                MessageBox.Show("Errore:" & ex.Message)
                esitoRichiesta = -2
            Catch ex As MissingMethodException
                MessageBox.Show("Errore:" & ex.Message)
                esitoRichiesta = -1
            Catch ex As Exception
                MessageBox.Show("Errore:" & ex.Message)
                esitoRichiesta = -1
            Finally
                ' Remaps the result after the call or a caught exception: 0 from the DLL means the
                ' request file was written and becomes 98, any positive code becomes 97, and the
                ' negative codes set in the Catch blocks stay as they are.
                If esitoRichiesta = 0 Then
                    esitoRichiesta = 98
                ElseIf esitoRichiesta > 0 Then
                    esitoRichiesta = 97
                End If
            End Try
        End If

        messaggio = ""
        Select Case esitoLicenza
            Case 1
                messaggio = "Nome file di licenza fornito non valido"
            Case 2
                messaggio = "Impossibile aprire il file di licenza"
            Case 3
                messaggio = "Impossibile scrivere sul file di licenza"
            Case 4
                messaggio = "Impossibile codificare il file nel formato richiesto"
            Case 5
                messaggio = "Licenza non valida!"
            Case 6
                messaggio = "Impossibile chiudere file di licenza"
            Case 99
                messaggio = "File '" & fileLicenza & "' non trovato."
            Case 96
                ' Converts the year/month/day string back to day/month/year by position:
                ' characters 9-10 give the day, 5-8 give "/mm/", and 1-4 give the year.
                messaggio = "Data di validità della licenza " & Mid(dataFine, 9, 2) & Mid(dataFine, 5, 4) & Mid(dataFine, 1, 4) & " scaduta!"
            Case -1
                messaggio = "Impossibile caricare la License.dll"
            Case Else
                messaggio = "Errore non previsto in Autenticazione Licenza"
        End Select
        messaggio &= vbCrLf
        Select Case esitoRichiesta
            Case 1
                messaggio &= "Nome file di licenza fornito non valido"
            Case 2
                messaggio &= "Impossibile aprire il file di licenza"
            Case 3
                messaggio &= "Impossibile scrivere sul file di licenza"
            Case 4
                messaggio &= "Impossibile codificare il file nel formato richiesto"
            Case 5
                messaggio &= "Licenza non valida!"
            Case 6
                messaggio &= "Impossibile chiudere file di licenza"
            Case 98
                messaggio = messaggio & "Richiesta Licenza creata con successo." & vbCrLf & "Inviare il file " & fileRichiesta & " al fornitore del sw."
            Case 97
                messaggio &= "Impossibile creare Richiesta Licenza." & vbCrLf & "Contattare il fornitore del programma."
            Case -2
                messaggio &= "Passaggio parametri errato!"
            Case -1
                messaggio &= "Impossibile caricare la License.dll"
            Case Else
                messaggio &= "Errore non previsto in Creazione Richiesta Licenza"
        End Select
        ' The message is shown for any non-zero license code, negative ones included, and the
        ' function returns True only for code 0.
        If esitoLicenza <> 0 Then MessageBox.Show(messaggio, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Return esitoLicenza = 0
    End Function

End Module
