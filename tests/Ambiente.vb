Imports System.Reflection
Imports Dorvalin

''' <summary>
''' The program started as Main starts it (AttivazioneAmbiente: the INI, the flags and the folders
''' beside Dorvalin.exe in the test output) on a database created anew by Ricrea_DATABASE from the
''' shipped TabelleDB.xml.
''' </summary>
Public Module Ambiente
    ''' <summary>Main's settings (values, strings, arrays) as the start left them.</summary>
    Private Avvio As Dictionary(Of FieldInfo, Object)

    ''' <summary>
    ''' Starts each test on the settings of the start, whatever an earlier test changed, then a new
    ''' database. Also finalizes the garbage of earlier tests while this thread waits (see tests/run.sh).
    ''' </summary>
    Public Sub NuovoDatabase()
        GC.Collect() : GC.WaitForPendingFinalizers()
        Using d As New Dialoghi()
            If Avvio Is Nothing Then
                GetType(Main).GetMethod("AttivazioneAmbiente", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
                Avvio = GetType(Main).GetFields(BindingFlags.Public Or BindingFlags.Static).Where(Function(c) Not c.IsLiteral AndAlso Not c.IsInitOnly AndAlso (c.FieldType.IsValueType OrElse c.FieldType.IsArray OrElse c.FieldType Is GetType(String))).ToDictionary(Function(c) c, Function(c) Copia(c.GetValue(Nothing)))
            End If
            For Each c As KeyValuePair(Of FieldInfo, Object) In Avvio
                c.Key.SetValue(Nothing, Copia(c.Value))
            Next
            Dialoghi.FermaMenu()
            Main.Cancella_DATABASE()
            Assert.True(Main.Ricrea_DATABASE(), String.Join(" | ", d.Messaggi))
            Main.OpenDBConnection()
            ' No last document of an earlier test (saved on the clock's day) is left in the flags.
            Main.Aggiorna_Flags(Main.AggiornaFlags.Azzera_DataUltimoDoc)
            Assert.Empty(d.Messaggi)
        End Using
    End Sub

    Private Function Copia(ByVal Valore As Object) As Object
        Return If(TypeOf Valore Is Array, DirectCast(Valore, Array).Clone, Valore)
    End Function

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
