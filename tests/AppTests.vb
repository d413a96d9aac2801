' The tests share the console and Application.Current, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AppTests

    ' Runs the program with the given lines as its standard input; returns what it wrote.
    Private Shared Function Run(ParamArray lines As String()) As String
        Dim output As New StringWriter()
        ' Saves the real console streams so the Finally block can put them back even if Main
        ' throws; otherwise later tests would read from a spent reader and write into this test's
        ' buffer.
        Dim oldIn = Console.In, oldOut = Console.Out
        Console.SetIn(New StringReader(String.Join(Environment.NewLine, lines)))
        Console.SetOut(output)
        Try
            FolderImageShow.Program.Main(Array.Empty(Of String)())
        Finally
            Console.SetIn(oldIn)
            Console.SetOut(oldOut)
        End Try
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Finds a named element on the MainPage that sits in the current window's Frame; a missing
    ''' name gives Nothing, and a window holding anything else fails the cast.
    ''' </summary>
    Private Shared Function Shown(Of T)(name As String) As T
        Dim page = DirectCast(DirectCast(Window.Current.Content, Frame).Content, FolderImageShow.MainPage)
        Return DirectCast(page.FindName(name), T)
    End Function

    ' A folder with a 4x3 JPEG, a 2x5 PNG, the PNG first by name, and a text file.
    Private Shared Function ImageFolder() As String
        Dim folder = Directory.CreateTempSubdirectory().FullName
        ' Each tuple is file name, width, height and encoding; both images are encoded at quality
        ' 90.
        For Each image In {("b.jpg", 4, 3, SKEncodedImageFormat.Jpeg), ("a.png", 2, 5, SKEncodedImageFormat.Png)}
            Using bitmap As New SKBitmap(image.Item2, image.Item3), file = IO.File.Create(Path.Combine(folder, image.Item1))
                bitmap.Encode(file, image.Item4, 90)
            End Using
        Next
        ' The text file checks that non-image files are left out of the grid.
        File.WriteAllText(Path.Combine(folder, "c.txt"), "no image")
        Return folder
    End Function

    <Fact>
    Public Sub OpeningAFolderShowsEachImageInNameOrder()
        Dim output = Run("openFolderButton", ImageFolder())

        Assert.Contains("AppBarButton openFolderButton: Open folder", output)
        Dim images = DirectCast(Shown(Of GridView)("GridView1").ItemsSource, IEnumerable(Of FolderImageShow.ImageInfo))
        ' a.png (2x5) comes before b.jpg (4x3) because of name order, even though it is written
        ' second.
        Assert.Equal({(2, 5), (4, 3)}, images.Select(Function(i) (i.画像名.PixelWidth, i.画像名.PixelHeight)))
        Assert.False(Shown(Of ProgressRing)("ProgressRing1").IsActive)
    End Sub

    <Fact>
    Public Sub CancellingThePickerLeavesTheGridCleared()
        ' The second open gets an empty answer, which cancels the picker; the grid must end up
        ' cleared rather than still showing the first folder.
        Run("openFolderButton", ImageFolder(), "openFolderButton", "")

        Assert.Null(Shown(Of GridView)("GridView1").ItemsSource)
        Assert.False(Shown(Of ProgressRing)("ProgressRing1").IsActive)
    End Sub

    <Fact>
    Public Sub TheAppAnswersXamlTypeLookups()
        ' With no input lines, Run only starts the app, which sets Application.Current.
        Run()
        Dim provider = DirectCast(Application.Current, IXamlMetadataProvider)

        Dim mainPage = provider.GetXamlType("FolderImageShow.MainPage")
        Assert.Equal("Windows.UI.Xaml.Controls.Page", mainPage.BaseType.FullName)
        Assert.IsType(Of FolderImageShow.MainPage)(mainPage.ActivateInstance())
        ' Looking up by Type must return the same XamlType object as looking up by name.
        Assert.Same(mainPage, provider.GetXamlType(GetType(FolderImageShow.MainPage)))
        Assert.Null(provider.GetXamlType("FolderImageShow.NoSuchPage"))
        Assert.Null(provider.GetXamlType(""))
    End Sub

End Class
