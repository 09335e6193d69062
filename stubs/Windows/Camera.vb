' Stand-in for the cameras (Windows.Devices.Enumeration, Windows.Media.Capture): each image file in the
' folder that CAMERA_DIR names is one camera, and a photo it takes is a copy of that file.
Namespace Windows.Devices.Enumeration

    Public Enum DeviceClass
        VideoCapture
    End Enum

    Public Class DeviceInformationCollection
        Inherits List(Of DeviceInformation)
    End Class

    Public Class DeviceInformation
        Public Property Name As String
        Public Property Id As String

        Public Shared Function FindAllAsync(kind As DeviceClass) As Task(Of DeviceInformationCollection)
            Dim cameras As New DeviceInformationCollection
            Dim folder = Environment.GetEnvironmentVariable("CAMERA_DIR")
            If folder Is Nothing Then Return Task.FromResult(cameras)
            For Each file In Directory.GetFiles(folder).Order(StringComparer.Ordinal)
                If {".png", ".jpg", ".jpeg", ".bmp"}.Contains(Path.GetExtension(file).ToLowerInvariant()) Then
                    cameras.Add(New DeviceInformation With {.Name = Path.GetFileNameWithoutExtension(file), .Id = file})
                End If
            Next
            Return Task.FromResult(cameras)
        End Function
    End Class
End Namespace

Namespace Windows.Media.Capture

    Public Class MediaCaptureInitializationSettings
        Public Property VideoDeviceId As String
    End Class

    Public Class MediaCapture
        Implements IDisposable
        Private camera As String

        ' Fails for a camera whose file can't be opened, as one unplugged since it was listed.
        Public Function InitializeAsync(settings As MediaCaptureInitializationSettings) As Task
            File.OpenRead(settings.VideoDeviceId).Dispose()
            camera = settings.VideoDeviceId
            Return Task.CompletedTask
        End Function

        Public Function StartPreviewAsync() As Task
            Return Task.CompletedTask
        End Function

        ' The photo is the camera's image as it is; the encoding properties are not applied.
        Public Function CapturePhotoToStorageFileAsync(type As ImageEncodingProperties, file As IStorageFile) As Task
            System.IO.File.Copy(camera, file.Path, True)
            Return Task.CompletedTask
        End Function

        ' Lets go of the camera; a photo after this fails.
        Public Sub Dispose() Implements IDisposable.Dispose
            camera = Nothing
        End Sub
    End Class
End Namespace

Namespace Windows.Media.MediaProperties
    Public Class ImageEncodingProperties
        Public Property Subtype As String
        Public Property Width As UInteger
        Public Property Height As UInteger
    End Class
End Namespace
