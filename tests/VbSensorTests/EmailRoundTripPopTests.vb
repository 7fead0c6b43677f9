''' <summary>
''' Needs the SMTP server that .ci/run starts: its port in SMTP_PORT, the messages it received in the
''' file SMTP_LOG.
''' </summary>
Public Class EmailRoundTripPopTests

    Private ReadOnly Program As String = Sensor.ProgramPath("EmailRoundTripPop", "EmailRoundTripPop.exe")
    ''' <summary>
    ''' Random id from 1000 to 999999. It goes to the program as -id and names the state file, so
    ''' tests running side by side do not share a state file.
    ''' </summary>
    Private ReadOnly SensorId As Integer = New Random().Next(1000, 1000000)

    Private Function Run(smtpPort As String, ParamArray more As String()) As Tuple(Of Integer, String)
        ' The SMTP port comes from the caller, and the extra arguments are appended after the
        ' fixed ones. The password is passed with its single quotes.
        Return Sensor.Run(Program, {"-to=roundtrip@example.org", "-fr=sensor@example.org", "-u=roundtrip", "-p='secret'", "-s=127.0.0.1", "-sp=" & smtpPort, "-id=" & SensorId}.Concat(more))
    End Function

    Private ReadOnly Property StateFile As String
        Get
            ' The state file sits next to the program and is named by the sensor id. The first run
            ' stores the GUID of the mail it sent there.
            Return Path.Combine(Path.GetDirectoryName(Program), String.Format("EmailRoundTripPop_{0}.log", SensorId))
        End Get
    End Property

    <Fact>
    Public Sub FirstRunSendsTheRoundtripMail()
        Dim run = Me.Run(Environment.GetEnvironmentVariable("SMTP_PORT"))
        Assert.Equal("0:First email send", run.Item2.Trim())
        Assert.Equal(0, run.Item1)
        Dim id = File.ReadAllText(StateFile)
        Assert.True(Guid.TryParse(id, Nothing))
        Dim received = File.ReadAllText(Environment.GetEnvironmentVariable("SMTP_LOG"))
        ' The SMTP log must show the sensor header with this id, followed by the round-trip header
        ' carrying the stored GUID. The quote and b' characters in the pattern match the way the
        ' log writes each header.
        Assert.Matches(String.Format("X-VELVIVELSensor: {0}'\s+b'X-EmailRoundTrip: {1}'", SensorId, id), received)
        File.Delete(StateFile)
    End Sub

    <Fact>
    Public Sub SecondRunStopsAtTheRefusedUnlock()
        ' A state file that already exists makes the program take its second-run path. The test
        ' then expects the unlock to be refused and the file to be left as it was.
        File.WriteAllText(StateFile, "6f1c2a9e-0d7b-4c55-9a61-3f2e8b7d4c10")
        Dim run = Me.Run(Environment.GetEnvironmentVariable("SMTP_PORT"))
        Assert.Equal("The component is locked: the unlock code was refused.", Sensor.ErrorText(run))
        Assert.Equal("6f1c2a9e-0d7b-4c55-9a61-3f2e8b7d4c10", File.ReadAllText(StateFile))
        File.Delete(StateFile)
    End Sub

    <Fact>
    Public Sub ShowsHelpWithoutServer()
        ' Without -s and -sp the program prints its usage and exits with 2.
        Dim help = Sensor.Run(Program, {"-to=roundtrip@example.org", "-fr=sensor@example.org", "-u=roundtrip", "-p=secret"})
        Assert.Equal(2, help.Item1)
        Assert.StartsWith("Usage: EmailRoundTripPop.exe -to=toaddress", help.Item2)
    End Sub

End Class
