' A price item whose Getランク override always gives TankaItem rank "B".
Namespace Item
    Public Class 単価B
        Inherits TankaItem

        Protected Overrides Function Getランク() As String
            Return "B"
        End Function

    End Class
End Namespace
