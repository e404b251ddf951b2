Imports Windows.UI.Xaml.Controls

''' <summary>
''' 設定ペインの「このアプリについて」に表示するパネル。
''' </summary>
Public NotInheritable Class AboutControl
    Inherits UserControl

End Class
