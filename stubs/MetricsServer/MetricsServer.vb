' Stand-in for the metrics server that the control asks for its WAN address
' (networkCheck.asp on metrics.example): it prints the metrics of each request and answers
' with the caller's address as this server sees it, in the form that checkInternetIP reads.
Module MetricsServer
    Sub Main()
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://+:80/")
        listener.Start()
        Console.WriteLine("Listening on port 80")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim caller As String = context.Request.RemoteEndPoint.Address.ToString()
            Console.WriteLine(caller & " fromTool=" & context.Request.QueryString("fromTool") & " GBU=" & context.Request.QueryString("GBU"))
            Dim page As Byte() = Encoding.ASCII.GetBytes("<HTML><BODY>" & vbCrLf & caller & vbCrLf & "</BODY></HTML>")
            context.Response.ContentType = "text/html"
            context.Response.OutputStream.Write(page, 0, page.Length)
            context.Response.Close()
        Loop
    End Sub
End Module
