' What the XAML compiler generates on Windows: each InitializeComponent loads its .xaml, and the
' page's fields are set from the elements that it names.
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

Partial Class App
    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///App.xaml"))
    End Sub
End Class

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated>
Partial Class MainPage
    Friend dicTextBox As TextBox
    Friend WithEvents okButton As Button
    Friend GridView1 As GridView

    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
        dicTextBox = FindName("dicTextBox")
        okButton = FindName("okButton")
        GridView1 = FindName("GridView1")
    End Sub
End Class

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated>
Partial Class AboutControl
    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///AboutControl.xaml"))
    End Sub
End Class
