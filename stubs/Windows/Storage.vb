' Stand-in for Windows.Storage: does the real work on the files of this machine's Pictures folder.
Namespace Windows.Storage

    Public Enum CreationCollisionOption
        OpenIfExists
        GenerateUniqueName
    End Enum

    Public Class KnownFolders
        Public Shared ReadOnly Property PicturesLibrary As StorageFolder
            Get
                Return New StorageFolder(Environment.GetFolderPath(Environment.SpecialFolder.MyPictures, Environment.SpecialFolderOption.Create))
            End Get
        End Property
    End Class

    Public Class StorageFolder
        Private ReadOnly folderPath As String

        Friend Sub New(folderPath As String)
            Me.folderPath = folderPath
        End Sub

        ' OpenIfExists is the one option that the app uses.
        Public Function CreateFolderAsync(desiredName As String, options As CreationCollisionOption) As Task(Of StorageFolder)
            ' options is ignored and an existing folder is always opened, whereas Windows replaces
            ' or renames it for the other options.
            Return Task.FromResult(New StorageFolder(Directory.CreateDirectory(Path.Combine(folderPath, desiredName)).FullName))
        End Function

        ' With GenerateUniqueName, " (2)", " (3)" and so on go before the extension of a name that exists;
        ' with another option, it fails when the name exists, as Windows does.
        Public Function CreateFileAsync(desiredName As String, options As CreationCollisionOption) As Task(Of StorageFile)
            Dim filePath = Path.Combine(folderPath, desiredName)
            Dim number = 1
            Do While options = CreationCollisionOption.GenerateUniqueName AndAlso File.Exists(filePath)
                number += 1
                filePath = Path.Combine(folderPath, $"{Path.GetFileNameWithoutExtension(desiredName)} ({number}){Path.GetExtension(desiredName)}")
            Loop
            File.Open(filePath, FileMode.CreateNew).Dispose()
            Return Task.FromResult(New StorageFile(filePath))
        End Function

        Public Function GetFilesAsync() As Task(Of IReadOnlyList(Of IStorageFile))
            Dim files = Directory.GetFiles(folderPath).Order(StringComparer.Ordinal)
            Return Task.FromResult(Of IReadOnlyList(Of IStorageFile))(files.Select(Function(f) New StorageFile(f)).ToList())
        End Function
    End Class

    Public Interface IStorageFile
        ReadOnly Property Path As String
        Function OpenReadAsync() As Task(Of IRandomAccessStreamWithContentType)
        Function DeleteAsync() As Task
    End Interface

    Public Class StorageFile
        Implements IStorageFile

        Friend Sub New(path As String)
            Me.Path = path
        End Sub

        Public ReadOnly Property Path As String Implements IStorageFile.Path

        Public Function OpenReadAsync() As Task(Of IRandomAccessStreamWithContentType) Implements IStorageFile.OpenReadAsync
            ' Reads the whole file into memory at once; Windows returns a stream over the file
            ' instead.
            Return Task.FromResult(Of IRandomAccessStreamWithContentType)(New FileContent With {.Bytes = File.ReadAllBytes(Path)})
        End Function

        Public Function DeleteAsync() As Task Implements IStorageFile.DeleteAsync
            ' File.Delete does nothing for a missing file, whereas Windows fails when the file is
            ' already gone.
            File.Delete(Path)
            Return Task.CompletedTask
        End Function
    End Class
End Namespace

Namespace Windows.Storage.Streams

    Public Interface IRandomAccessStreamWithContentType
        Inherits IDisposable
    End Interface

    ' What OpenReadAsync read of the file; closed, it holds nothing.
    Friend Class FileContent
        Implements IRandomAccessStreamWithContentType
        Friend Bytes As Byte()

        Public Sub Dispose() Implements IDisposable.Dispose
            Bytes = Nothing
        End Sub
    End Class
End Namespace
