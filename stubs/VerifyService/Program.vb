' Stand-in for the vendor's verification web service (a server that cannot be had here).
' GET <prefix><address> answers "Result-valid." when the address is in the mailbox file (one address a
' line), "Result-notvalid." when only its domain is there, and "Result-unknown." otherwise.
' Usage: VerifyService.exe <mailbox file> [prefix, default http://127.0.0.1:8090/verify/]
Imports System.Net

Module Program
    Sub Main(ByVal args As String())
        Dim prefix As String = If(args.Length > 1, args(1), "http://127.0.0.1:8090/verify/")
        Dim listener As New HttpListener
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("Verification service on " & prefix)
        While True
            Dim context As HttpListenerContext = listener.GetContext()
            Dim address As String = Uri.UnescapeDataString(context.Request.Url.AbsolutePath.Substring(New Uri(prefix).AbsolutePath.Length)).Trim().ToLowerInvariant()
            Dim body As Byte() = Text.Encoding.ASCII.GetBytes(Answer(address, IO.File.ReadAllLines(args(0))))
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        End While
    End Sub

    Function Answer(ByVal address As String, ByVal mailboxes As String()) As String
        Dim known = mailboxes.Select(Function(m) m.Trim().ToLowerInvariant()).Where(Function(m) m <> "").ToList()
        If known.Contains(address) Then Return "Result-valid."
        Dim domain As String = address.Substring(address.IndexOf("@"c) + 1)
        If address.Contains("@") AndAlso known.Any(Function(m) m.EndsWith("@" & domain)) Then Return "Result-notvalid."
        Return "Result-unknown."
    End Function
End Module
