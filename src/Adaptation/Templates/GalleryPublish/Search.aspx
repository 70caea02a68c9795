<%@ Page Language="VB" %>
<%@ Import Namespace="System.Xml" %>
<%@ Import Namespace="System.Xml.Xsl" %>
<%@ Import Namespace="GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search" %>
<script runat="server">
    ' The published presentations whose words match the search text (all of them when it is
    ' empty), read from Data/GallerySearch.mdb and shown through result.xsl.
    Private Sub WriteResults()
        Dim oSearch As New GallerySearch(Server.MapPath("Data/GallerySearch.mdb"))
        Dim oResult As New XslCompiledTransform()
        oResult.Load(Server.MapPath("result.xsl"))
        Using oReader As XmlReader = XmlReader.Create(New IO.StringReader(oSearch.StartGallerySearch(Request.QueryString("q"), "", GallerySearch.SearchType.All, -1)))
            oResult.Transform(oReader, Nothing, Response.Output)
        End Using
    End Sub
</script>
<html>
<head><title>Gallery</title><link rel="stylesheet" href="search.css" /></head>
<body>
<form method="get" action="Search.aspx">
<input type="text" name="q" value="<%= Server.HtmlEncode(Request.QueryString("q")) %>" /> <input type="submit" value="Search" />
</form>
<% WriteResults() %>
</body>
</html>
