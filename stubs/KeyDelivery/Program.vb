' Stand-in for the key-delivery SOAP web service (N3WebService.IMKeyDeliveryService), which can't be had
' here, and for the public-address lookup. A small HTTP server on a localhost port:
'     mono KeyDelivery.exe PORT REPORTSFOLDER
' (port 0 takes a free port; the port is printed). A POST with a SOAPAction header is answered for the
' operation it names, in the proxy's SOAP 1.1 document/literal wrapped form; any other request is answered
' with the caller's address as text.
Module Program
    Const ServiceNamespace As String = "https://keydelivery.example/IMKeyDelivery/Service.asmx"

    ' practices.txt beside the program: a header line of operation names, then a line for each practice.
    Private practices As String()()
    Private reportsFile As String
    Private heldRows As DataTable

    Sub Main(args As String())
        practices = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "practices.txt")).Select(Function(line) line.Split(ControlChars.Tab)).ToArray()
        reportsFile = Path.Combine(args(1), "reports.txt")
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Listening on port " & CType(listener.LocalEndpoint, IPEndPoint).Port)
        Do
            Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                Try
                    Serve(stream, CType(client.Client.RemoteEndPoint, IPEndPoint).Address.ToString())
                Catch ex As Exception
                    Console.Error.WriteLine(ex)
                End Try
            End Using
        Loop
    End Sub

    Sub Serve(stream As NetworkStream, caller As String)
        Dim head As New StringBuilder
        Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim b = stream.ReadByte()
            If b < 0 Then Return
            head.Append(ChrW(b))
        Loop
        Dim lines = head.ToString().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim headers = lines.Skip(1).ToDictionary(Function(line) line.Substring(0, line.IndexOf(":")).Trim(), Function(line) line.Substring(line.IndexOf(":") + 1).Trim(), StringComparer.OrdinalIgnoreCase)
        If headers.ContainsKey("Expect") Then Write(stream, Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf))
        Dim body(If(headers.ContainsKey("Content-Length"), CInt(headers("Content-Length")), 0) - 1) As Byte
        Dim read = 0
        Do While read < body.Length
            Dim count = stream.Read(body, read, body.Length - read)
            If count = 0 Then Return
            read += count
        Loop

        Dim status = "200 OK", contentType = "text/plain", answer = caller
        If lines(0).StartsWith("POST ") AndAlso headers.ContainsKey("SOAPAction") Then
            Dim operation = headers("SOAPAction").Trim(""""c)
            operation = operation.Substring(operation.LastIndexOf("/") + 1)
            contentType = "text/xml; charset=utf-8"
            Try
                answer = Envelope("<" & operation & "Response xmlns=""" & ServiceNamespace & """><" & operation & "Result>" & SecurityElement.Escape(Perform(operation, body)) & "</" & operation & "Result></" & operation & "Response>")
            Catch ex As Exception
                status = "500 Internal Server Error"
                answer = Envelope("<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" & SecurityElement.Escape(ex.Message) & "</faultstring><detail /></soap:Fault>")
            End Try
        End If
        Dim content = Encoding.UTF8.GetBytes(answer)
        Write(stream, Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: " & contentType & vbCrLf & "Content-Length: " & content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf))
        Write(stream, content)
    End Sub

    Function Perform(operation As String, body As Byte()) As String
        Dim document As New XmlDocument
        document.Load(New MemoryStream(body))
        Dim request = document.GetElementsByTagName(operation, ServiceNamespace).Item(0)
        If request Is Nothing Then Throw New ArgumentException("No " & operation & " element in the request")
        Select Case operation
            Case "ReportInstallResult", "ReportPatchResult"
                ' One line a call: the operation and its values, tab-separated, line breaks written as \n.
                Dim values = request.ChildNodes.Cast(Of XmlNode)().Select(Function(node) node.InnerText.Replace(vbCr, "").Replace(vbLf, "\n"))
                File.AppendAllText(reportsFile, operation & ControlChars.Tab & String.Join(ControlChars.Tab, values) & vbLf)
                Return "OK"
            Case "IMReturnDataTable"
                Dim table As New DataTable
                CType(table, IXmlSerializable).ReadXml(New XmlNodeReader(request("dataTable", ServiceNamespace)))
                If heldRows Is Nothing OrElse XmlConvert.ToBoolean(request("clearTable", ServiceNamespace).InnerText) Then heldRows = table.Clone()
                heldRows.Merge(table)
                Return heldRows.Rows.Count.ToString()
        End Select
        Dim column = Array.IndexOf(practices(0), operation)
        If column < 1 Then Throw New ArgumentException("Unknown operation " & operation)
        Dim code = request("practicecode", ServiceNamespace).InnerText
        Dim practice = practices.Skip(1).FirstOrDefault(Function(fields) fields(0) = code)
        If practice Is Nothing Then Throw New ArgumentException("Unknown practice code " & code)
        Return practice(column)
    End Function

    Function Envelope(content As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" & content & "</soap:Body></soap:Envelope>"
    End Function

    Sub Write(stream As NetworkStream, bytes As Byte())
        stream.Write(bytes, 0, bytes.Length)
    End Sub
End Module
