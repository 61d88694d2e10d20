''' <summary>
''' Empty class; it declares no fields, methods or properties.
''' </summary>
Public Class Licenza_Quarenia_Demo_Milano

End Class
