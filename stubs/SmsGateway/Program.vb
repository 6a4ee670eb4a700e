' Stand-in for the SMS gateway behind the login form's "Send Code" (LogOnFrm: WebClient.UploadValues
' to the XML setting Trends/Settings/SMSGateway, form fields "phone" and "message"). No text
' message leaves this machine: each message is recorded as a line "phone<TAB>message" on standard
' output and in the log file.
' Usage: SmsGateway.exe PORT [LOGFILE]   (listens on http://127.0.0.1:PORT/, log default sms.log)
Imports System.Web

Module Program
    Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length < 1 OrElse Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("Usage: SmsGateway.exe PORT [LOGFILE]")
            Return 2
        End If
        Dim logFile = Path.GetFullPath(If(args.Length > 1, args(1), "sms.log"))
        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        listener.Start()
        Console.WriteLine($"SMS gateway listening on http://127.0.0.1:{port}/, recording to {logFile}")
        Do
            Dim context = listener.GetContext()
            Dim status = 400
            If context.Request.HttpMethod = "POST" Then
                Dim body As String
                Using reader As New StreamReader(context.Request.InputStream, context.Request.ContentEncoding)
                    body = reader.ReadToEnd()
                End Using
                Dim fields = HttpUtility.ParseQueryString(body)
                Dim phone = fields("phone"), message = fields("message")
                If Not String.IsNullOrEmpty(phone) AndAlso message IsNot Nothing Then
                    Dim line = phone & vbTab & message
                    Console.WriteLine(line)
                    File.AppendAllText(logFile, line & Environment.NewLine)
                    status = 200
                End If
            End If
            context.Response.StatusCode = status
            Dim reply = Text.Encoding.UTF8.GetBytes(If(status = 200, "OK", "Expected a POST with phone and message"))
            context.Response.OutputStream.Write(reply, 0, reply.Length)
            context.Response.Close()
        Loop
    End Function
End Module
