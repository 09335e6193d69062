' One grid item: a decoded image and its extension-less file name.
Imports Windows.UI.Xaml.Media.Imaging

Public Class DeleteInfo

    Public Property 削除画像名 As BitmapImage
    Public Property ファイル名 As String

End Class
