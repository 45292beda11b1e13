' What the XAML compiler generates for MainPage.xaml on Windows.
Partial Class MainPage
    Friend WithEvents ShowArea As Canvas

    Public Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
        ShowArea = DirectCast(FindName("ShowArea"), Canvas)
    End Sub
End Class
