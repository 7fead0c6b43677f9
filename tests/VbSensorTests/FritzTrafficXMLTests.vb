Public Class FritzTrafficXMLTests

    Private ReadOnly Program As String = Sensor.ProgramPath("FritzTrafficXML", "FritzTrafficXML.exe")

    <Fact>
    Public Sub ReadsBothCountersFromTheRouter()
        Using router = Sensor.Start(Sensor.ProgramPath("stubs/FritzBox", "FritzBox.exe"), {})
            Try
                ' Tries to connect up to 100 times, 100 ms apart, and returns quietly if the port
                ' never opens.
                Sensor.WaitForPort("127.0.0.1", 49000)
                Dim first = Sensor.Run(Program, {"-c=127.0.0.1"})
                Dim second = Sensor.Run(Program, {"-c=127.0.0.1"})
                Assert.Equal(0, first.Item1)
                Dim channels = Sensor.Channels(first.Item2)
                Assert.Equal("1500000", channels("Traffic out"))
                Assert.Equal("4200000", channels("Traffic in"))
                ' The second run must report exactly twice the first counters (1500000 to 3000000,
                ' 4200000 to 8400000) and mark its channels with the Difference mode.
                channels = Sensor.Channels(second.Item2)
                Assert.Equal("3000000", channels("Traffic out"))
                Assert.Equal("8400000", channels("Traffic in"))
                Assert.Contains("<mode>Difference</mode>", second.Item2)
            Finally
                router.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ShowsHelpWithoutHostAndErrorWhenNothingAnswers()
        Dim help = Sensor.Run(Program, {"-c="})
        Assert.Equal(2, help.Item1)
        Assert.Contains("Usage: FritzTrafficXML.exe -c=IP", help.Item2)

        Dim unanswered = Sensor.Run(Program, {"-c=127.0.0.2"})
        Assert.Equal(2, unanswered.Item1)
        Dim doc = XDocument.Parse(unanswered.Item2)
        Assert.Equal("1", doc.Root.Element("error").Value)
        Assert.NotEmpty(doc.Root.Element("text").Value)
    End Sub

End Class
