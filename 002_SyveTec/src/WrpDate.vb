''' <summary>
''' Wraps a DateTime, either given directly or parsed with the current culture, and formats it
''' through DateTime.ToString or VB's Format function.
''' </summary>
Public Class WrpDate

	Public DateV As DateTime

	Public Sub New(ByVal DateValue As DateTime)
		Me.DateV = DateValue
	End Sub

	Public Sub New(ByVal DateStr As String)

		DateV = DateTime.Parse(DateStr)

	End Sub

	Public Overloads Function ToString(ByVal FormatStr As String) As String

		Return DateV.ToString(FormatStr)

	End Function

	Public Function ToStringVB(ByVal FormatStr As String) As String

		Return Format(Me.DateV, FormatStr)

	End Function


End Class
