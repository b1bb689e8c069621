Friend Class CommConstants
    'complete list of REQUEST code
    Friend Const REQUEST_HookMethod_AnyReturn As Byte = 11
    Friend Const REQUEST_HookMethod_Check As Byte = 12
    Friend Const REQUEST_HookMethod_Short As Byte = 13
    Friend Const REQUEST_HookMethod_Boolean As Byte = 14
    Friend Const REQUEST_HookMethod_Object As Byte = 15
    Friend Const REQUEST_HookMethod_InitVal As Byte = 16
    Friend Const REQUEST_HookMethod_Integer As Byte = 17
    'last const of HookMethod
    Friend Const REQUEST_HookMethod_LastConst As Byte = 19
    Friend Const REQUEST_Load As Byte = 61
    Friend Const REQUEST_Unload As Byte = 62
    Friend Const REQUEST_FormLoad As Byte = 63
    Friend Const REQUEST_FormUnload As Byte = 64
    Friend Const REQUEST_BeginPrgALcl As Byte = 65
    Friend Const REQUEST_Command As Byte = 66
    Friend Const REQUEST_InitializeAll As Byte = 71
    Friend Const REQUEST_InitializePartially As Byte = 72
    Friend Const REQUEST_RecalcAll As Byte = 73
    Friend Const REQUEST_RecalcPartially As Byte = 74
    'complete list of RESPONSE code from local to server as Request-Response style
    ' do not use partial Response code as Request-Response style
    Friend Const LOCALRESPONSE_MsgBox As Byte = 82
    Friend Const LOCALRESPONSE_MsgLibrary As Byte = 83
    Friend Const LOCALRESPONSE_invokeLocal As Byte = 84
    Friend Const LOCALRESPONSE_InitializeAll As Byte = 85
    Friend Const LOCALRESPONSE_InitializePartially As Byte = 86
    'complete list of RESPONSE code from server
    Friend Const SERVER_Response As Byte = 91
    Friend Const SERVER_ResponseAppend As Byte = 90
    Friend Const SERVER_ResponseIndicate As Byte = 89
    Friend Const SERVER_ResponseUpdate As Byte = 88
    Friend Const SERVER_MsgBox As Byte = 92
    Friend Const SERVER_MsgLibrary As Byte = 93
    Friend Const SERVER_invokeLocal As Byte = 94
    Friend Const SERVER_InitializeAll As Byte = 95
    Friend Const SERVER_InitializePartially As Byte = 96
    'complete list of ERROR code
    Friend Const SERVER_ErrorResponse As Byte = 99

    'format Bytes constant
    Friend Const BUFFER_InitialSize As Integer = 1024 'バッファの初期値
End Class
