''' <summary>
''' Gathers shared state and shared functions for dispatch and resource work: result and name fields
''' for a dispatch server and a resource, six fields for one drawn rectangle, and functions that
''' take a server, a caption, a resource id, colours or a bitmap size. As written, each function
''' ignores its arguments, returns zero and touches none of the shared fields, so a caller sees the
''' same result whatever it passes.
''' </summary>
Friend Class ForAi21
    Friend Shared ResultCode As Short = Nothing
    Friend Shared DispatchServerName As String = String.Empty
    Friend Shared CaptionText As String = String.Empty

    Friend Shared ResourceResult As Short = Nothing
    Friend Shared ResourceName As String = String.Empty

    '描画用レコード構造体
    Friend Shared DrawLeft As Integer = Nothing
    ''' <summary>
    ''' These six fields together hold the position, size, colour and enabled flag of one drawn
    ''' rectangle. Assigning Nothing leaves each Integer at 0 and the Boolean at False.
    ''' </summary>
    Friend Shared DrawTop As Integer = Nothing
    Friend Shared DrawWidth As Integer = Nothing
    Friend Shared DrawHeight As Integer = Nothing
    Friend Shared DrawColor As Integer = Nothing
    Friend Shared DrawEnabled As Boolean = Nothing

    Friend Shared Function WebDispatchGetSelectWindpwNoText(ByVal DispatchServer As String, ByVal Caption As String) As Short
        Dim ret As Short = 0
        Return ret
    End Function

    Friend Shared Sub WebDispatchCancel(ByVal DispatchServer As Short, ByVal Caption As String)
    End Sub

    Friend Shared Function WebLastErrCode() As Integer
        Dim ret As Integer = 0
        Return ret
    End Function

    Friend Shared Function WebDispatchOpenResource(ByVal DispatchServer As String, ByVal ResourceId As Integer, ByVal DisableCriticalError As Boolean) As Short
        Dim ret As Short = 0
        Return ret
    End Function

    Friend Shared Function WebDispatchCreateBitMap24(ByVal DispatchServer As String, ByVal ResourceId As Integer,
    ByVal ForegroundColorSet As Integer,
    ByVal BackgroundColorSet As Integer, ByVal BitMapWidth As Integer, ByVal BitMapHeight As Integer) As Short
        Dim ret As Short = 0
        Return ret
    End Function

    Friend Shared Function WebDispatchCreateButtonBitMap24(ByVal DispatchServer As String, ByVal ResourceId As Integer,
     ByVal ForegroundColorSet As Integer,
   ByVal BackgroundColorSet As Integer, ByVal BitMapWidth As Integer, ByVal BitMapHeight As Integer) As Short
        Dim ret As Short = 0
        Return ret
    End Function

End Class
