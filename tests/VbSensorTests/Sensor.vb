''' <summary>
''' Starts the built programs as the probe does: under Mono, with the arguments given, standard
''' output read and the exit code kept.
''' </summary>
Public Module Sensor

    Public ReadOnly Root As String = FindRoot()

    Private Function FindRoot() As String
        Dim folder = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(folder, "Sensors.sln"))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return folder
    End Function

    ''' <summary>
    ''' The program as the build left it, in the configuration the tests were built in.
    ''' </summary>
    Public Function ProgramPath(project As String, program As String) As String
        Dim configuration = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)).Parent.Name
        Return Path.Combine(Root, project, "bin", configuration, "net48", program)
    End Function

    Public Function Start(program As String, arguments As IEnumerable(Of String), Optional environment As IDictionary(Of String, String) = Nothing) As Process
        Dim info As New ProcessStartInfo("mono") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        info.Arguments = String.Join(" ", {program}.Concat(arguments).Select(Function(a) """" & a.Replace("\", "\\").Replace("""", "\""") & """"))
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        If environment IsNot Nothing Then
            For Each pair In environment
                info.EnvironmentVariables(pair.Key) = pair.Value
            Next
        End If
        Return Process.Start(info)
    End Function

    ''' <summary>
    ''' Runs the program to its end and returns its exit code and standard output.
    ''' </summary>
    Public Function Run(program As String, arguments As IEnumerable(Of String), Optional environment As IDictionary(Of String, String) = Nothing) As Tuple(Of Integer, String)
        Using p = Start(program, arguments, environment)
            Dim errors = p.StandardError.ReadToEndAsync()
            Dim output = p.StandardOutput.ReadToEnd()
            If Not p.WaitForExit(60000) Then p.Kill()
            Return Tuple.Create(p.ExitCode, output)
        End Using
    End Function

    ''' <summary>
    ''' The text of the error document a run printed; the run must have ended with exit code 2.
    ''' </summary>
    Public Function ErrorText(run As Tuple(Of Integer, String)) As String
        Assert.Equal(2, run.Item1)
        Return XDocument.Parse(run.Item2).Root.Element("text").Value
    End Function

    ''' <summary>
    ''' The value of each result's channel in a result document.
    ''' </summary>
    Public Function Channels(output As String) As Dictionary(Of String, String)
        Dim doc = XDocument.Parse(output)
        Return doc.Root.Elements("result").ToDictionary(Function(r) r.Element("channel").Value, Function(r) r.Element("value").Value)
    End Function

    ''' <summary>
    ''' Waits until a stand-in server accepts connections on the port.
    ''' </summary>
    Public Sub WaitForPort(address As String, port As Integer)
        For i = 1 To 100
            Try
                Using client As New Net.Sockets.TcpClient(address, port)
                    Return
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

End Module

''' <summary>
''' Tests of a program that reaches its machines through the Windows host stand-in: a new empty
''' folder for the machines, deleted at the end, and runs with WINDOWS_HOSTS set to it.
''' </summary>
Public MustInherit Class HostsTests
    Implements IDisposable

    Protected ReadOnly Program As String
    Protected ReadOnly Hosts As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "hosts-" & Guid.NewGuid().ToString("N"))).FullName

    Protected Sub New(program As String)
        Me.Program = program
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Hosts, True)
    End Sub

    Protected Function Run(ParamArray arguments As String()) As Tuple(Of Integer, String)
        Return Sensor.Run(Program, arguments, New Dictionary(Of String, String) From {{"WINDOWS_HOSTS", Hosts}})
    End Function

    Protected Function ErrorText(ParamArray arguments As String()) As String
        Return Sensor.ErrorText(Run(arguments))
    End Function

End Class
