''' <summary>
'''     アプリを起動し、ウィンドウのフレームに MainPage を表示します。
''' </summary>
Public NotInheritable Class App
    Inherits Windows.UI.Xaml.Application

    Protected Overrides Sub OnLaunched(e As Windows.ApplicationModel.Activation.LaunchActivatedEventArgs)
        Dim rootFrame As New Windows.UI.Xaml.Controls.Frame()
        Windows.UI.Xaml.Window.Current.Content = rootFrame
        ' Navigate creates MainPage and calls its OnNavigatedTo; Activate then shows the window,
        ' which Windows needs after each launch.
        rootFrame.Navigate(GetType(MainPage))
        Windows.UI.Xaml.Window.Current.Activate()
    End Sub
End Class
