''' <summary>
''' One tile of MainPage's grid: the image that its template shows.
''' </summary>
Public Class ImageInfo

    Public Property 画像名 As BitmapImage

End Class
