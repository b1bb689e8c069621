' A price item whose Getランク override always gives TankaItem rank "C".
Namespace Item
    Public Class 単価C
        Inherits TankaItem

        Protected Overrides Function Getランク() As String
            Return "C"
        End Function

    End Class
End Namespace
