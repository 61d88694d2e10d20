''' <summary>
''' Login splash form: on load it reads agent data and fills the date and time fields from the
''' clock, and on Start it checks any edited time, checks user and password, writes any edited date
''' through TimeTool, may import data, and then opens the menu modally. The pDateChanged and
''' pTimeChanged flags link the change handlers to the save methods, so only edits the user makes
''' are written back. The admin password, or the per-user change flags, unlock the date and time
''' fields.
''' </summary>
Public Class frmSplash

  Private clsTimeTool As New TimeTool
  ''' <summary>
  ''' Set by DTPicker_ValueChanged and read by SalvaDataSistema.
  ''' </summary>
  Private pDateChanged As Boolean
  ''' <summary>
  ''' Set when cOra or cMinuti changes, read and cleared by SalvaOraSistema.
  ''' </summary>
  Private pTimeChanged As Boolean

  Private Sub cmdStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStart.Click
    EseguiStart()
  End Sub

  Private Sub EseguiStart()
    Application.DoEvents()
    ' This guard also covers the Enter key path from frmMenu_KeyPress, which can run while Start
    ' is disabled after a bad clock read.
    If Not cmdStart.Enabled Then
    Else
      Me.Enabled = False
      Dim bLogin As Boolean = SalvaOraSistema() AndAlso Ctrl_Utente()
      If bLogin Then SalvaDataSistema()
      ' AndAlso short-circuits: the login is checked only if the time is valid, and the date
      ' change only if the login passed. The date is saved only after the login passed.
      If bLogin AndAlso modDocumenti.Check_CambioData(DTPicker.Value) Then
        ' Only a True result closes and restarts the database connection; on False the menu still
        ' opens.
        If modDati.ImportazioneDati(Main.gImportPath, "PA" & Main.gCodAgente & ".xip", Main.gRicreaDBPreImport) Then
          Main.CloseDBConnection()
          Main.WarmBoot()
        End If
        modForms.formMENU_New(Me)
        modForms.formMENU.ShowDialog()
        ' Mono does not close a disabled form: enabled again, the splash closes and ends the run.
        Me.Enabled = True
        Close()
      Else
        Me.Enabled = True
      End If
    End If
  End Sub

  Private Sub control_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cPassword.KeyDown
    If Not Me.Visible Then
    Else
      Select Case e.KeyCode
        Case Keys.Enter
          ' Enter in the password box is always marked handled, so it never reaches the form's own
          ' key handlers.
          If Not LantaviaTitolo1.pbTastiera.Visible Then
            e.Handled = True
          Else
            e.Handled = True
            If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
          End If
      End Select
    End If
  End Sub

  Private Sub cPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPassword.TextChanged
    ' Runs on each keystroke; the trimmed password is compared to gPWAdmin ignoring case, while
    ' Ctrl_Utente compares it exactly.
    DTPicker.Enabled = (cPassword.Text.Trim.ToUpper = Main.gPWAdmin.ToUpper) Or Main.gCambioDataUtente
    cOra.Enabled = (cPassword.Text.Trim.ToUpper = Main.gPWAdmin.ToUpper) Or Main.gCambioOraUtente
    cMinuti.Enabled = (cPassword.Text.Trim.ToUpper = Main.gPWAdmin.ToUpper) Or Main.gCambioOraUtente
  End Sub

  Private Sub textBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMinuti.LostFocus, cOra.LostFocus, cPassword.LostFocus, cUtente.LostFocus
    ' Pairs with textBox_GotFocus when gTastiera is False: entering a field calls AttivaTastiera
    ' if TastieraAttiva is False, and leaving calls it if it is True.
    If Not Main.gTastiera AndAlso LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
  End Sub

  Private Sub frmSplash_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    Main.cApp.InfoTastiera(LantaviaTitolo1)
  End Sub

  Private Sub frmSplash_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    Main.cApp.InfoTastiera(LantaviaTitolo1)
  End Sub

  Private Sub frmMenu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    If Main.gTastiera Then
      ' Keys count only when gTastiera is True: 27 (Esc) closes the form and 13 (Enter) runs
      ' EseguiStart.
      If Asc(e.KeyChar) = 27 Then
        e.Handled = True
        Close()
      End If
      If Asc(e.KeyChar) = 13 Then
        e.Handled = True
        EseguiStart()
      End If
    End If
  End Sub

  Private Sub textBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMinuti.GotFocus, cOra.GotFocus, cPassword.GotFocus, cUtente.GotFocus
    If Not Main.gTastiera AndAlso Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
  End Sub

  Private Sub cOraMinuti_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMinuti.TextChanged, cOra.TextChanged
    pTimeChanged = True
  End Sub

  Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Start()
    FormBorderStyle = Windows.Forms.FormBorderStyle.None
    WindowState = FormWindowState.Maximized
  End Sub

  Private Sub Start()
    Dim bOk As Boolean = False
    Me.Enabled = False
    Application.DoEvents()
    lDemo.Visible = False
    lVersione.Text = "Vers. " & Main.gVersion
    cPassword.Focus()
    cAgenteS.Text = Main.gCodAgente
    Dim dData As DateTime
    If System.IO.File.Exists(Main.gDatabaseFile) Then
      Main.OpenDBConnection("")
      modDocumenti.GetDatiAgente()
      ' Padding to 45 characters first lets Substring(0, 45) work on shorter names; for example
      ' "ABC" is padded, cut, then trimmed back to "ABC".
      cAgenteS.Text = cAgenteS.Text & "-" & Main.gAgenteRagSociale.PadRight(45).Substring(0, 45).Trim
      modDati.Check_DBVersion()
      Main.CloseDBConnection()
    Else
      Main.gAgenteRagSociale = ""
      Main.gTargaCamion = ""
      Main.gAgenteModPrezzi = False
      Main.gAgenteModSconti = False
    End If
    Try
      ' If the built date string can't be converted, the catch disables Start, so login can't go
      ' on until the regional settings are changed.
      dData = CDate(Format(Now, TimeTool.SystemDate_Day & "/" & TimeTool.SystemDate_Month & "/" & TimeTool.SystemDate_Year))
      DTPicker.Value = dData
      cOra.Text = DateTime.Now.Hour.ToString.PadLeft(2, "0"c)
      cMinuti.Text = DateTime.Now.Minute.ToString.PadLeft(2, "0"c)
      cmdStart.Enabled = True
    Catch ex As Exception
      MessageBox.Show("Errore! Impostare Fuso Orario su 'GMT +1 Berlin,Rome' e" & vbCrLf & "Regional Settings su 'Italian(Italy)'", "Data e Ora", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
      cmdStart.Enabled = False
    End Try
    ' Setting DTPicker.Value and the hour and minute text above fires the change handlers, so both
    ' flags are cleared here to count only later user edits.
    pDateChanged = False
    pTimeChanged = False
    cUtente.Text = Main.gUtente
    cPassword.Text = ""
    DTPicker.Enabled = (cPassword.Text.Trim.ToUpper = Main.gPWAdmin.ToUpper) Or Main.gCambioDataUtente
    cOra.Enabled = (cPassword.Text.Trim.ToUpper = Main.gPWAdmin.ToUpper) Or Main.gCambioOraUtente
    cMinuti.Enabled = (cPassword.Text.Trim.ToUpper = Main.gPWAdmin.ToUpper) Or Main.gCambioOraUtente
    Me.Enabled = True
    cPassword.Focus()
    ' A missing database is rebuilt after the form is shown; if that fails, the form closes and
    ' the connection is never opened.
    If Not System.IO.File.Exists(Main.gDatabaseFile) Then
      bOk = Main.Ricrea_DATABASE()
      If Not bOk Then
        Close()
        Exit Sub
      End If
    End If
    Main.OpenDBConnection("")
  End Sub

  Private Sub SalvaDataSistema()
    Try
      If pDateChanged Then
        TimeTool.SystemDate_Year = DTPicker.Value.Year.ToString
        TimeTool.SystemDate_Month = DTPicker.Value.Month.ToString
        TimeTool.SystemDate_Day = DTPicker.Value.Day.ToString
      End If
    Catch ex As Exception
      MessageBox.Show("SalvaDataSistema. Errore:" & ex.Message)
    End Try
  End Sub

  Private Function SalvaOraSistema() As Boolean
    Dim bRet As Boolean
    Try
      bRet = True
      If pTimeChanged Then
        ' Non-numeric text makes CInt throw, which lands in the same catch as an out-of-range
        ' value: "24" or "ab" return False, while "7" passes.
        If CInt(cOra.Text) < 0 Or CInt(cOra.Text) > 23 Then Throw New Exception("ORA inserita non valida!")
        If CInt(cMinuti.Text) < 0 Or CInt(cMinuti.Text) > 59 Then Throw New Exception("ORA inserita non valida!")
        TimeTool.SystemTime_Hour = cOra.Text
        TimeTool.SystemTime_Minute = cMinuti.Text
      End If
    Catch ex As Exception
      bRet = False
      MessageBox.Show("ORA inserita non valida!", "Cambio ORA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    Finally
      SalvaOraSistema = bRet
      ' Refilling these boxes fires cOraMinuti_TextChanged, so pTimeChanged must be cleared after
      ' it, as the next line does.
      cOra.Text = DateTime.Now.Hour.ToString.PadLeft(2, "0"c)
      cMinuti.Text = DateTime.Now.Minute.ToString.PadLeft(2, "0"c)
      pTimeChanged = False
    End Try
  End Function

  Private Function Ctrl_Utente() As Boolean
    Dim bOk As Boolean
    Try
      bOk = False
      ' And binds tighter than Or, so the admin password passes with any user name, and user plus
      ' password pass only when both match exactly after trimming.
      If cUtente.Text.Trim = Main.gUtente And cPassword.Text.Trim = Main.gPassword Or cPassword.Text.Trim = Main.gPWAdmin Then bOk = True
    Catch ex As Exception
      MsgBox(ex.Message)
      bOk = False
    Finally
      If Not bOk Then
        MessageBox.Show("Utente NON ABILITATO!", "CONTROLLO UTENTE", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
        cPassword.Focus()
      End If
      Ctrl_Utente = bOk
    End Try
  End Function

  Private Sub DTPicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPicker.ValueChanged
    ' Programmatic sets also fire this, which is why Start clears the flag after filling the
    ' picker.
    pDateChanged = True
  End Sub

End Class
