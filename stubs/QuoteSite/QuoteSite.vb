'Stand-in for the quote site www.bash.org: answers "?random" with a page of the quotes in
'quotes.txt in random order, and "?random1" with those scoring above 0, in the site's markup. The
'plugin's fixed URL reaches it through the proxy setting http_proxy=http://127.0.0.1:PORT.
Public Module QuoteSite

    Sub Main(ByVal args As String())
        'a wildcard prefix, as Mono's HttpListener only answers proxy-form requests for another host under one
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add("http://*:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("quote site on port " & args(0))
        Do
            Dim context As Net.HttpListenerContext = listener.GetContext()
            Dim page() As Byte = Text.Encoding.UTF8.GetBytes(BuildPage(context.Request.Url.Query = "?random1"))
            context.Response.OutputStream.Write(page, 0, page.Length)
            context.Response.Close()
        Loop
    End Sub

    'quotes.txt holds one quote a block, blocks parted by an empty line: "ID SCORE", then its lines
    Function BuildPage(ByVal aboveZeroOnly As Boolean) As String
        Dim random As New Random
        Dim page As New Text.StringBuilder("<html><body>" & vbLf)
        Dim data As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "quotes.txt"))
        For Each block As String In data.Replace(vbCr, "").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries).OrderBy(Function(b) random.Next())
            Dim lines() As String = block.Trim().Split(vbLf)
            Dim head() As String = lines(0).Split(" "c)
            If aboveZeroOnly And CInt(head(1)) <= 0 Then Continue For
            Dim text As String = String.Join("<br />" & vbLf, lines.Skip(1).Select(Function(l) Web.HttpUtility.HtmlEncode(l)))
            page.AppendFormat("<p class=""quote""><a href=""?{0}""><b>#{0}</b></a> <a href=""./?le=1&amp;rox={0}"" class=""qa"">+</a>({1})<a href=""./?le=1&amp;sox={0}"" class=""qa"">-</a></p><p class=""qt"">{2}</p>" & vbLf, head(0), head(1), text)
        Next
        Return page.Append("</body></html>").ToString()
    End Function

End Module
