' Builds a touch-driven photo canvas from photo_etc.xml. Each 情報 element's 画像名 names a file under
' the packaged Images folder, which becomes a 640×480 Image placed in ShowArea. Every image gets
' its own CompositeTransform and a manipulation handler that accumulates drag, pinch and rotation
' into it. One counter shared by all handlers lifts the photo being touched above the others.
Imports Microsoft.VisualBasic
Imports System
Imports System.Linq
Imports System.Runtime.InteropServices.WindowsRuntime
Imports System.Xml.Linq
Imports Windows.Foundation
Imports Windows.Foundation.Collections
Imports Windows.Foundation.Metadata
Imports Windows.Storage
Imports Windows.Storage.FileProperties
Imports Windows.Storage.Pickers
Imports Windows.Storage.Streams
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.UI.Xaml.Data
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.UI.Xaml.Navigation
''' <summary>
''' それ自体で使用できる空白ページまたはフレーム内に移動できる空白ページ
''' </summary>
Public NotInheritable Class MainPage
    Inherits Page
    Protected Overrides Sub OnNavigatedTo(ByVal e As Windows.UI.Xaml.Navigation.NavigationEventArgs)
        ' Every handler lambda captures this one variable, so all photos share the counter and the
        ' most recently manipulated photo gets the highest z-index.
        Dim ZIndex As Integer = 0
        ' Runs on every navigation to this page, loading the file again and adding its images to
        ' ShowArea.
        Dim doc As XElement = XElement.Load("photo_etc.xml")
        For Each photoinfoElement In doc.Descendants("情報")

            Dim photo As New Image()
            photo.Width = 640
            photo.Height = 480
            ' An entry without a 画像名 child makes Element return Nothing, and .Value then throws
            ' NullReferenceException.
            photo.Source = New BitmapImage(New Uri("ms-appx:///Images/" + photoinfoElement.Element("画像名").Value, UriKind.Absolute))
            photo.RenderTransform = New CompositeTransform()

            ' タッチ操作の処理を有効にする
            photo.ManipulationMode = ManipulationModes.All
            ' イベントリスナを登録する
            AddHandler photo.ManipulationDelta, _
                Sub(mySender As Object, myArgs As ManipulationDeltaRoutedEventArgs)
                    ' RenderTransform は CompositeTransform と仮定している
                    Dim tg As CompositeTransform = DirectCast(photo.RenderTransform, CompositeTransform)
                    ' 移動
                    tg.TranslateX += myArgs.Delta.Translation.X
                    ' Translation deltas add up, so the position is the running sum of all drag
                    ' steps.
                    tg.TranslateY += myArgs.Delta.Translation.Y
                    ' 拡大・縮小
                    tg.ScaleX *= myArgs.Delta.Scale
                    ' Scale deltas multiply: two events of 1.1 give 1.21, and both axes use the
                    ' same factor, which keeps the aspect ratio.
                    tg.ScaleY *= myArgs.Delta.Scale
                    ' 中央（ハードコーディング）
                    tg.CenterX = 320
                    ' 320 and 240 are half of 640×480, so scaling and rotation pivot on the image
                    ' centre.
                    tg.CenterY = 240
                    ' 回転
                    tg.Rotation += myArgs.Delta.Rotation
                    ' z-index を調整する
                    photo.SetValue(Canvas.ZIndexProperty, ZIndex)
                    ' Increments once per delta event, not once per touch, so the value climbs
                    ' steadily during a drag.
                    ZIndex += 1
                End Sub

            ShowArea.Children.Add(photo)
        Next
    End Sub
    Public Sub New()
        ' Loads the XAML, which creates the ShowArea canvas used in OnNavigatedTo.
        Me.InitializeComponent()
    End Sub


End Class
