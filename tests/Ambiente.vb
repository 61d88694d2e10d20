Imports System.Reflection
Imports Dorvalin

''' <summary>
''' The program started as Main starts it (AttivazioneAmbiente: the INI, the flags and the folders
''' beside Dorvalin.exe in the test output) on a database created anew by Ricrea_DATABASE from the
''' shipped TabelleDB.xml.
''' </summary>
Public Module Ambiente
    Private Avviato As Boolean

    Public Sub NuovoDatabase()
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
End Module
