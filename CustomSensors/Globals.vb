''' <summary>
''' What every sensor shares: how it was started, its error and help output, its password text,
''' its state file and the local-address test.
''' </summary>
Public Module Globals

    ''' <summary>
    ''' The probe's service reads standard output through a pipe, so a redirected output means the
    ''' service started the sensor and nothing but the result may be printed.
    ''' </summary>
    Public Function RunByService() As Boolean
        Return Console.IsOutputRedirected
    End Function

    ''' <summary>
    ''' Writes the monitor's error document with the exception's message and ends the process.
    ''' </summary>
    Public Sub HandleError(ex As Exception, Optional isWarning As Boolean = False)
        HandleError(ex.Message, isWarning)
    End Sub

    ''' <summary>
    ''' Writes the monitor's error document and ends the process with exit code 1 (warning) or 2
    ''' (error). It never returns.
    ''' </summary>
    Public Sub HandleError(message As String, isWarning As Boolean)
        Dim settings As New XmlWriterSettings With {.OmitXmlDeclaration = True, .Indent = True}
        Using writer = XmlWriter.Create(Console.Out, settings)
            writer.WriteStartElement("prtg")
            writer.WriteElementString("error", "1")
            writer.WriteElementString("text", message)
            writer.WriteEndElement()
        End Using
        Console.WriteLine()
        Environment.Exit(If(isWarning, 1, 2))
    End Sub

    ''' <summary>
    ''' Prints the usage line, the option lines and what the sensor returns, then ends the process
    ''' with exit code 2, since a sensor without its mandatory options cannot run.
    ''' </summary>
    Public Sub ShowHelp(usage As String, options As List(Of String), returns As String)
        Console.WriteLine("Usage: {0} {1}", Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location), usage)
        Console.WriteLine()
        For Each line In options
            Console.WriteLine("  " & line)
        Next
        Console.WriteLine()
        Console.WriteLine("Returns: " & returns)
        Environment.Exit(2)
    End Sub

    ''' <summary>
    ''' The probe hands passwords over wrapped in quotes (for instance '%windowspassword'); one
    ''' pair of surrounding single or double quotes is removed.
    ''' </summary>
    Public Function FormatString(value As String) As String
        If value IsNot Nothing AndAlso value.Length >= 2 AndAlso (value(0) = "'"c OrElse value(0) = """"c) AndAlso value(value.Length - 1) = value(0) Then
            Return value.Substring(1, value.Length - 2)
        End If
        Return value
    End Function

    ''' <summary>
    ''' The state file of one sensor: "name_id.log" beside the program, for instance
    ''' EmailRoundTripPop_12.log.
    ''' </summary>
    Public Function GetLogFile(sensorId As Integer) As String
        Dim name = Path.GetFileNameWithoutExtension(Reflection.Assembly.GetEntryAssembly().Location)
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, String.Format("{0}_{1}.log", name, sensorId))
    End Function

    ''' <summary>
    ''' True when the host (leading backslashes ignored) is empty, ".", or resolves to a loopback
    ''' address or one of this machine's own addresses.
    ''' </summary>
    Public Function IsLocalIpAddress(host As String) As Boolean
        host = If(host, "").TrimStart("\"c)
        If host = "" OrElse host = "." Then Return True
        Try
            Dim own = Dns.GetHostAddresses(Dns.GetHostName())
            For Each address In Dns.GetHostAddresses(host)
                If IPAddress.IsLoopback(address) OrElse own.Contains(address) Then Return True
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

End Module
