' Lists the images in the myPictureAlbum folder of the Pictures library in GridView1 and deletes
' the selected one. Navigating here runs DataShow, which fills myPictureFiles and the grid in the
' same order. DeleteGo relies on that order to map the selected index back to a file, then calls
' DataShow again to refresh.
Imports Windows.Foundation.Collections
Imports Windows.Storage.Pickers
Imports Windows.UI.Xaml.Controls

Imports Windows.UI.Xaml.Navigation

Imports Windows.Storage , System, System.IO
Imports Windows.UI.Popups
Imports Windows.UI.Xaml.Media.Imaging

Public NotInheritable Class DeletePage
    Inherits Page

    ''' <summary>
    ''' Files of the album in grid order; DataShow replaces this list each time it runs.
    ''' </summary>
    Dim myPictureFiles As IReadOnlyList(Of IStorageFile)

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Protected Overrides Sub OnNavigatedTo(ByVal e As NavigationEventArgs)
        DataShow()

    End Sub

    Private Async Sub DataShow()
        ' アップロード先のアルバムをpicturesライブラリに作成する
        Dim uploadFolder As StorageFolder = Windows.Storage.KnownFolders.PicturesLibrary
        ' OpenIfExists creates the folder on first use and reuses it afterwards, so repeat visits
        ' don't fail.
        uploadFolder = Await uploadFolder.CreateFolderAsync("myPictureAlbum", CreationCollisionOption.OpenIfExists)


        ' ファイル一覧を取得する
        myPictureFiles = Await uploadFolder.GetFilesAsync()
        If myPictureFiles.Count = 0 Then
            Dim m As New MessageDialog("データがありません。戻ってください。")
            Await m.ShowAsync()
            GridView1.ItemsSource = Nothing
            Exit Sub
        End If
        '削除用の画像をGridView1に表示する

        Dim data As New List(Of DeleteInfo)

        For Each myPictureFile As IStorageFile In myPictureFiles
            Dim myPhoto As New BitmapImage
            Dim fileStream As Streams.IRandomAccessStreamWithContentType = Await myPictureFile.OpenReadAsync()
            myPhoto.SetSource(fileStream) ' ファイルのストリームをビットマップに入力する.
            fileStream.Dispose()
            data.Add(New DeleteInfo() With {.削除画像名 = myPhoto, .ファイル名 = Path.GetFileNameWithoutExtension(myPictureFile.Path)})
        Next
        GridView1.ItemsSource = data

    End Sub

    Private Async Sub DeleteGo()
        If GridView1.SelectedIndex = -1 Then
            Dim m As New MessageDialog("削除する画像を選択してください。")
            Await m.ShowAsync()
            Exit Sub
        End If

        ' The index matches a file because DataShow built the grid items one per file, in
        ' myPictureFiles order.
        Await myPictureFiles(GridView1.SelectedIndex).DeleteAsync()

        Dim md As New MessageDialog("削除しました。")
        Await md.ShowAsync()

        DataShow()

    End Sub
End Class
