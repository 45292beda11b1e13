' What the XAML compiler generates for App.xaml on Windows.
Partial Class App
    Public Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///App.xaml"))
    End Sub

    Public Shared Sub Main()
        Application.Start(Function() New App())
    End Sub
End Class
