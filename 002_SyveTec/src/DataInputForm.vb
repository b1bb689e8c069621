''' <summary>
''' Declares a public class that defines no fields, methods or events of its own.
''' </summary>
Public Class DataInputForm

End Class
