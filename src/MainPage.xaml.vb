' Lets the user pick a folder and shows its images in a grid view. The click handler clears the
' grid and runs a folder picker that starts in the Pictures library. It then reads every file in
' the chosen folder, decodes each into a BitmapImage and binds the resulting list, with a progress
' ring active during the load.
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices.WindowsRuntime
Imports Windows.Foundation
Imports Windows.Foundation.Collections
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.UI.Xaml.Data
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Navigation
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.Storage.Pickers
Imports Windows.Storage

' 基本ページの項目テンプレートについては、http://go.microsoft.com/fwlink/?LinkId=234237 を参照してください

Public NotInheritable Class MainPage
    Inherits Page

    ''' <summary>
    ''' Both fields hold the latest pick and are overwritten on each click; a cancelled pick sets
    ''' myFolder to Nothing.
    ''' </summary>
    Dim myFolder As StorageFolder
    Dim myFileCollections As IReadOnlyCollection(Of IStorageFile)
    Private Async Sub openFolderButton_Click(sender As Object, e As RoutedEventArgs) Handles openFolderButton.Click
        'Gridをクリア。これをしないとフォルダーしてから画像が再表示されない模様
        Me.GridView1.ItemsSource = Nothing

        Dim folderPicker As FolderPicker

        'フォルダー選択を許可
        folderPicker = New FolderPicker()
        folderPicker.SuggestedStartLocation = PickerLocationId.PicturesLibrary

        ' フォルダー内に次のファイルのいずれかが存在する必要があります
        folderPicker.FileTypeFilter.Add(".jpg")
        ' These extensions apply only to the picker; GetFilesAsync below returns every file in the
        ' folder regardless, so non-image files also reach the decoding loop.
        folderPicker.FileTypeFilter.Add(".png")

        'フォルダーを抽出
        myFolder = Await folderPicker.PickSingleFolderAsync()

        'フォルダーの選択をキャンセルした場合の排除処理
        If Not myFolder Is Nothing Then
            'フォルダー配下のファイルをすべて抽出
            myFileCollections = Await myFolder.GetFilesAsync

            ProgressRing1.IsActive = True
            ProgressRing1.IsEnabled = True
            Dim images As New List(Of ImageInfo)()
            For Each myFile As IStorageFile In myFileCollections
                Dim imagesource As BitmapImage = New BitmapImage()
                ' Files are opened and decoded one at a time, so the ring stays active for the
                ' whole loop; a file that is no image is skipped.
                Using stream = Await myFile.OpenReadAsync()
                    Try
                        imagesource.SetSource(stream)
                    Catch
                        Continue For
                    End Try
                End Using
                ' Only files whose SetSource succeeded reach this line.
                images.Add(New ImageInfo() With {.画像名 = imagesource})
            Next
            ' The list is assigned once after the loop, so the grid shows nothing until every file
            ' has been read.
            GridView1.ItemsSource = images
            ProgressRing1.IsActive = False
            ProgressRing1.IsEnabled = False
        Else
            ProgressRing1.IsActive = False
            ProgressRing1.IsEnabled = False
        End If
    End Sub
End Class
