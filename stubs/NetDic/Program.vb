' Stand-in of the NetDic dictionary web service: answers the proxy-form requests for SearchDicItemLite and
' GetDicItemLite from the EDICT-format file edict.txt beside it.
Imports System.Net
Imports System.Security.SecurityElement

Public Module Program
    Private Const Namespaces = " xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns=""http://btonic.est.co.jp/NetDic/NetDicV09"">"

    Sub Main(args As String())
        Start(If(args.Length > 0, args(0), "8080")).Wait()
    End Sub

    ' Listens on the port, then answers each request in the background.
    Public Function Start(port As String) As Task
        Dim entries = IO.File.ReadAllLines(IO.Path.Combine(AppContext.BaseDirectory, "edict.txt"))
        Dim listener As New HttpListener
        listener.Prefixes.Add($"http://+:{port}/")
        listener.Start()
        Return Task.Run(Sub()
                            Do
                                Answer(listener.GetContext(), entries)
                            Loop
                        End Sub)
    End Function

    ' An EDICT line is "headword [reading] /meaning/meaning/"; the item ID is its line number.
    Private Sub Answer(context As HttpListenerContext, entries As String())
        Dim query = context.Request.QueryString, xml As String
        If context.Request.Url.AbsolutePath.EndsWith("/SearchDicItemLite") Then
            Dim hits = Enumerable.Range(0, entries.Length).Where(Function(i) entries(i).Split(" "c)(0).StartsWith(query("Word"))).Take(CInt(query("PageSize"))).ToList()
            xml = $"<SearchDicItemResult{Namespaces}<ItemCount>{hits.Count}</ItemCount><TitleList>" &
                String.Concat(From i In hits Select $"<DicItemTitle><ItemID>{i}</ItemID></DicItemTitle>") & "</TitleList></SearchDicItemResult>"
        Else
            Dim fields = entries(CInt(query("Item"))).Split("/"c)
            xml = $"<GetDicItemResult{Namespaces}<Head><span>{Escape(fields(0).Split(" "c)(0))}</span></Head><Body>" &
                $"<div class=""NetDicBody"" xml:space=""preserve"" xmlns=""""><div>{Escape(String.Join("; ", fields.Skip(1).Where(Function(f) f <> "")))}</div></div></Body></GetDicItemResult>"
        End If
        Dim body = System.Text.Encoding.UTF8.GetBytes(xml)
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.OutputStream.Write(body)
        context.Response.Close()
    End Sub
End Module
