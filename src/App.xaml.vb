' Starts the app by putting a Frame in the window and navigating it to MainPage, and adds two
' commands to the Settings pane. OnLaunched calls SettingsLoad on every launch. SettingsLoad
' subscribes onCommandsRequested to the current view's settings pane, and that handler adds the
' About and privacy commands. Both commands share one invoked handler, onSettingsCommand, which
' switches on the command Id. The About command opens a light-dismiss popup on the right edge
' holding an AboutControl, and the privacy command opens a web page in the default browser.
Imports Windows.UI
Imports Windows.UI.ApplicationSettings
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

''' <summary>
''' アプリケーション固有の動作を補完します。
''' </summary>
Public NotInheritable Partial Class App
    Inherits Application

    ''' <summary>
    ''' These ids are also the keys matched in onSettingsCommand; the privacy command uses the same
    ''' string for id and label, so editing its text changes its id.
    ''' </summary>
    Private Const SID_About As String = "About"
    Private Const SLB_About As String = "このアプリについて"
    Private Const PRIVACY_POLICY As String = "プライバシーポリシー"

    Public Sub New()
        InitializeComponent()
    End Sub
    Protected Overrides Sub OnLaunched(args As Windows.ApplicationModel.Activation.LaunchActivatedEventArgs)
        Dim rootFrame = CType(Window.Current.Content, Frame)
        ' Runs on every OnLaunched call, and each call adds another CommandsRequested handler to
        ' the same pane; the Count = 0 check in onCommandsRequested keeps the commands from being
        ' added twice.
        Me.SettingsLoad()
        ' ウィンドウに既にコンテンツが表示されている場合は、アプリケーションの初期化を繰り返さず、
        ' ウィンドウがアクティブであることだけを確認してください
        If rootFrame Is Nothing Then
            ' メイン フレームを作成します。これはページへの移動を行うフレームとして機能します。
            rootFrame = New Frame()

            If args.PreviousExecutionState = Windows.ApplicationModel.Activation.ApplicationExecutionState.Terminated Then
            End If
            ' フレームをウィンドウに配置して、ウィンドウをアクティブにします
            Window.Current.Content = rootFrame
        End If
        If rootFrame.Content Is Nothing Then
            ' Navigate returns False when the page cannot be created; args.Arguments is passed as
            ' the navigation parameter, which MainPage's empty OnNavigatedTo does not read.
            If (Not rootFrame.Navigate(GetType(MainPage), args.Arguments)) Then
                Throw New Exception("Failed to create initial page")
            End If
        End If
        Window.Current.Activate()

    End Sub
    Private Sub OnSuspending(ByVal sender As Object, ByVal e As Windows.ApplicationModel.SuspendingEventArgs) Handles Me.Suspending
        ' The deferral is completed at once, so nothing is saved before suspension.
        Dim deferral = e.SuspendingOperation.GetDeferral()
        deferral.Complete()
    End Sub
    ' アプリケーションの[設定]は、
    '  //ランタイムがこの関数で設定を取得させ、
    '  // [設定]ペインが表示されようとするときです。
    Public Sub SettingsLoad()
        Dim pane As SettingsPane = SettingsPane.GetForCurrentView()

        AddHandler pane.CommandsRequested, AddressOf Me.onCommandsRequested

    End Sub
    Private Sub onCommandsRequested(ByVal mySettingsPane As SettingsPane, ByVal args As SettingsPaneCommandsRequestedEventArgs)
        ' Adds the commands only when the list is still empty, so repeated handlers produce a
        ' single pair of commands.
        If args.Request.ApplicationCommands.Count = 0 Then
            Dim scmd As Windows.UI.Popups.UICommandInvokedHandler = New Windows.UI.Popups.UICommandInvokedHandler(AddressOf Me.onSettingsCommand)
            Dim command1 As SettingsCommand = New SettingsCommand(SID_About, SLB_About, scmd)
            args.Request.ApplicationCommands.Add(command1)

            Dim command2 As SettingsCommand = New SettingsCommand(PRIVACY_POLICY, PRIVACY_POLICY, scmd)
            args.Request.ApplicationCommands.Add(command2)

        End If
    End Sub
    Private Sub onSettingsCommand(ByVal command As Windows.UI.Popups.IUICommand)
        Dim settingsCommand As SettingsCommand = CType(command, SettingsCommand)
        ' An id matching neither case does nothing.
        Select Case (settingsCommand.Id.ToString())
            Case SID_About
                ' このアプリについて
                ShowAbout()
            Case PRIVACY_POLICY
                PrivacyPolicyShow()
        End Select
    End Sub
    Private Sub ShowAbout()
        ' One width sets the popup, the control and the left offset; in a window 1366 wide, Left =
        ' 1366 - 346 = 1020, so the panel sits flush against the right edge.
        Dim aboutWidth As Double = 346
        Dim settingsPopup As Windows.UI.Xaml.Controls.Primitives.Popup = New Windows.UI.Xaml.Controls.Primitives.Popup()
        ' The popup closes itself when the user taps outside it.
        settingsPopup.IsLightDismissEnabled = True
        settingsPopup.Width = aboutWidth
        settingsPopup.Height = Window.Current.Bounds.Height

        Dim settings As AboutControl = New AboutControl
        settings.Width = aboutWidth
        settings.Height = Window.Current.Bounds.Height

        settingsPopup.Child = settings

        settingsPopup.SetValue(Canvas.LeftProperty, Window.Current.Bounds.Width - aboutWidth)
        settingsPopup.SetValue(Canvas.TopProperty, 0)
        settingsPopup.IsOpen = True


    End Sub
    Private Async Sub PrivacyPolicyShow()
        ' The Await waits only for the launch request, and its Boolean result is not checked.
        Await Windows.System.Launcher.LaunchUriAsync(New Uri("http://privacy.example/privacypolicy.htm"))
    End Sub

End Class
