Imports System.Reflection

''' <summary>
''' Answers the program's modal windows while a test runs, as the person at the handheld would:
''' each message box is recorded in Messaggi and closed with the next answer queued (OK when none
''' is left); a form of a type given to Quando is handed once to its action.
''' </summary>
Public Class Dialoghi
    Implements IDisposable

    Public ReadOnly Messaggi As New List(Of String)
    ''' <summary>The menus met: the refresh timer is no component of a menu and outlives it.</summary>
    Private Shared ReadOnly Menu As New HashSet(Of frmMenu)
    Private ReadOnly Risposte As New Queue(Of DialogResult)
    Private ReadOnly Azioni As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Visti As New HashSet(Of Form)
    Private WithEvents Orologio As New Timer With {.Interval = 30}

    Public Sub New(ParamArray RisposteMessaggi() As DialogResult)
        For Each r As DialogResult In RisposteMessaggi
            Risposte.Enqueue(r)
        Next
        Orologio.Start()
    End Sub

    Public Sub Quando(Of T As Form)(ByVal Azione As Action(Of T))
        Azioni(GetType(T)) = Sub(f As Form) Azione(CType(f, T))
    End Sub

    Private Sub Orologio_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Orologio.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If TypeOf f Is frmMenu Then Menu.Add(CType(f, frmMenu))
            If Visti.Contains(f) OrElse Not f.Visible Then Continue For
            If f.GetType.Name = "MessageBoxForm" Then
                Visti.Add(f)
                Messaggi.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Risposte.Count > 0, Risposte.Dequeue, DialogResult.OK)
            ElseIf Azioni.ContainsKey(f.GetType) Then
                Visti.Add(f)
                Azioni(f.GetType)(f)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Orologio.Stop()
        Orologio.Dispose()
        FermaMenu()
    End Sub

    ''' <summary>Stops the refresh timer of every disposed menu met, which would tick on it.</summary>
    Public Shared Sub FermaMenu()
        If modForms.formMENU IsNot Nothing Then Menu.Add(modForms.formMENU)
        For Each m As frmMenu In Menu
            If m.IsDisposed Then m.TimerRefresh.Enabled = False
        Next
    End Sub
End Class
