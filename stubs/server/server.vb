' Stand-in for the maker's solution server, which cannot be reached from here.
' Usage: server <port> [records file]. Listens on 127.0.0.1 and answers GET /hidden/solution.php?id=N with a page
' titled Solution: <PRODUCT>..</PRODUCT><DATE>..</DATE><SOLUTION>..</SOLUTION> for a known id, "not found" else.
' The records file (solutions.txt beside the program by default) holds one record a line, fields split by tabs:
' id, product, date (dd/mm/yyyy), solution text or "no solution". It is read anew on every request.
Module server
    Sub Main(ByVal args() As String)
        Dim records As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "solutions.txt"))
        Dim listener As New Net.HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/hidden/")
        listener.Start()
        Do
            Dim context As Net.HttpListenerContext = listener.GetContext()
            Dim body As String = "not found"
            For Each record As String In IO.File.ReadAllLines(records)
                Dim fields() As String = record.Split(ControlChars.Tab)
                If fields.Length = 4 AndAlso fields(0) = context.Request.QueryString("id") Then
                    body = "<PRODUCT>" & fields(1) & "</PRODUCT><DATE>" & fields(2) & "</DATE><SOLUTION>" & fields(3) & "</SOLUTION>"
                End If
            Next
            If context.Request.Url.AbsolutePath <> "/hidden/solution.php" Then context.Response.StatusCode = 404
            Dim page() As Byte = Text.Encoding.UTF8.GetBytes("<html><head><title>Solution</title></head><body>" & body & "</body></html>")
            context.Response.ContentType = "text/html; charset=utf-8"
            context.Response.OutputStream.Write(page, 0, page.Length)
            context.Response.Close()
        Loop
    End Sub
End Module
