' Runs myPhoto through its own entry point with typed commands on standard input, HOME in a new folder.
' One class, as the tests share the console.
Public Class AppTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own empty HOME folder.
    ''' </summary>
    Private ReadOnly home As String = Directory.CreateTempSubdirectory().FullName
    ''' <summary>
    ''' Assumes that the Pictures folder the Storage stub asks .NET for resolves to HOME/Pictures.
    ''' </summary>
    Private ReadOnly album As String = Path.Combine(home, "Pictures", "myPictureAlbum")
    Private ReadOnly cameras As String = Path.Combine(home, "cameras")

    Public Sub New()
        Environment.SetEnvironmentVariable("HOME", home)
        ' Cleared so that a test without UseTwoCameras finds no camera, since the variable is
        ' process-wide and an earlier test may have set it.
        Environment.SetEnvironmentVariable("CAMERA_DIR", Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(home, True)
    End Sub

    Private Function Run(ParamArray commands As String()) As String()
        Dim output As New StringWriter
        ' After the last command ReadLine gives Nothing, which ends the host's loop so Main
        ' returns.
        Console.SetIn(New StringReader(String.Join(vbLf, commands)))
        Console.SetOut(output)
        myPhoto.App.Main()
        ' Trimming drops the two spaces per depth that the host indents with, and any carriage
        ' return.
        Return output.ToString().Split(vbLf).Select(Function(line) line.Trim()).ToArray()
    End Function

    ' a.png of 3 bytes and b.png of 5, so that each shows by its size.
    Private Sub WriteTwoImages(folder As String)
        Directory.CreateDirectory(folder)
        File.WriteAllBytes(Path.Combine(folder, "a.png"), New Byte(2) {})
        File.WriteAllBytes(Path.Combine(folder, "b.png"), New Byte(4) {})
    End Sub

    Private Sub UseTwoCameras()
        WriteTwoImages(cameras)
        Environment.SetEnvironmentVariable("CAMERA_DIR", cameras)
    End Sub

    <Fact>
    Public Sub StartListsTheCamerasAndSelectsTheFirst()
        UseTwoCameras()
        Dim lines = Run("show")
        ' Ordinal order lists a before b and the names lose their extension, hence the expected [a
        ' | b].
        Assert.Contains("ComboBox ComboBox1 [a | b] selected 0", lines)
        Assert.Contains("Button cameraButton", lines)
    End Sub

    <Fact>
    Public Sub StartWithoutCameraDisablesTheShutter()
        Dim lines = Run("show")
        Assert.Contains("カメラが装備されておりません。", lines)
        Assert.Contains("Button cameraButton (disabled)", lines)
    End Sub

    <Fact>
    Public Sub PhotoFromTheSecondCameraIsSavedInTheAlbum()
        UseTwoCameras()
        ' Index 1 picks camera b, so the saved photo must equal b.png, which the capture stub
        ' copies.
        Dim lines = Run("show", "select ComboBox1 1", "click cameraButton", "show")
        Dim photo = Assert.Single(Directory.GetFiles(album))
        Assert.Matches("^\d{4}年\d\d月\d\d日\d\d時\d\d分\d\d秒\.png$", Path.GetFileName(photo))
        Assert.Equal(File.ReadAllBytes(Path.Combine(cameras, "b.png")), File.ReadAllBytes(photo))
        Assert.Contains("保存しました。", lines)
        ' The last listing must show the list button without (disabled), as a saved photo enables
        ' it.
        Assert.Equal("Button ichiranButton", lines.Last(Function(line) line.StartsWith("Button ichiranButton")))
    End Sub

    <Fact>
    Public Sub TwoShotsInOneSecondAreBothSaved()
        UseTwoCameras()
        ' Both clicks usually fall in one second and so want the same name; both files must still
        ' be kept.
        Dim lines = Run("click cameraButton", "click cameraButton")
        Assert.Equal(2, lines.Count(Function(line) line = "保存しました。"))
        Assert.Equal(2, Directory.GetFiles(album).Length)
    End Sub

    <Fact>
    Public Sub SwitchingToACameraThatFailsReportsItAndDisablesTheShutter()
        UseTwoCameras()
        ' The dangling link is listed as camera c at index 2, but opening it fails in
        ' InitializeAsync, as an unplugged camera would.
        File.CreateSymbolicLink(Path.Combine(cameras, "c.png"), Path.Combine(cameras, "unplugged"))
        Dim lines = Run("select ComboBox1 2", "show")
        Assert.Contains("カメラが装備されておりません。", lines)
        Assert.Contains("Button cameraButton (disabled)", lines)
    End Sub

    <Fact>
    Public Sub StartWithPhotosInTheAlbumEnablesTheList()
        WriteTwoImages(album)
        Assert.Contains("Button ichiranButton", Run("show"))
    End Sub

    <Fact>
    Public Sub DeletingTheShownPhotoKeepsTheOthers()
        WriteTwoImages(album)
        ' Clicks find the delete button by its Content; deleting with index 1 selected must remove
        ' b.png and leave a.png.
        Dim lines = Run("click ichiranButton", "show", "select FlipView1 1", "click 削除", "show")
        Assert.Contains("FlipView FlipView1 [画像名=3 bytes | 画像名=5 bytes] selected 0", lines)
        ' Collapsed elements are left out of show, so the camera controls must be hidden while the
        ' album is shown.
        Assert.DoesNotContain(lines, Function(line) line.StartsWith("ComboBox"))
        Assert.Contains("削除しました。", lines)
        Assert.Contains("FlipView FlipView1 [画像名=3 bytes] selected 0", lines)
        Assert.Equal("a.png", Path.GetFileName(Assert.Single(Directory.GetFiles(album))))
    End Sub

    <Fact>
    Public Sub DeletingTheLastPhotoEmptiesTheView()
        WriteTwoImages(album)
        Dim lines = Run("click ichiranButton", "click 削除", "click 削除", "show")
        Assert.Contains("表示するデータはありません。戻ってください。", lines)
        ' With no items the FlipView stays at -1 after ItemsSource resets it.
        Assert.Contains("FlipView FlipView1 [] selected -1", lines)
        Assert.Empty(Directory.GetFiles(album))
    End Sub

    <Fact>
    Public Sub BackHidesTheAlbumAndShowsTheCameras()
        WriteTwoImages(album)
        Dim lines = Run("click ichiranButton", "click backButton", "show")
        Assert.DoesNotContain("Frame myFrame", lines)
        Assert.Contains("ComboBox ComboBox1 [] selected -1", lines)
    End Sub

    <Fact>
    Public Sub SettingsPaneShowsThePrivacyPolicy()
        Dim policy = XElement.Load(Path.Combine(AppContext.BaseDirectory, "PrivacyPolicy.xml"))
        Dim lines = Run("settings", "settings", "settings プライバシーポリシー", "show")
        ' Each of the three opens prints the label once, so three means one command per request;
        ' only the third runs it.
        Assert.Equal(3, lines.Count(Function(line) line = "プライバシーポリシー"))
        Assert.Contains("TextBlock titleTextBlock " & policy.Element("Title").Value, lines)
        Assert.Contains("TextBlock privacyPolicyTextBlock " & policy.Element("Contents").Value, lines)
    End Sub
End Class
