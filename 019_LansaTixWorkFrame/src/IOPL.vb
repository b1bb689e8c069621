''' <summary>
''' Empty internal class holding only a parameterless constructor.
''' </summary>
Friend Class IOPL

    Public Sub New()
    End Sub

End Class
