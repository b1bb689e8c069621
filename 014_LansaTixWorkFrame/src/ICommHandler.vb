#If TargetFramework <> "2.0" Then
#End If
Imports System.Web
Imports System

''' @version $Name$ $Revision$ $Date$
Public Interface ICommHandler

    ''' 管理対象のアセンブリがロードされた場合に呼び出される。
    '''
    ''' @param loadedAssemblyName アセンブリ名
    Sub AssemblyLoaded(ByVal loadedAssemblyName As String)

    ''' 管理対象のアセンブリがアンロードされた場合に呼び出される。
    '''
    ''' @param unloadedAssemblyName アセンブリ名
    Sub AssemblyUnloaded(ByVal unloadedAssemblyName As String)

    ''' FormBase オブジェクトが生成された場合に呼び出される
    '''
    ''' @param sessionId セッションID
    Sub FormBaseCreated(ByVal sessionId As Integer)


    ''' FormBase オブジェクトが破棄された場合に呼び出される。
    '''
    ''' @param sessionId セッションID
    ''' @param fBName FormBase オブジェクトのクラス名
    Sub FormBaseDestroyed(ByVal sessionId As Integer, ByVal fBName As String)

    ''' 例外が発生した場合に呼び出される。
    '''
    ''' @param sessionId セッションID
    ''' @param ex 例外オブジェクト
    Sub ExceptionOccured(ByVal sessionId As Integer, ByVal ex As Exception)

End Interface
