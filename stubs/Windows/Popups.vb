' Stand-in for Windows.UI.Popups and Windows.UI.ApplicationSettings: a message dialog prints its text as
' one line, and the settings pane prints the labels of the app's commands.
Namespace Windows.UI.Popups

    Public Interface IUICommand
    End Interface

    Public Class MessageDialog
        Private ReadOnly content As String

        Public Sub New(content As String)
            Me.content = content
        End Sub

        Public Function ShowAsync() As Task(Of IUICommand)
            ' Windows shows a dialog and waits for the user; this stub prints the text and
            ' completes at once with Nothing.
            Console.WriteLine(content)
            Return Task.FromResult(Of IUICommand)(Nothing)
        End Function
    End Class
End Namespace

Namespace Windows.UI.ApplicationSettings

    Public Class SettingsCommand
        Implements IUICommand
        Public ReadOnly Property Id As String
        Public ReadOnly Property Label As String
        Friend ReadOnly Handler As Action(Of IUICommand)

        Public Sub New(settingsCommandId As String, label As String, handler As Action(Of IUICommand))
            Id = settingsCommandId
            Me.Label = label
            Me.Handler = handler
        End Sub
    End Class

    Public Class SettingsPaneCommandsRequest
        Public ReadOnly Property ApplicationCommands As New List(Of SettingsCommand)
    End Class

    Public Class SettingsPaneCommandsRequestedEventArgs
        Public ReadOnly Property Request As New SettingsPaneCommandsRequest
    End Class

    Public Class SettingsPane
        Public Event CommandsRequested(sender As SettingsPane, e As SettingsPaneCommandsRequestedEventArgs)

        Public Shared Function GetForCurrentView() As SettingsPane
            Return Window.Current.Pane
        End Function

        Public Shared Sub Show()
            ' Windows shows the pane to the user; here it only prints the labels and runs none.
            GetForCurrentView().Open(Nothing)
        End Sub

        ' Asks the app for its commands, prints their labels, and runs the one labelled choice, if given.
        Friend Sub Open(choice As String)
            Dim e As New SettingsPaneCommandsRequestedEventArgs
            RaiseEvent CommandsRequested(Me, e)
            For Each listed In e.Request.ApplicationCommands
                Console.WriteLine(listed.Label)
            Next
            Dim chosen = e.Request.ApplicationCommands.FirstOrDefault(Function(c) c.Label = choice)
            If chosen IsNot Nothing Then chosen.Handler(chosen)
        End Sub
    End Class
End Namespace
