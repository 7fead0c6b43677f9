''' <summary>
''' Runs ScheduledTaskXML against hosts folders for localhost and server7 (version 6.1) and server5
''' (version 5.2). Machine writes os.txt and services.txt and creates tasks\Reports. Task writes a
''' .job file with the last run time in local time, the result and any extra lines. The tests cover
''' task listing with and without hidden tasks, last run and exit code on both machines, the error
''' texts for disabled, never-run and missing tasks, and a stopped Remote Registry service.
''' </summary>
Public Class ScheduledTaskXMLTests
    Inherits HostsTests

    Public Sub New()
        MyBase.New(Sensor.ProgramPath("ScheduledTaskXML", "ScheduledTaskXML.exe"))
        Machine("localhost", "6.1.7601", "")
        Machine("server5", "5.2.3790", "RemoteRegistry=Running")
        Machine("server7", "6.1.7601", "RemoteRegistry=Stopped")
        ' Backup ran 90 minutes ago with result 3.
        Task("localhost", "Backup", Date.Now.AddMinutes(-90), 3)
        ' Indexer is hidden, so it is listed only when -h is given.
        Task("localhost", "Indexer", Date.Now.AddMinutes(-5), 0, "Hidden=True")
        Task("localhost", "Reports/Weekly", Date.Now.AddDays(-7), 0, "Enabled=False")
        File.WriteAllText(Path.Combine(Hosts, "localhost", "tasks", "Reports", "Yearly.job"), "Enabled=True")
        Task("server5", "Cleanup", Date.Now.AddMinutes(-30), 2)
    End Sub

    Private Sub Machine(name As String, version As String, services As String)
        Directory.CreateDirectory(Path.Combine(Hosts, name, "tasks", "Reports"))
        File.WriteAllText(Path.Combine(Hosts, name, "os.txt"), "Name=Windows|C:\Windows" & vbLf & "Version=" & version)
        File.WriteAllText(Path.Combine(Hosts, name, "services.txt"), services)
    End Sub

    Private Sub Task(machine As String, name As String, lastRun As Date, result As Integer, Optional extra As String = "")
        ' The extra line follows a line feed. With no extra text the file simply ends in a line
        ' feed.
        File.WriteAllText(Path.Combine(Hosts, machine, "tasks", name & ".job"), String.Format("LastRunTime={0:yyyy-MM-dd HH:mm:ss}{1}LastTaskResult={2}{1}{3}", lastRun, vbLf, result, extra))
    End Sub

    <Fact>
    Public Sub ListsTheTasksOfEveryFolder()
        ' Hidden Indexer is left out. The root tasks come before those of the Reports folder.
        Assert.Equal("\Backup,\Reports\Weekly,\Reports\Yearly", Run("-c=localhost", "-l").Item2.Trim())
    End Sub

    <Fact>
    Public Sub ReportsLastRunAndExitCodeThroughVersion2()
        Dim run = Me.Run("-c=127.0.0.1", "-t=\Backup")
        Assert.Equal(0, run.Item1)
        Dim channels = Sensor.Channels(run.Item2)
        ' 90 minutes is 5400 seconds; the upper bound of 5460 leaves 60 seconds for the run
        ' itself.
        Assert.InRange(CInt(channels("LastRun")), 5400, 5460)
        Assert.Equal("3", channels("ExitCode"))
        Assert.Equal("90:Last run 90 minutes ago.", XDocument.Parse(run.Item2).Root.Element("text").Value)
    End Sub

    <Fact>
    Public Sub ReportsLastRunAndExitCodeThroughVersion1()
        ' On server5 the listing gives the bare name Cleanup. The task is then read with the \\
        ' form of the computer and the .job suffix.
        Assert.Equal("Cleanup", Run("-c=server5", "-l").Item2.Trim())
        Dim channels = Sensor.Channels(Run("-c=\\server5", "-t=\Cleanup.job").Item2)
        ' 30 minutes is 1800 seconds, with 60 seconds of slack.
        Assert.InRange(CInt(channels("LastRun")), 1800, 1860)
        Assert.Equal("2", channels("ExitCode"))
    End Sub

    <Fact>
    Public Sub ReportsTheTaskStatesAndTheRemoteRegistry()
        Assert.Equal("Task '\Reports\Weekly' is disabled.", ErrorText("-c=localhost", "-t=\Reports\Weekly"))
        Assert.Equal("Task '\Reports\Yearly' has never run.", ErrorText("-c=localhost", "-t=\Reports\Yearly"))
        Assert.Equal("Task '\Reports\Monthly' not found on host localhost.", ErrorText("-c=localhost", "-t=\Reports\Monthly"))
        ' server5 has no Weekly task; its Reports folder is empty.
        Assert.Equal("Task 'Weekly' not found on host server5.", ErrorText("-c=server5", "-t=Weekly"))
        ' On server7 even listing stops at the stopped RemoteRegistry service, and the message
        ' names its status.
        Assert.Equal("Remote Registry Service is not running. Status: Stopped", ErrorText("-c=server7", "-l"))
    End Sub

    <Fact>
    Public Sub ListsHiddenTasksOnlyWithH()
        Assert.Equal("\Backup,\Indexer,\Reports\Weekly,\Reports\Yearly", Run("-c=localhost", "-l", "-h").Item2.Trim())
        ' Reading a hidden task by its path works without -h.
        Assert.Equal(0, Run("-c=localhost", "-t=\Indexer").Item1)
    End Sub

    <Fact>
    Public Sub ShowsHelpWithoutComputerOrTask()
        ' One argument set lacks -c and the other lacks -t.
        For Each arguments In {({"-t=\Backup"}), ({"-c=localhost"})}
            Dim run = Me.Run(arguments)
            Assert.Equal(2, run.Item1)
            Assert.StartsWith("Usage: ScheduledTaskXML.exe -c=computer -t=taskname", run.Item2)
        Next
    End Sub

End Class
