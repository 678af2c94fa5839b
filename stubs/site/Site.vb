' Stand-in for the web sites that PageScraperForm visits, not the real sites: a small HTTP server on
' 127.0.0.1 that the program reaches through http_proxy. It builds a category's listing pages from
' rows.txt (category;five cells), ten rows a page from zstart on, with no text total for a category that
' has no rows; any other address gets a plain page naming it. It prints each address it is asked for, one
' line per request.
Module Site

    Sub Main(ByVal args() As String)
        Dim rows() As String = IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "rows.txt"))
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Using client As Net.Sockets.TcpClient = listener.AcceptTcpClient(), stream As IO.Stream = client.GetStream()
                Dim reader As New IO.StreamReader(stream)
                Dim address As String = reader.ReadLine().Split(" "c)(1)
                While reader.ReadLine() <> ""
                End While
                Console.WriteLine(address)
                Dim body() As Byte = Text.Encoding.UTF8.GetBytes(PageFor(New Uri(address), rows))
                Dim head() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' The listing page of the category named by the address's first path segment (the "Autoren" rows
    ''' for /autoreninfo/verzeichnis/), or a plain page naming the address.
    ''' </summary>
    Function PageFor(ByVal address As Uri, ByVal rows() As String) As String
        Dim segments() As String = address.AbsolutePath.Split("/"c)
        Dim category As String = Uri.UnescapeDataString(segments(1))
        If address.AbsolutePath.StartsWith("/autoreninfo/verzeichnis/") Then category = "Autoren"
        If segments.Length < 3 OrElse (segments(2) <> "ist-von-der-rubrik" And category <> "Autoren") Then
            Return "<html><body><p>" & Net.WebUtility.HtmlEncode(address.ToString()) & "</p></body></html>"
        End If
        Dim found = rows.Where(Function(row) row.StartsWith(category & ";")).ToList()
        Dim zstart As Integer = Val(Text.RegularExpressions.Regex.Match(address.Query, "zstart=(\d+)").Groups(1).Value)
        Dim page As New Text.StringBuilder("<html><head><title>" & category & "</title></head><body>" & vbLf)
        If found.Count > 0 Then page.Append("<p>Wortanzahl: alle, Insgesamt " & found.Count & " Texte</p>" & vbLf)
        page.Append("<table>" & vbLf)
        For index As Integer = zstart To Math.Min(zstart + 9, found.Count - 1)
            Dim cells() As String = found(index).Split(";"c)
            page.Append("<tr><td><a id=""text_" & (1001 + index) & """ href=""/text/" & (1001 + index) & """>" & cells(1) & "</a></td>")
            page.Append("<td>" & String.Join("</td><td>", cells, 2, 4) & "</td></tr>" & vbLf)
        Next
        page.Append("</table>" & vbLf & "<p>Seite:")
        For offset As Integer = 0 To found.Count - 1 Step 10
            page.Append(" <a href=""?c=de&zstart=" & offset & """>" & (offset \ 10 + 1) & "</a>")
        Next
        For Each mark As String In {"eins", "zwei"}
            page.Append(" <a href=""/merken/" & mark & """><img src=""/icons/item_stopped_selected_16x16.gif"" alt=""/icons/app_item_width_16x16.gif""></a>")
        Next
        Return page.Append("</p>" & vbLf & "</body></html>").ToString()
    End Function
End Module
