''' <summary>
''' Defines the handler signature for events that pass a sender and a CreazioneTabellaEventArgs.
''' </summary>
Public Delegate Sub CreazioneTabellaEventHandler(sender As System.Object, e As Dorvalin.CreazioneTabellaEventArgs)
