' The page reads the thumbs.db file in its own folder through ThumbDBLib and has two jobs, chosen
' by the query string. With a "thumb" parameter, it sends that entry's stored image bytes as the
' whole response. Without it, it lists the entries as images whose URLs call this same page with
' "thumb".
Imports System.Web.UI.WebControls
Imports System.IO

Public Partial Class Thumbs
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' MapPath(".") is the physical folder of the requested page, so only a thumbs.db beside
        ' this page is read.
        Dim ThumbsdbPath As String = Server.MapPath(".") & "\thumbs.db"

        If System.IO.File.Exists(ThumbsdbPath) Then
            Dim myDB As ThumbDBLib.ThumbDB = New ThumbDBLib.ThumbDB(ThumbsdbPath)

            '/// show graphic
            If Not Request.QueryString("thumb") Is Nothing Then

                Dim requestedThumb As String = Request.QueryString("thumb")
                ' ASP.NET URL-decodes the query value, which undoes the UrlEncode used when the
                ' gallery URLs were built.
                Dim ThumbData As Byte() = myDB.GetThumbData(requestedThumb)

                Response.Clear()
                ' Cached thumbnails are JPEG data, whatever the picture's own type.
                Response.ContentType = "image/jpeg"
                Response.BinaryWrite(ThumbData)
                Response.Flush()
                ' Response.End stops page processing, so no page markup follows the image bytes.
                Response.End()
            Else
                For Each tFile As String In myDB.GetThumbfiles
                    ' Entries are shown only while their source file still exists next to
                    ' thumbs.db.
                    If File.Exists(Server.MapPath(".") & "\" & tFile) Then
                        Dim img As Image = New Image
                        img.ImageUrl = "thumbs.aspx?thumb=" & Server.UrlEncode(tFile)
                        img.ImageAlign = ImageAlign.Top
                        img.AlternateText = tFile
                        img.BorderStyle = BorderStyle.Outset
                        img.BorderWidth = New Unit(1)
                        img.Attributes.Add("hspace", "4")
                        img.Attributes.Add("vspace", "4")

                        ' The name is percent-escaped for the URL, then JavaScript-encoded to fit
                        ' inside the single-quoted script string.
                        img.Attributes.Add("onclick", "window.location.href='" & System.Web.HttpUtility.JavaScriptStringEncode(Uri.EscapeDataString(tFile)) & "';")

                        img.Style.Add("cursor", "hand")
                        plcThumbs.Controls.Add(img)
                    End If
                Next
            End If
            myDB = Nothing
        Else
            Response.Write("Thumbs.db Not Found!")
        End If
    End Sub

End Class
