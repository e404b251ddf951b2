' The host's part: launches the app, then does for each argument what a user would, then suspends it.
Imports JapaneseToEnglishConversion
Imports Windows.UI.ApplicationSettings
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

Module Program
    Sub Main(args As String())
        Application.Start(Function(p) New App())
        Dim page As Page = CType(Window.Current.Content, Frame).Content
        For Each arg In args
            Dim command = SettingsPane.GetForCurrentView().Commands().FirstOrDefault(Function(c) c.Label = arg)
            If command IsNot Nothing Then
                SettingsPane.Show()
                command.Invoked.Invoke(command)
            Else
                page.FindName("dicTextBox").Text = arg
                page.FindName("okButton").Press()
            End If
        Next
        Application.Current.Suspend()
    End Sub
End Module
