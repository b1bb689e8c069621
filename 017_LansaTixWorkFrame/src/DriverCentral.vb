Imports LansaTix.Controls.Extend
''' <summary>
''' 標準の画面基本クラス
''' </summary>
''' <remarks>ドライバークラスの基本クラス</remarks>
''' <summary>
''' Cannot be created directly: it is MustInherit and its only constructor is Protected, so each
''' screen subclasses it.
''' </summary>
Public MustInherit Class DriverCentral
    Inherits FormLocal

    ''' <summary>
    ''' プロテクトコンストラクタ
    ''' </summary>
    ''' <param name="app">アプリケーション基底クラス</param>
    ''' <param name="callerForm">呼び出し元フォーム</param>
    ''' <param name="container">コンポーネントを格納するクラス</param>
    ''' <param name="dockControl">Dockがセットされたコントロール</param>
    ''' <param name="grid">一覧表示用グリッド</param>
    ''' <param name="vScroll">縦スクロールバー</param>
    ''' <param name="subScroll">スクロールバー</param>
    Protected Sub New( _
            ByVal app As FormBase, _
            ByVal callerForm As Form, _
            ByVal container As System.ComponentModel.IContainer, _
            ByVal dockControl As Control, _
            ByVal grid As Control, _
            ByVal vScroll As VScrollBar, _
            ByVal subScroll As VScrollBar)
        ' All seven arguments go to FormLocal unchanged and in the same order, with no checks
        ' here.
        MyBase.New(app, callerForm, container, dockControl, grid, vScroll, subScroll)
    End Sub

End Class
