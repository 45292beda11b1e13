' A plain stand-in for the Windows Runtime host, which these machines lack: only the Windows.*
' members that the app calls. It draws nothing and does no layout or hit testing; it prints the
' window's elements instead, and takes touch gestures as lines typed on standard input.
Namespace Windows.Foundation
    Public Structure Point
        Public Property X As Double
        Public Property Y As Double
    End Structure
End Namespace

Namespace Windows.ApplicationModel
    Public Class SuspendingEventArgs
        Public ReadOnly Property SuspendingOperation As New SuspendingOperation()
    End Class

    Public Class SuspendingOperation
        Friend ReadOnly Deferral As New SuspendingDeferral()

        Public Function GetDeferral() As SuspendingDeferral
            Return Deferral
        End Function
    End Class

    Public Class SuspendingDeferral
        Friend Completed As Boolean

        Public Sub Complete()
            Completed = True
        End Sub
    End Class
End Namespace

Namespace Windows.ApplicationModel.Activation
    Public Enum ApplicationExecutionState
        NotRunning
        Running
        Terminated = 3
    End Enum

    Public Class LaunchActivatedEventArgs
        Public Property PreviousExecutionState As ApplicationExecutionState
        Public Property Arguments As String
    End Class
End Namespace

Namespace Windows.UI.Input
    Public Structure ManipulationDelta
        Public Property Translation As Point
        Public Property Scale As Single
        Public Property Rotation As Single
    End Structure
End Namespace

Namespace Windows.UI.Xaml.Input
    Public Enum ManipulationModes
        None = 0
        All = &HFFFF
    End Enum

    Public Class ManipulationDeltaRoutedEventArgs
        Public Property Delta As ManipulationDelta
    End Class
End Namespace

Namespace Windows.UI.Xaml.Navigation
    Public Class NavigationEventArgs
    End Class
End Namespace

Namespace Windows.UI.Xaml.Media
    Public Class CompositeTransform
        Public Property TranslateX As Double
        Public Property TranslateY As Double
        Public Property ScaleX As Double = 1
        Public Property ScaleY As Double = 1
        Public Property CenterX As Double
        Public Property CenterY As Double
        Public Property Rotation As Double
    End Class
End Namespace

Namespace Windows.UI.Xaml.Media.Imaging
    Public Class BitmapImage
        Public Property UriSource As Uri

        Public Sub New(uriSource As Uri)
            Me.UriSource = uriSource
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml
    Public Class Application
        Public Shared Property Current As Application
        Public Event Suspending(sender As Object, e As SuspendingEventArgs)

        Public Sub New()
            Current = Me
        End Sub

        Protected Overridable Sub OnLaunched(args As LaunchActivatedEventArgs)
        End Sub

        ''' <summary>
        ''' Unlike the real loader, which builds the whole element tree from the markup, this one
        ''' creates only the root's direct children, each by its element name in
        ''' Windows.UI.Xaml.Controls. It keeps only their x:Name and ignores every other attribute
        ''' and any nested element, and it sets each child as the component's Content in turn, so
        ''' only the last one stays.
        ''' </summary>
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            Dim root = XElement.Load(Path.Combine(AppContext.BaseDirectory, resourceLocator.AbsolutePath.TrimStart("/"c)))
            For Each child In root.Elements()
                Dim control As UIElement = Activator.CreateInstance(Type.GetType("Windows.UI.Xaml.Controls." & child.Name.LocalName))
                control.Name = child.Attribute("{http://schemas.microsoft.com/winfx/2006/xaml}Name")?.Value
                component.Content = control
            Next
        End Sub

        ' The host: starts the app as Windows would, then plays the user's input until its end.
        Public Shared Sub Start(callback As Action)
            Environment.CurrentDirectory = AppContext.BaseDirectory
            CultureInfo.CurrentCulture = CultureInfo.InvariantCulture
            Window.Current = New Window()
            callback()
            Current.Run()
        End Sub

        Private Sub Run()
            OnLaunched(New LaunchActivatedEventArgs With {.PreviousExecutionState = ApplicationExecutionState.NotRunning})
            Dim line = Console.ReadLine()
            Do Until line Is Nothing
                If line = "launch" Then
                    OnLaunched(New LaunchActivatedEventArgs With {.PreviousExecutionState = ApplicationExecutionState.Running})
                Else
                    Dim w = line.Split(" "c)
                    Dim touched = Window.Elements(Window.Current.Content).Where(Function(e) e.ManipulationMode <> ManipulationModes.None).ElementAt(CInt(w(0)))
                    touched.RaiseManipulationDelta(New ManipulationDeltaRoutedEventArgs With {.Delta = New ManipulationDelta With {
                        .Translation = New Point With {.X = CDbl(w(1)), .Y = CDbl(w(2))}, .Scale = CSng(w(3)), .Rotation = CSng(w(4))}})
                    Window.Current.Print()
                End If
                line = Console.ReadLine()
            Loop
            Dim args As New SuspendingEventArgs()
            RaiseEvent Suspending(Me, args)
            Console.WriteLine("Suspending deferral completed: " & args.SuspendingOperation.Deferral.Completed)
        End Sub
    End Class

    Public Class DependencyProperty
    End Class

    Public Class UIElement
        Private ReadOnly Values As New Dictionary(Of DependencyProperty, Object)
        Public Property Name As String
        Public Property Width As Double
        Public Property Height As Double
        Public Property RenderTransform As Object
        Public Property ManipulationMode As ManipulationModes
        Public Event ManipulationDelta(sender As Object, e As ManipulationDeltaRoutedEventArgs)

        Public Sub SetValue(dp As DependencyProperty, value As Object)
            Values(dp) = value
        End Sub

        Public Function GetValue(dp As DependencyProperty) As Object
            ' An unset property gives Nothing here, whereas the real GetValue gives the property's
            ' default value, which for Canvas.ZIndexProperty is 0.
            Return Values.GetValueOrDefault(dp)
        End Function

        Public Function FindName(name As String) As Object
            Return Window.Elements(Me).FirstOrDefault(Function(e) e.Name = name)
        End Function

        Friend Sub RaiseManipulationDelta(e As ManipulationDeltaRoutedEventArgs)
            RaiseEvent ManipulationDelta(Me, e)
        End Sub
    End Class

    Public Class Window
        Public Shared Property Current As Window
        Public Property Content As UIElement

        Public Sub Activate()
            Print()
        End Sub

        ' In place of the screen: one line an element, in the window's element order.
        Friend Sub Print()
            For Each e In Elements(Content)
                Dim line = e.GetType().Name
                Dim photo = TryCast(e, Image)
                If photo IsNot Nothing Then
                    Dim t As CompositeTransform = photo.RenderTransform
                    line &= $" {photo.Width}x{photo.Height} {photo.Source.UriSource} translate {t.TranslateX},{t.TranslateY} scale {t.ScaleX},{t.ScaleY} center {t.CenterX},{t.CenterY} rotation {t.Rotation} z-index {If(photo.GetValue(Canvas.ZIndexProperty), 0)}"
                End If
                Console.WriteLine(line)
            Next
        End Sub

        Friend Shared Iterator Function Elements(e As UIElement) As IEnumerable(Of UIElement)
            If e Is Nothing Then Return
            Yield e
            If TypeOf e Is ContentControl Then
                For Each d In Elements(CType(e, ContentControl).Content) : Yield d : Next
            ElseIf TypeOf e Is Canvas Then
                For Each d In CType(e, Canvas).Children : Yield d : Next
            End If
        End Function
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls
    Public Class ContentControl
        Inherits UIElement
        Public Property Content As Object
    End Class

    Public Class Frame
        Inherits ContentControl

        ''' <summary>
        ''' The parameter is ignored here and OnNavigatedTo gets empty arguments, whereas the real
        ''' Frame hands it to the page as NavigationEventArgs.Parameter.
        ''' </summary>
        Public Function Navigate(sourcePageType As Type, parameter As Object) As Boolean
            If Not GetType(Page).IsAssignableFrom(sourcePageType) Then Return False
            Dim page As Page = Activator.CreateInstance(sourcePageType)
            Content = page
            page.OnNavigatedTo(New NavigationEventArgs())
            Return True
        End Function
    End Class

    Public Class Page
        Inherits ContentControl

        Protected Friend Overridable Sub OnNavigatedTo(e As NavigationEventArgs)
        End Sub
    End Class

    Public Class Canvas
        Inherits UIElement
        Public Shared ReadOnly Property ZIndexProperty As New DependencyProperty()
        Public ReadOnly Property Children As New List(Of UIElement)
    End Class

    Public Class Image
        Inherits UIElement
        Public Property Source As BitmapImage
    End Class
End Namespace
