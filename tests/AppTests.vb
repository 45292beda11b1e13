''' <summary>
''' Each test runs the whole program through App.Main, with a script as standard input and the
''' printed screens captured from standard output, so every run builds a fresh Window.Current and
''' Photos is only meaningful after Run. A script line is either launch or a gesture: the index
''' among elements whose ManipulationMode is not None, then X and Y translation, scale and rotation.
''' Gestures add up: 10,20 then 1,2 give a translation of 11,22, scales 2 and 2 give 4, and
''' rotations 30 and 5 give 35. Splitting the output at Frame gives one part per printed screen, so
''' part 2 follows the gesture and part 3 the relaunch.
''' </summary>
Public Class AppTests
    ' Starts the program as it starts itself, with the user's gestures on standard input.
    Private Shared Function Run(input As String) As String
        Dim output As New StringWriter()
        Console.SetIn(New StringReader(input))
        Console.SetOut(output)
        App.Main()
        Return output.ToString()
    End Function

    Private Shared Function Photos() As List(Of Image)
        Dim page = DirectCast(DirectCast(Window.Current.Content, Frame).Content, MainPage)
        Return page.ShowArea.Children.Cast(Of Image)().ToList()
    End Function

    <Fact>
    Public Sub LaunchLaysEveryListedPhotoOnTheCanvas()
        Run("")
        Dim names = XElement.Load("photo_etc.xml").Descendants("情報").Select(Function(e) "ms-appx:///Images/" & e.Element("画像名").Value)
        Assert.Equal(names, Photos().Select(Function(p) p.Source.UriSource.ToString()))
        Assert.All(Photos(), Sub(p) Assert.Equal({640.0, 480.0}, {p.Width, p.Height}))
    End Sub

    <Fact>
    Public Sub TouchMovesZoomsTurnsAndRaisesThePhoto()
        Run("0 10 20 2 30" & vbLf & "0 1 2 2 5" & vbLf & "2 -5 5 0.5 -15" & vbLf)
        Dim shown = Photos()
        Dim t As CompositeTransform = shown(0).RenderTransform
        Assert.Equal({11.0, 22.0, 4.0, 4.0, 320.0, 240.0, 35.0}, {t.TranslateX, t.TranslateY, t.ScaleX, t.ScaleY, t.CenterX, t.CenterY, t.Rotation})
        t = shown(1).RenderTransform
        Assert.Equal({0.0, 0.0, 1.0, 1.0, 0.0}, {t.TranslateX, t.TranslateY, t.ScaleX, t.ScaleY, t.Rotation})
        Assert.True(shown(2).GetValue(Canvas.ZIndexProperty) > shown(0).GetValue(Canvas.ZIndexProperty))
    End Sub

    <Fact>
    Public Sub RelaunchKeepsThePageAndItsPhotos()
        Dim screens = Run("0 10 20 2 30" & vbLf & "launch" & vbLf).Split("Frame")
        Assert.Contains("translate 10,20", screens(2))
        Assert.Equal(screens(2), screens(3).Split("Suspending")(0))
    End Sub

    <Fact>
    Public Sub LeavingTheAppCompletesTheSuspendingDeferral()
        Assert.EndsWith("Suspending deferral completed: True" & Environment.NewLine, Run(""))
    End Sub
End Class
