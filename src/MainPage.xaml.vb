' Sets up a camera page that previews a chosen video-capture device and saves photos as PNG files
' into a "myPictureAlbum" folder in the Pictures library. On navigation it registers a
' privacy-policy command with the Settings pane and fills a combo box with the names of the
' attached cameras. Choosing a camera raises SelectionChanged, which replaces the MediaCapture and
' starts its preview. The list and privacy pages open in an embedded frame, and any failure while
' loading or starting a camera shows a message dialog and disables the shutter.
Imports System
Imports Windows.Graphics.Imaging
Imports Windows.UI.ApplicationSettings
Imports Windows.Devices.Enumeration
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.Media.Capture
Imports Windows.Media.MediaProperties
Imports Windows.Storage
Imports Windows.Storage.Streams
Imports Windows.UI.Popups

Partial Public NotInheritable Class MainPage
    Inherits Page
    Dim myIndex As Integer
    Dim myPictureFiles As IReadOnlyList(Of IStorageFile)
    Dim myMediaCapture As MediaCapture
    Dim Index As Integer
    Dim saveBmp As BitmapImage
    Dim myLatitude As String
    Dim myLongitude As String
    Dim no As Integer = 0
    Dim myCamera As DeviceInformationCollection
    Dim mySetting As SettingsPane
    Dim saveImageFileName As String
    Dim flag As Boolean = False
    Dim cameraNo As Integer = -1
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ' このページがフレームに表示されるときに呼び出されます。
    Protected Overrides Sub OnNavigatedTo(ByVal e As Windows.UI.Xaml.Navigation.NavigationEventArgs)
        mySetting = SettingsPane.GetForCurrentView

        AddHandler mySetting.CommandsRequested, AddressOf mySetting_CommandsRequested


        Call DataShow()
        MyBase.OnNavigatedTo(e)
    End Sub
    Private Sub mySetting_CommandsRequested(sender As SettingsPane, e As SettingsPaneCommandsRequestedEventArgs)
        Dim policyCommand As New SettingsCommand("プライバシーポリシー", "プライバシーポリシー", AddressOf cmdJob)
        ' The command's Id is its label string. If this handler is attached more than once across
        ' navigations, this check keeps the pane from holding duplicate privacy entries.
        If e.Request.ApplicationCommands.Where(Function(x) x.Id = policyCommand.Id).Count = 0 Then
            e.Request.ApplicationCommands.Add(policyCommand)
        End If

    End Sub
    ''' <summary>
    ''' Undoes what ichiranButton_Click does: it hides the embedded frame and shows the camera
    ''' selector again.
    ''' </summary>
    Private Sub backButton_Click(sender As Object, e As RoutedEventArgs) Handles backButton.Click
        myFrame.Visibility = Windows.UI.Xaml.Visibility.Collapsed
        ComboBox1.Visibility = Windows.UI.Xaml.Visibility.Visible

    End Sub

    Private Sub ichiranButton_Click(sender As Object, e As RoutedEventArgs) Handles ichiranButton.Click
        ComboBox1.Visibility = Windows.UI.Xaml.Visibility.Collapsed
        myFrame.Visibility = Windows.UI.Xaml.Visibility.Visible


        ' The frame covers the page, so the selector is hidden first and stays hidden until the
        ' back button is pressed.
        myFrame.Navigate(GetType(DataIchiranShowPage))
    End Sub

    Private Async Sub DataShow()
        Try
            ' OpenIfExists creates the album folder on the first run and reuses it after that.
            ' cameraButton_Click opens the same folder by name, so saved shots and this check
            ' share one location.
            Dim myAlbum = Await KnownFolders.PicturesLibrary.CreateFolderAsync("myPictureAlbum", CreationCollisionOption.OpenIfExists)
            ' This local shadows the field of the same name. The file count is used only to enable
            ' or disable the list button.
            Dim myPictureFiles = Await myAlbum.GetFilesAsync
            If myPictureFiles.Count > 0 Then
                ichiranButton.IsEnabled = True
            Else
                ichiranButton.IsEnabled = False

            End If
            ComboBox1.Items.Clear()
            myCamera = Await DeviceInformation.FindAllAsync(DeviceClass.VideoCapture)
            ' Combo box positions follow the order of myCamera, and ComboBox1_SelectionChanged
            ' relies on this to map the selected index back to a device Id.
            For no As Integer = 0 To myCamera.Count - 1
                ComboBox1.Items.Add(myCamera(no).Name)
            Next

            ' Setting the index raises SelectionChanged, so the first camera's preview starts
            ' without any user action.
            ComboBox1.SelectedIndex = 0
        Catch
            Call ErrorShow()

        End Try
    End Sub
    ''' <summary>
    ''' This is shared by the load path and the camera-start path, so both kinds of failure show the
    ''' same no-camera message.
    ''' </summary>
    Private Async Sub ErrorShow()
        Dim dialog = New MessageDialog("カメラが装備されておりません。")
        Await dialog.ShowAsync()
        cameraButton.IsEnabled = False

    End Sub
    Private Async Sub ComboBox1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboBox1.SelectionChanged
        Try
            cameraNo = ComboBox1.SelectedIndex
            ' The previous capture is disposed before a new one is created, so switching cameras
            ' releases the device that was in use.
            If myMediaCapture IsNot Nothing Then myMediaCapture.Dispose()
            myMediaCapture = New MediaCapture
            Await myMediaCapture.InitializeAsync(New MediaCaptureInitializationSettings() With {.VideoDeviceId = myCamera(ComboBox1.SelectedIndex).Id})
            CaptureElement1.Source = myMediaCapture
            Await myMediaCapture.StartPreviewAsync
            ' The shutter is enabled only after the preview has started; a failed
            ' initialization is reported and disables it.
            cameraButton.IsEnabled = True
        Catch
            Call ErrorShow()

        End Try


    End Sub

    ''' <summary>
    ''' This needs myMediaCapture from a successful selection; the shutter is enabled only after
    ''' that has happened.
    ''' </summary>
    Private Async Sub cameraButton_Click(sender As Object, e As RoutedEventArgs) Handles cameraButton.Click
        MediaElement1.Play()
        Dim myAlbum = Await KnownFolders.PicturesLibrary.CreateFolderAsync("myPictureAlbum", CreationCollisionOption.OpenIfExists)
        ' GenerateUniqueName gives a second shot within the same second a name of its own,
        ' so that it saves too.
        Dim file = Await myAlbum.CreateFileAsync(DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") + ".png", CreationCollisionOption.GenerateUniqueName)
        saveImageFileName = DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") + ".png"
        Dim imageProperties As New ImageEncodingProperties
        ' These properties request a 1024×768 PNG encoding for the captured frame.
        imageProperties.Subtype = "png"
        imageProperties.Width = 1024
        imageProperties.Height = 768


        Await myMediaCapture.CapturePhotoToStorageFileAsync(imageProperties, file)

        ' The album now holds at least one file, so the list page has something to show.
        ichiranButton.IsEnabled = True

        Dim dialog = New MessageDialog("保存しました。")
        Await dialog.ShowAsync()
    End Sub
    ''' <summary>
    ''' Runs when the Settings pane entry is chosen. It reuses the embedded frame, which
    ''' backButton_Click later collapses.
    ''' </summary>
    Private Sub cmdJob(command As IUICommand)
        myFrame.Visibility = Windows.UI.Xaml.Visibility.Visible


        myFrame.Navigate(GetType(privacyPolicyPage))
    End Sub
End Class
