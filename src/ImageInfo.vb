''' <summary>
''' One FlipView1 item; the property name must match the DataIchiranShowPage binding path.
''' </summary>
Public Class ImageInfo

    Public Property 画像名 As Windows.UI.Xaml.Media.Imaging.BitmapImage

End Class
