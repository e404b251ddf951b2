' Plain stand-in of the Windows Runtime host: only the types and members that the app and the example
' call. It draws nothing; each change a person would see is one line on standard output.
Imports System.Threading
Imports Windows.ApplicationModel
Imports Windows.ApplicationModel.Activation
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Navigation

Namespace Windows.Foundation
    Public Structure Rect
        Public Width, Height As Double
    End Structure
End Namespace

Namespace Windows.ApplicationModel
    Public Class SuspendingEventArgs
        Public ReadOnly Property SuspendingOperation As New SuspendingOperation
    End Class

    Public Class SuspendingOperation
        Public Property Deferral As SuspendingDeferral

        Public Function GetDeferral() As SuspendingDeferral
            Deferral = New SuspendingDeferral
            Return Deferral
        End Function
    End Class

    Public Class SuspendingDeferral
        Public Property Completed As Boolean

        Public Sub Complete()
            Completed = True
        End Sub
    End Class
End Namespace

Namespace Windows.ApplicationModel.Activation
    ''' <summary>
    ''' Only two of the platform's execution states; Terminated is 1 here, while in Windows it is 3
    ''' and NotRunning, Running and Suspended come before it.
    ''' </summary>
    Public Enum ApplicationExecutionState
        NotRunning
        Terminated
    End Enum

    Public Class LaunchActivatedEventArgs
        Public Property Arguments As String = ""
        Public Property PreviousExecutionState As ApplicationExecutionState
    End Class
End Namespace

Namespace Windows.UI.Xaml
    Public Enum FocusState
        Pointer
    End Enum

    Public Class RoutedEventArgs
    End Class

    Public Class DependencyProperty
    End Class

    Public Class Application
        Public Shared Property Current As Application
        Public Event Suspending As EventHandler(Of SuspendingEventArgs)

        ' Creates the app once, as Windows does for its process; every call launches it.
        Public Shared Sub Start(callback As Func(Of Object, Application))
            If Current Is Nothing Then Current = callback(Nothing)
            Current.OnLaunched(New LaunchActivatedEventArgs)
        End Sub

        Protected Friend Overridable Sub OnLaunched(args As LaunchActivatedEventArgs)
        End Sub

        ' The host suspends the app; it is suspended once a deferral it took is completed.
        Public Function Suspend() As SuspendingEventArgs
            Dim e As New SuspendingEventArgs
            RaiseEvent Suspending(Me, e)
            If If(e.SuspendingOperation.Deferral?.Completed, True) Then Console.WriteLine("suspended")
            Return e
        End Function

        ' Creates each element of the .xaml beside the program that has an x:Name, in the component's names.
        Public Shared Sub LoadComponent(component As Object, uri As Uri)
            Dim x As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
            For Each el In XElement.Load(AppContext.BaseDirectory & uri.AbsolutePath).Descendants()
                Dim name = el.Attribute(x + "Name")?.Value
                If name Is Nothing Then Continue For
                Dim element As FrameworkElement = Activator.CreateInstance(Type.GetType("Windows.UI.Xaml.Controls." & el.Name.LocalName, True))
                element.Name = name
                CType(component, FrameworkElement).Names.Add(name, element)
            Next
        End Sub
    End Class

    Public Class Window
        Public Shared ReadOnly Property Current As New Window
        Public Property Content As UIElement
        ''' <summary>
        ''' Fixed at 1366 by 768, whatever the display; in Windows, Bounds gives the window's actual
        ''' size.
        ''' </summary>
        Public ReadOnly Property Bounds As New Foundation.Rect With {.Width = 1366, .Height = 768}

        ''' <summary>
        ''' Does nothing here, while in Windows Activate shows the window and brings it to the
        ''' foreground.
        ''' </summary>
        Public Sub Activate()
        End Sub
    End Class

    Public Class UIElement
        Friend ReadOnly Values As New Dictionary(Of DependencyProperty, Object)

        Public Sub SetValue(dp As DependencyProperty, value As Object)
            Values(dp) = value
        End Sub
    End Class

    Public Class FrameworkElement
        Inherits UIElement
        Friend ReadOnly Names As New Dictionary(Of String, Object)
        Public Property Name As String
        Public Width, Height As Double

        ''' <summary>
        ''' An unknown name throws KeyNotFoundException from the dictionary here, whereas the
        ''' platform's FindName returns null.
        ''' </summary>
        Public Function FindName(name As String) As Object
            Return Names(name)
        End Function
    End Class
End Namespace

Namespace Windows.UI.Xaml.Navigation
    Public Class NavigationEventArgs
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls
    Public Class Canvas
        Public Shared ReadOnly LeftProperty As New DependencyProperty, TopProperty As New DependencyProperty
    End Class

    Public Class UserControl
        Inherits FrameworkElement
    End Class

    Public Class Page
        Inherits UserControl

        Protected Friend Overridable Sub OnNavigatedTo(e As NavigationEventArgs)
        End Sub
    End Class

    Public Class Frame
        Inherits FrameworkElement
        Public Property Content As Object

        Public Function Navigate(sourcePageType As Type, parameter As Object) As Boolean
            Dim page As Page = Activator.CreateInstance(sourcePageType)
            Content = page
            Console.WriteLine("page: " & sourcePageType.Name)
            page.OnNavigatedTo(New NavigationEventArgs)
            Return True
        End Function
    End Class

    Public Class TextBox
        Inherits FrameworkElement
        Public Property Text As String = ""

        ''' <summary>
        ''' Always returns True and moves no focus; in Windows, Focus returns false when the control
        ''' cannot take focus.
        ''' </summary>
        Public Function Focus(value As FocusState) As Boolean
            Console.WriteLine("focus: " & Name)
            Return True
        End Function
    End Class

    Public Class Button
        Inherits FrameworkElement
        Public Event Click(sender As Object, e As RoutedEventArgs)

        ' A user's press; returns once the async handlers that it started have finished.
        Public Sub Press()
            Dim old = SynchronizationContext.Current, pending As New Pending
            SynchronizationContext.SetSynchronizationContext(pending)
            RaiseEvent Click(Me, New RoutedEventArgs)
            SynchronizationContext.SetSynchronizationContext(old)
            pending.OperationCompleted()
            pending.Done.Wait()
        End Sub

        Private Class Pending
            Inherits SynchronizationContext
            Friend ReadOnly Done As New CountdownEvent(1)

            Public Overrides Sub OperationStarted()
                Done.AddCount()
            End Sub

            Public Overrides Sub OperationCompleted()
                Done.Signal()
            End Sub
        End Class
    End Class

    Public Class GridView
        Inherits FrameworkElement

        Public WriteOnly Property ItemsSource As IEnumerable
            Set(value As IEnumerable)
                Console.WriteLine("grid: " & String.Join("; ", From item In value Select String.Join(" | ", From p In item.GetType().GetProperties() Select p.GetValue(item))))
            End Set
        End Property
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls.Primitives
    Public Class Popup
        Inherits FrameworkElement
        Public Property IsLightDismissEnabled As Boolean
        Public Property Child As UIElement

        Public WriteOnly Property IsOpen As Boolean
            Set(value As Boolean)
                If value Then Console.WriteLine($"popup: {Child.GetType().Name}, left {Values(Canvas.LeftProperty)}, top {Values(Canvas.TopProperty)}, width {Width}, height {Height}, light dismiss {IsLightDismissEnabled}")
            End Set
        End Property
    End Class
End Namespace

Namespace Windows.UI.Popups
    Public Interface IUICommand
    End Interface

    Public Delegate Sub UICommandInvokedHandler(command As IUICommand)

    Public Class MessageDialog
        Private ReadOnly Content As String

        Public Sub New(content As String)
            Me.Content = content
        End Sub

        ''' <summary>
        ''' Completes at once with no result; the platform's ShowAsync returns an operation that
        ''' completes with the chosen IUICommand once the user closes the dialog.
        ''' </summary>
        Public Function ShowAsync() As Task
            Console.WriteLine("dialog: " & Content)
            Return Task.CompletedTask
        End Function
    End Class
End Namespace

Namespace Windows.UI.ApplicationSettings
    Public Class SettingsCommand
        Implements Popups.IUICommand
        Public ReadOnly Property Id As Object
        Public ReadOnly Property Label As String
        Public ReadOnly Property Invoked As Popups.UICommandInvokedHandler

        Public Sub New(settingsCommandId As Object, label As String, handler As Popups.UICommandInvokedHandler)
            Id = settingsCommandId
            Me.Label = label
            Invoked = handler
        End Sub
    End Class

    Public Class SettingsPaneCommandsRequest
        Public ReadOnly Property ApplicationCommands As IList(Of SettingsCommand) = New List(Of SettingsCommand)
    End Class

    Public Class SettingsPaneCommandsRequestedEventArgs
        Public ReadOnly Property Request As New SettingsPaneCommandsRequest
    End Class

    Public Class SettingsPane
        Private Shared ReadOnly Current As New SettingsPane
        Public Event CommandsRequested(sender As SettingsPane, args As SettingsPaneCommandsRequestedEventArgs)

        Public Shared Function GetForCurrentView() As SettingsPane
            Return Current
        End Function

        ' Asks the app for its commands, as Windows does each time the pane opens.
        Public Function Commands() As IList(Of SettingsCommand)
            Dim args As New SettingsPaneCommandsRequestedEventArgs
            RaiseEvent CommandsRequested(Me, args)
            Return args.Request.ApplicationCommands
        End Function

        Public Shared Sub Show()
            Console.WriteLine("settings: " & String.Join(", ", From c In Current.Commands() Select c.Label))
        End Sub
    End Class
End Namespace

Namespace Windows.System
    Public Class Launcher
        ''' <summary>
        ''' Always reports success without opening anything; in Windows the result is false when the
        ''' launch fails.
        ''' </summary>
        Public Shared Function LaunchUriAsync(uri As Uri) As Task(Of Boolean)
            Console.WriteLine("launch: " & uri.ToString())
            Return Task.FromResult(True)
        End Function
    End Class
End Namespace
