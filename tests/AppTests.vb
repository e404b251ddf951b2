Imports System.Net
Imports System.Net.Http
Imports JapaneseToEnglishConversion
Imports Windows.UI.ApplicationSettings
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Xunit

' One class, so that its tests, which share the app, its window and the console, run one after another.
Public Class AppTests
    ''' <summary>
    ''' Shared by every test: the MainPage that the first launch navigated to, read once from the
    ''' window's frame.
    ''' </summary>
    Private Shared ReadOnly Page As Page

    Shared Sub New()
        NetDic.Program.Start("8091")
        HttpClient.DefaultProxy = New WebProxy("http://127.0.0.1:8091")
        Application.Start(Function(p) New App())
        Page = CType(Window.Current.Content, Frame).Content
    End Sub

    ' What the stand-in shows while the action runs.
    Private Shared Function Seen(action As Action) As String
        Dim shown As New IO.StringWriter, old = Console.Out
        Console.SetOut(shown)
        action()
        Console.SetOut(old)
        ' TrimEnd drops the newline that WriteLine leaves after the last line, so expected strings
        ' need none, while output of several lines stays joined by newlines.
        Return shown.ToString().TrimEnd()
    End Function

    Private Shared Function Search(word As String) As String
        Page.FindName("dicTextBox").Text = word
        Return Seen(Sub() Page.FindName("okButton").Press())
    End Function

    Private Shared Function Invoke(label As String) As String
        ' Single throws when the label is missing or listed more than once, so this also checks
        ' the command list.
        Dim command = SettingsPane.GetForCurrentView().Commands().Single(Function(c) c.Label = label)
        Return Seen(Sub() command.Invoked.Invoke(command))
    End Function

    <Fact>
    Sub LaunchingAgainKeepsThePageAndListsEachCommandOnce()
        Assert.IsType(Of MainPage)(Page)
        Application.Start(Function(p) New App())
        Assert.Same(Page, CType(Window.Current.Content, Frame).Content)
        Assert.Equal("settings: このアプリについて, プライバシーポリシー", Seen(AddressOf SettingsPane.Show))
    End Sub

    <Fact>
    Sub AboutOpensALightDismissPopupDockedRight()
        ' Left is the window width less the popup width, 1366 - 346 = 1020, and the height equals
        ' the window's 768.
        Assert.Equal("popup: AboutControl, left 1020, top 0, width 346, height 768, light dismiss True", Invoke("このアプリについて"))
    End Sub

    <Fact>
    Sub PrivacyPolicyLaunchesItsAddress()
        Assert.Equal("launch: http://privacy.example/privacypolicy.htm", Invoke("プライバシーポリシー"))
    End Sub

    <Fact>
    Sub SuspendCompletesTheDeferral()
        Assert.True(Application.Current.Suspend().SuspendingOperation.Deferral.Completed)
    End Sub

    <Fact>
    Sub SearchShowsEachHitWithItsMeaning()
        Assert.Equal("grid: 猫 | (n) cat; 猫舌 | (n) dislike of very hot food or drink", Search("猫"))
        ' With the service out of reach, the failure shows instead of ending the app.
        HttpClient.DefaultProxy = New WebProxy("http://127.0.0.1:8092")
        Try
            Assert.Equal("dialog: 検索に失敗しました。", Search("猫"))
        Finally
            HttpClient.DefaultProxy = New WebProxy("http://127.0.0.1:8091")
        End Try
    End Sub

    <Fact>
    Sub SearchWithNoHitShowsTheDialogAndKeepsTheGrid()
        ' Fills the grid first; the second search must then print only the dialog, with no new
        ' grid line.
        Search("日本")
        Assert.Equal("dialog: 該当する単語がありません。", Search("あいうえお"))
    End Sub

    ' A request for an empty word would list every entry.
    <Fact>
    Sub EmptySearchSendsNothingAndFocusesTheBox()
        Assert.Equal("focus: dicTextBox", Search(""))
    End Sub
End Class
