Public Class ThumbsTests
    Private ReadOnly Web As New Net.WebClient With {.BaseAddress = "http://127.0.0.1:8080/"}

    <Fact>
    Public Sub GalleryShowsEachPresentPicture()
        Dim page As String = Web.DownloadString("sample/Thumbs.aspx")
        Assert.Contains("src=""thumbs.aspx?thumb=photo+one.jpg""", page)
        Assert.Contains("src=""thumbs.aspx?thumb=Beach+%26+Sea+%232.JPG""", page)
        ' The same name percent-encoded, with spaces as %20 rather than '+'.
        Assert.Contains("Beach%20%26%20Sea%20%232.JPG", page)
        Assert.DoesNotContain("gone.png", page)
    End Sub

    <Fact>
    Public Sub ThumbnailIsTheStoredImage()
        Dim data As Byte() = Web.DownloadData("sample/thumbs.aspx?thumb=Beach+%26+Sea+%232.JPG")
        Assert.Equal("image/jpeg", Web.ResponseHeaders("Content-Type"))
        ' The expected bytes come from the copy in the thumbnails folder.
        Assert.Equal(Web.DownloadData("sample/thumbnails/Beach%20%26%20Sea%20%232.JPG"), data)
    End Sub

    <Fact>
    Public Sub FolderWithoutCacheSaysNotFound()
        Assert.StartsWith("Thumbs.db Not Found!", Web.DownloadString("Thumbs.aspx"))
    End Sub
End Class
