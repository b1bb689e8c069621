' A price item whose Getランク override always gives TankaItem rank "A".
Namespace Item
    Public Class 単価A
        Inherits TankaItem

        Protected Overrides Function Getランク() As String
            Return "A"
        End Function

    End Class
End Namespace
