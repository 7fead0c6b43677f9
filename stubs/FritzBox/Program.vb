' Stand-in for the router (a device, not rebuilt): a small TR-064 server on 127.0.0.1, port 49000,
' that answers the GetAddonInfos call of the WANCommonInterfaceConfig service with byte counters it
' keeps, and a SOAP fault for any other call; the body of each reply comes a second after its
' headers.
' Usage: FritzBox.exe
Module Program

    Private _sent As Long = 0
    Private _received As Long = 0

    Sub Main()
        Dim listener As New TcpListener(IPAddress.Loopback, 49000)
        listener.Start()
        Console.WriteLine("Listening on {0}", listener.LocalEndpoint)
        Do
            Using client = listener.AcceptTcpClient()
                Try
                    Answer(client.GetStream())
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Answer(stream As NetworkStream)
        Dim request = ReadRequest(stream)
        Dim action = Regex.Match(request, "SOAPACTION:\s*""?([^""\r\n]*)", RegexOptions.IgnoreCase).Groups(1).Value
        Dim status = "200 OK"
        Dim body As String
        If action = "urn:schemas-upnp-org:service:WANCommonInterfaceConfig:1#GetAddonInfos" Then
            ' Each call sees the traffic that passed since the last one.
            _sent += 1500000
            _received += 4200000
            body = String.Format("<u:GetAddonInfosResponse xmlns:u=""urn:schemas-upnp-org:service:WANCommonInterfaceConfig:1""><NewTotalBytesSent>{0}</NewTotalBytesSent><NewTotalBytesReceived>{1}</NewTotalBytesReceived></u:GetAddonInfosResponse>", _sent, _received)
        Else
            status = "500 Internal Server Error"
            body = "<s:Fault><faultcode>s:Client</faultcode><faultstring>UPnPError</faultstring><detail><UPnPError xmlns=""urn:schemas-upnp-org:control-1-0""><errorCode>401</errorCode><errorDescription>Invalid Action</errorDescription></UPnPError></detail></s:Fault>"
        End If
        Console.WriteLine("{0} -> {1}", action, status)
        Dim xml = "<?xml version=""1.0""?>" & vbCrLf & "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/"" s:encodingStyle=""http://schemas.xmlsoap.org/soap/encoding/""><s:Body>" & body & "</s:Body></s:Envelope>"
        Dim reply = Encoding.ASCII.GetBytes(String.Format("HTTP/1.1 {0}{1}Content-Type: text/xml; charset=""utf-8""{1}Content-Length: {2}{1}Connection: close{1}{1}{3}", status, vbCrLf, xml.Length, xml))
        ' As a busy router does, the reply comes in two packets: the headers at once, the body a
        ' second later.
        Dim headers = reply.Length - xml.Length
        stream.Write(reply, 0, headers)
        Threading.Thread.Sleep(1000)
        stream.Write(reply, headers, xml.Length)
    End Sub

    ''' <summary>
    ''' Reads the headers, then as many body bytes as Content-Length names.
    ''' </summary>
    Private Function ReadRequest(stream As NetworkStream) As String
        Dim data As New List(Of Byte)
        Dim buffer(4095) As Byte
        Do
            Dim received = Encoding.ASCII.GetString(data.ToArray())
            Dim headerEnd = received.IndexOf(vbCrLf & vbCrLf)
            If headerEnd >= 0 Then
                Dim length = Regex.Match(received, "Content-Length:\s*(\d+)", RegexOptions.IgnoreCase).Groups(1).Value
                If data.Count >= headerEnd + 4 + If(length = "", 0, CInt(length)) Then Return received
            End If
            Dim count = stream.Read(buffer, 0, buffer.Length)
            If count = 0 Then Return received
            data.AddRange(buffer.Take(count))
        Loop
    End Function

End Module
