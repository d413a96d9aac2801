' Stand-in for the Windows Runtime: Windows.Storage's files and folder picker on the local file
' system, and Windows.UI.Xaml.Media.Imaging's BitmapImage decoded with SkiaSharp. Each Task is
' complete when it is returned.

Namespace Windows.Storage

    Public Interface IStorageFile
        Function OpenReadAsync() As Task(Of Stream)
    End Interface

    Public NotInheritable Class StorageFile
        Implements IStorageFile

        Private ReadOnly _path As String

        Friend Sub New(path As String)
            _path = path
        End Sub

        Public Function OpenReadAsync() As Task(Of Stream) Implements IStorageFile.OpenReadAsync
            Return Task.FromResult(Of Stream)(File.OpenRead(_path))
        End Function

    End Class

    Public NotInheritable Class StorageFolder

        Private ReadOnly _path As String

        Friend Sub New(path As String)
            _path = path
        End Sub

        ''' <summary>
        ''' Every file of the folder, not of its subfolders, in name order.
        ''' </summary>
        Public Function GetFilesAsync() As Task(Of IReadOnlyList(Of StorageFile))
            Dim files = Directory.GetFiles(_path).Order(StringComparer.Ordinal).Select(Function(f) New StorageFile(f)).ToList()
            Return Task.FromResult(Of IReadOnlyList(Of StorageFile))(files)
        End Function

    End Class

End Namespace

Namespace Windows.Storage.Pickers

    Public Enum PickerLocationId
        PicturesLibrary
    End Enum

    Public NotInheritable Class FolderPicker

        Public Property SuggestedStartLocation As PickerLocationId
        Public ReadOnly Property FileTypeFilter As IList(Of String) = New List(Of String)()

        ''' <summary>
        ''' Asks on the console for the folder's path. An empty line, or one that names no folder,
        ''' is a cancelled picker: Nothing.
        ''' </summary>
        Public Function PickSingleFolderAsync() As Task(Of StorageFolder)
            Console.WriteLine($"Pick a folder ({SuggestedStartLocation}; {String.Join(", ", FileTypeFilter)}); an empty line cancels:")
            Dim folder = Console.ReadLine()
            Return Task.FromResult(If(Directory.Exists(folder), New StorageFolder(folder), Nothing))
        End Function

    End Class

End Namespace

Namespace Windows.UI.Xaml.Media.Imaging

    Public Class BitmapImage

        Private _pixelWidth As Integer
        Private _pixelHeight As Integer

        Public ReadOnly Property PixelWidth As Integer
            Get
                Return _pixelWidth
            End Get
        End Property

        Public ReadOnly Property PixelHeight As Integer
            Get
                Return _pixelHeight
            End Get
        End Property

        ''' <summary>
        ''' Decodes the stream; data that is no image throws.
        ''' </summary>
        Public Sub SetSource(streamSource As Stream)
            Using bitmap = SKBitmap.Decode(streamSource)
                If bitmap Is Nothing Then Throw New ArgumentException("The stream holds no image that can be decoded.", NameOf(streamSource))
                _pixelWidth = bitmap.Width
                _pixelHeight = bitmap.Height
            End Using
        End Sub

        Public Overrides Function ToString() As String
            Return $"BitmapImage {PixelWidth}x{PixelHeight}"
        End Function

    End Class

End Namespace
