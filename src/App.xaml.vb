' Starts the app and shows the main page. On launch it reuses the Frame already in the window, or
' creates one and makes it the window's content. It navigates that frame to MainPage only when no
' page is shown yet, then activates the window. On suspension it takes a deferral and completes it
' at once, so no state is saved.
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices.WindowsRuntime
Imports Windows.ApplicationModel
Imports Windows.ApplicationModel.Activation
Imports Windows.Foundation
Imports Windows.Foundation.Collections
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.UI.Xaml.Data
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Navigation
''' <summary>
''' アプリケーション固有の動作を提供し、既定のアプリケーション クラスを補完します。
''' </summary>
Partial NotInheritable Class App
    Inherits Application

    ''' <summary>
    ''' アプリケーション オブジェクトを初期化します。これは、実行される作成したコードの
    ''' 最初の行であり、main() または WinMain() と論理的に等価です。
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' アプリケーションがエンド ユーザーによって正常に起動されたときに呼び出されます。
    ''' 指定されたビューが起動時に表示されます。
    ''' </summary>
    ''' <param name="args">起動要求とプロセスの詳細が格納されます。</param>
    Protected Overrides Sub OnLaunched(args As Windows.ApplicationModel.Activation.LaunchActivatedEventArgs)
        ' DirectCast of empty window content yields Nothing, which is the first-launch case tested
        ' below.
        Dim rootFrame = DirectCast(Window.Current.Content, Frame)

        ' アプリケーションの初期化を繰り返しても、ウィンドウにコンテンツが既にある場合は、
        ' アクティブ化が確認されていることを確認するだけで十分です
        If rootFrame Is Nothing Then
            ' ナビゲーション コンテキストとして動作するフレームを作成し、ナビゲートしてから
            ' ウィンドウ内のフレームに配置します
            rootFrame = New Frame()

            If args.PreviousExecutionState = ApplicationExecutionState.Terminated Then
            End If

            ' フレームを現在のウィンドウに配置します
            Window.Current.Content = rootFrame
        End If

        ' Content is Nothing only before any navigation, so a repeated launch with a page already
        ' showing skips this and just activates the window; the launch argument string becomes
        ' MainPage's navigation parameter.
        If rootFrame.Content Is Nothing Then
            ' ナビゲーション スタックが復元されたときに、最初の
            ' ページにナビゲート パラメーターを渡し、必要に応じて
            'ウィンドウをアクティブ化するスタックを作成します
            If Not rootFrame.Navigate(GetType(MainPage), args.Arguments) Then
                ' Navigate returns False when the page cannot be created, and throwing here stops
                ' the launch instead of activating an empty window.
                Throw New Exception("Failed to create initial page")
            End If
        End If

        ' ウィンドウがアクティブであることを確認します
        Window.Current.Activate()
    End Sub

    ''' <summary>
    ''' アプリケーションの実行が中断される際に呼び出されます。
    ''' アプリケーションの状態は、アプリケーションが
    ''' 終了するか再開されるかにかかわらず、メモリの内容を
    ''' 変更せずに保持して保存されます。
    ''' </summary>
    ''' <param name="sender">一時停止要求の送信元。</param>
    ''' <param name="e">一時停止要求の詳細。</param>
    Private Sub OnSuspending(sender As Object, e As SuspendingEventArgs) Handles Me.Suspending
        ' The deferral holds suspension until Complete is called; with nothing in between,
        ' suspension goes ahead immediately.
        Dim deferral = e.SuspendingOperation.GetDeferral()
        deferral.Complete()
    End Sub

End Class
