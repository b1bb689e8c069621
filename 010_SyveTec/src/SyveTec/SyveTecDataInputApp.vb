' Base for data-input applications that open an RDBConnection. GetConnection builds it from the
' overridable connection string and SQL type code, so a subclass switches database by overriding
' those two functions. BeginPrg and BeginPrgALcl both return True without condition.
Imports LansaTix.WorkFrame

Namespace SyveTec
Public MustInherit Class SyveTecDataInputApp
    Inherits DataInputApp

    Protected Sub New()
    End Sub

    Public Function BeginPrgALcl(ByVal fB As FormBase) As Boolean
        Return True
    End Function

    Protected Overrides Function GetConnection() As SyveTec.Data.RDBConnection
        Dim Conn As New SyveTec.Data.RDBConnection(GetConnectionString())
        Conn.SetSQLType(GetSQLTypeCode())
        Return Conn
    End Function

    Protected Overridable Function GetConnectionString() As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\Hanbai\Data\Hanbai.mdb;"
    End Function

    Protected Overridable Function GetSQLTypeCode() As Integer
        Return 990 ' Access 2003 利用以外は override してください
    End Function

    Public Overrides Function BeginPrg(ByVal fB As FormBase) As Boolean
        Return True
    End Function
End Class
End Namespace
