Imports System.Reflection
Imports Dorvalin

''' <summary>
''' The program started as Main starts it (AttivazioneAmbiente: the INI, the flags and the folders
''' beside Dorvalin.exe in the test output) on a database created anew by Ricrea_DATABASE from the
''' shipped TabelleDB.xml.
''' </summary>
Public Module Ambiente
    Private Avviato As Boolean

    ''' <summary>Also finalizes the garbage of earlier tests while this thread waits (see tests/run.sh).</summary>
    Public Sub NuovoDatabase()
        GC.Collect() : GC.WaitForPendingFinalizers()
        Using d As New Dialoghi()
            If Not Avviato Then
                GetType(Main).GetMethod("AttivazioneAmbiente", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
                Avviato = True
            End If
            Dialoghi.FermaMenu()
            Main.Cancella_DATABASE()
            Assert.True(Main.Ricrea_DATABASE(), String.Join(" | ", d.Messaggi))
            Main.OpenDBConnection()
            ' No last document of an earlier test (saved on the clock's day) is left in the flags.
            Main.Aggiorna_Flags(Main.AggiornaFlags.Azzera_DataUltimoDoc)
            Assert.Empty(d.Messaggi)
        End Using
    End Sub

    ''' <summary>
    ''' Runs Azione once Pronto holds, as a person acts once the screen has loaded: not while a
    ''' form's Load pumps messages (its DoEvents, with no modal loop opened since), as the splash's
    ''' does creating a new database and the category screen's does before its campaigns. It runs
    ''' from a timer of its own so that Dialoghi goes on answering the windows Azione opens. A wait
    ''' left over (its screen gone without the condition) ends after 10 s, and acts on no later test.
    ''' </summary>
    Public Sub Appena(ByVal Pronto As Func(Of Boolean), ByVal Azione As Action)
        Dim Fine As Date = Now.AddSeconds(10)
        Dim Attesa As New Timer With {.Interval = 30}
        AddHandler Attesa.Tick, Sub()
                                    If Now > Fine Then Attesa.Dispose() : Return
                                    Dim Ciclo As Diagnostics.StackFrame = New Diagnostics.StackTrace().GetFrames.FirstOrDefault(Function(s) s.GetMethod.Name = "OnLoad" OrElse s.GetMethod.Name = "RunLoop")
                                    If Ciclo IsNot Nothing AndAlso Ciclo.GetMethod.Name = "OnLoad" Then Return
                                    If Not Pronto() Then Return
                                    Attesa.Dispose()
                                    Azione()
                                End Sub
        Attesa.Start()
    End Sub
End Module
