''' <summary>
''' Empty class with no members and no behavior in it.
''' </summary>
Public Class Licenza_DralaRen_1020_VELBENIX

End Class
