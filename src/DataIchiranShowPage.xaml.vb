' Shows the images kept in a myPictureAlbum folder under the Pictures library in a FlipView, and
' deletes the shown one on request. On navigation, DataShow reads the folder's files, keeps them
' in myPictureFiles and binds decoded bitmaps to FlipView1 in the same order. ImageDeleteGo relies
' on that shared order to map the selected index back to a file, then reloads through DataShow.
Imports Windows.UI.Popups
Imports Windows.Storage
Imports Windows.Storage.Streams
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.UI.Xaml.Navigation

''' <summary>
'''     ペインから集積したアルバムを取り出して表示するためのページです。
''' </summary>
Public NotInheritable Class DataIchiranShowPage : Inherits Page
    'プロパティ
    Private myPictureFiles As IReadOnlyList(Of IStorageFile)
    ''' <summary>
    '''     システムから表示ページに移動した時に発生します。  
    '''     データ集積フォルダをマイピクチャーから読み出して表示します。  
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnNavigatedTo(e As NavigationEventArgs)
        ' DataShow is an Async Sub and is not awaited, so navigation finishes before the images
        ' appear.
        DataShow()
    End Sub


    ''' <summary>
    '''     集積フォルダの画像を読み込んで表示します。  
    ''' </summary>
    Private Async Sub DataShow()

        ' Any exception while loading is discarded, and FlipView1 keeps whatever items it had.
        Try
            ' myPictureAlbumフォルダを探し、無ければ作成する
            Dim folder = KnownFolders.PicturesLibrary
            ' On the first run this creates an empty folder, which leads to the no-data branch
            ' below.
            Dim myFolder = Await folder.CreateFolderAsync("myPictureAlbum", CreationCollisionOption.OpenIfExists)
            ' フォルダの中にあるファイル情報の一覧を取得する
            Dim files = Await myFolder.GetFilesAsync()
            ' FlipViewで使うためにFilesをプロパティに設定
            myPictureFiles = files
            Dim imageList As New List(Of ImageInfo)()
            If myPictureFiles.Count = 0 Then
                Dim messageDialog As New MessageDialog("表示するデータはありません。戻ってください。")
                Await messageDialog.ShowAsync()
                ' FlipViewのItemsSource設定
                FlipView1.ItemsSource = Nothing
            Else
                imageList.Clear()
                ' Each bitmap is added in file order, so FlipView index n always matches
                ' myPictureFiles(n).
                For Each item In myPictureFiles
                    ' ファイルから画像を読み込んだImageのSetSource
                    Dim imageBitmap As New BitmapImage()
                    Using fileStream = Await item.OpenReadAsync
                        imageBitmap.SetSource(fileStream)
                    End Using
                    imageList.Add(New ImageInfo() With {
                        .画像名 = imageBitmap
                        })
                Next
                ' FlipViewのItemsSource設定
                FlipView1.ItemsSource = imageList
            End If
        Catch
        End Try

    End Sub
    ''' <summary>
    '''     表示中の画像を削除します。  
    ''' </summary>
    Private Async Sub ImageDeleteGo()
        ' This exits when nothing has been loaded yet or no image is selected.
        If myPictureFiles Is Nothing OrElse FlipView1.SelectedIndex < 0 Then Exit Sub
        ' 削除処理
        Await myPictureFiles(FlipView1.SelectedIndex).DeleteAsync()
        ' 削除しましたイベント
        Dim messageDialog As New MessageDialog("削除しました。")
        ' The reload replaces myPictureFiles, so the indices line up with the FlipView again after
        ' the deletion.
        Await messageDialog.ShowAsync()
        ' データを再度読み込んで表示更新する。
        DataShow()
    End Sub
End Class
