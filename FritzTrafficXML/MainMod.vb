' Reads a router's total WAN sent and received byte counters through an HTTP POST on port 49000
' and reports them as two sensor values. Main first parses the -c option into _computer.
' GetResponce then connects and sends the message FormatMessage builds from the WAN_POST resource
' template. It reads the reply until the stream closes and passes the XML part to ProcessXML.
' ProcessXML raises an error if the reply holds an errorDescription element, and otherwise adds
' both counters to the shared XMLReturn and writes it out. Any exception along the way ends up in
' Globals.HandleError.
Imports CustomSensors
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Xml

Module MainMod

#Region "Declarations"
    Private Const _Service As String = "WANCommonInterfaceConfig"
    Private Const _Method As String = "GetAddonInfos"
    Private XML As New XMLReturn()
    ''' <summary>
    ''' When true, every console progress line in GetResponce is skipped.
    ''' </summary>
    Private _runByService As Boolean = Globals.RunByService()
    Private _computer As String = ""
#End Region

    ''' <summary>
    ''' Our main entry point
    ''' </summary>
    Public Sub Main()
        Try
            GetCommandLineInput()
            GetResponce()
        Catch ex As Exception
            Globals.HandleError(ex)
        End Try
    End Sub

    Private Sub GetCommandLineInput()
        Dim args = My.Application.CommandLineArgs
        If args Is Nothing Then
            ShowHelp()
        End If

        For Each arg In args
            ' An argument must be longer than its three-character prefix to carry a value. The
            ' prefix is compared in lower case, so "-C:host" also works, while the value keeps its
            ' original case. If -c is given twice, the later one wins.
            If arg.Length > 3 Then
                Dim option_name = arg.ToLower().Substring(0, 3)
                If option_name = "-c:" OrElse option_name = "-c=" Then
                    _computer = arg.Substring(3)
                End If
            End If
        Next

        If _computer = "" Then
            ShowHelp()
        End If
    End Sub

    Private Sub GetResponce()
        Using client As New TcpClient()
            If Not _runByService Then Console.WriteLine(String.Format("Connecting to {0}:49000...", _computer))
            client.Connect(_computer, 49000)

            If Not _runByService Then Console.WriteLine("Connected, getting stream...")
            Using ns As NetworkStream = client.GetStream()
                'Send the message
                Dim sendBytes As [Byte]() = Encoding.ASCII.GetBytes(FormatMessage())
                If Not _runByService Then Console.WriteLine(String.Format("Sending POST data ({0} bytes)...", sendBytes.Length))
                ns.Write(sendBytes, 0, sendBytes.Length)

                If Not _runByService Then Console.WriteLine("Reading response...")

                'Wait a little while for the response
                System.Threading.Thread.Sleep(500)

                ' VB array bounds are inclusive, so this buffer holds 2049 bytes. The request asks
                ' the router to close the connection after its reply, so reading until the stream
                ' ends gets the whole reply, however many packets it comes in.
                Dim bytes(2048) As [Byte]
                Dim response = ""
                Dim bytesRead As Int32 = ns.Read(bytes, 0, bytes.Length)
                Do While bytesRead > 0
                    response &= System.Text.Encoding.ASCII.GetString(bytes, 0, bytesRead)
                    bytesRead = ns.Read(bytes, 0, bytes.Length)
                Loop
                ' This drops the HTTP headers. If no XML declaration arrives, IndexOf returns -1,
                ' Substring throws, and Main's handler reports the error.
                ProcessXML(response.Substring(response.IndexOf("<?xml version=")))
            End Using
        End Using
    End Sub

    Private Sub ProcessXML(s As String)
        Dim doc As New XmlDocument()
        ' With no resolver, any DTD or external reference in the reply is not fetched.
        doc.XmlResolver = Nothing
        doc.LoadXml(s)

        ' Matching on local-name() finds the element whatever namespace prefix the reply uses. The
        ' error code is left empty if errorCode is absent.
        Dim node As XmlNode = doc.SelectSingleNode("//*[local-name() = 'errorDescription']")
        If node IsNot Nothing Then
            Throw New Exception(String.Format("The remote server returned an error: ({0}) {1}", NodeValue(doc, "errorCode", ""), node.InnerText))
        End If

        ' If a counter element is missing, the value "0" is reported instead.
        XML.AddValue("Traffic out", NodeValue(doc, "NewTotalBytesSent", "0"), True, XMLReturn.eUnit.BytesBandwidth, XMLReturn.eVolumeSize.MegaByte, XMLReturn.eSpeedSize.MegaBit, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Difference, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No)
        XML.AddValue("Traffic in", NodeValue(doc, "NewTotalBytesReceived", "0"), True, XMLReturn.eUnit.BytesBandwidth, XMLReturn.eVolumeSize.MegaByte, XMLReturn.eSpeedSize.MegaBit, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Difference, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No)

        XML.SetText("Ok")
        XML.WriteValues()
    End Sub


    Private Function FormatMessage() As String
        Dim s = My.Resources.WAN_POST
        s = s.Replace("[ip]", _computer).Replace("[service]", _Service).Replace("[command]", _Method)
        ' The length is counted from the XML declaration to the end of the template, after the
        ' other placeholders are filled. If that text is 300 characters, "[length]" becomes "300",
        ' which matches the byte count because the message is sent as ASCII.
        Dim index = s.IndexOf("<?xml version")
        Dim length = s.Substring(index).Length
        Return s.Replace("[length]", length.ToString())
    End Function

    Private Function NodeValue(doc As XmlDocument, nodename As String, defaultvalue As String) As String
        ' Only the first matching element in document order is used, in any namespace.
        Dim node = doc.SelectSingleNode(String.Format("//*[local-name() = '{0}']", nodename))
        Return If(node IsNot Nothing, node.InnerText, defaultvalue)
    End Function
    ''' <summary>
    ''' Shows the help in the console window.
    ''' </summary>
    Private Sub ShowHelp()
        Dim args As List(Of String) = New List(Of String)
        args.Add("-c=   The IP or DNS name of your Fritz box.")
        Globals.ShowHelp("-c=IP", args, "The traffic counters of your Fritz box.")
    End Sub

End Module
