''' <summary>
''' Declares a public class with no members and no behavior of its own.
''' </summary>
Public Class RDBProcedure

End Class
