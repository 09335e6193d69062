' A user control shown inside a Popup, whose back handler closes that popup and brings the system
' settings pane back up.
Imports Windows.Foundation
Imports Windows.Foundation.Collections
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.UI.Xaml.Data
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Media.Animation
Imports Windows.UI.ApplicationSettings


Partial Public NotInheritable Class AboutControl
    Inherits UserControl

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Public Sub InitializeContent()
        Me.InitializeComponent()
    End Sub

    Private Sub GoBack(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs)

        ' Parent must be a Popup or this cast throws; the popup is closed first, then
        ' SettingsPane.Show returns the user to the settings pane.
        Dim p As Windows.UI.Xaml.Controls.Primitives.Popup = CType(Me.Parent, Windows.UI.Xaml.Controls.Primitives.Popup)
        p.IsOpen = False
        SettingsPane.Show()


    End Sub

    Private Sub HyperlinkButton_Click_1(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs)

    End Sub
End Class
