' Specializes the data-input base for Hanbai screens. BeginPrg defers wholly to the base, and five
' shared one-byte arrays hold the request codes 1 to 5.
Imports SyveTec
Namespace Global.Hanbai
Public MustInherit Class HanbaiDataInputApp
	Inherits SyveTec.DataInputApp

	Public Overrides Function BeginPrg(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
		Return MyBase.BeginPrg(FB)
	End Function

	Public Shared ReadOnly REQUEST_DENNUMBER_SLIST As Byte() = {1}
	Public Shared ReadOnly REQUEST_TOKCODE_SLIST As Byte() = {2}
	Public Shared ReadOnly REQUEST_SHOCODE_SLIST As Byte() = {3}
	Public Shared ReadOnly REQUEST_TANCODE_SLIST As Byte() = {4}
	Public Shared ReadOnly REQUEST_TAXCODE_SLIST As Byte() = {5}

End Class
End Namespace
