''' アプリケーションイベントの通知を受け取るハンドラ。
''' FormCentral.AddAppEventHandler で登録し、FormCentral.RaiseAppEvent で呼び出される。
Public Interface IAppEventHandler

    ''' アプリケーションイベントが発生した場合に呼び出される。
    '''
    ''' @param pm_eventSender イベントを発生させた FormCentral
    ''' @param pm_args イベントの引数
    Sub AppEventOccured(ByVal pm_eventSender As Object, ByVal pm_args As Object)

End Interface
