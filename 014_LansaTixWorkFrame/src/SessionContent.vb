''' セッションID、FormBase およびセッションユーザを保持するクラス
Public Class SessionContent

    ''' <summary>
    ''' The fields stay at 0 and Nothing until the matching Friend setter is called.
    ''' </summary>
    Private m_sessionId As Integer
    Private m_formBase As FormBase
    Private m_sessionUser As String

    ''' <summary>
    ''' The constructor and setters are Friend, so only code in this assembly can build and fill an
    ''' instance; other callers get read-only access through the public getters.
    ''' </summary>
    Friend Sub New()
    End Sub

    Friend Sub SetSessionId(ByVal pm_sessionId As Integer)
        m_sessionId = pm_sessionId
    End Sub

    Public Function GetSessionId() As Integer
        Return (m_sessionId)
    End Function

    Friend Sub SetFormBase(ByVal pm_formBase As FormBase)
        m_formBase = pm_formBase
    End Sub

    Public Function GetFormBase() As FormBase
        Return (m_formBase)
    End Function

    Friend Sub SetSessionUser(ByVal pm_sessionUser As String)
        m_sessionUser = pm_sessionUser
    End Sub

    Public Function GetSessionUser() As String
        Return (m_sessionUser)
    End Function

End Class
