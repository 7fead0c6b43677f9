Public Class WSUSXMLTests
    Inherits HostsTests

    ' Where WSUSXML loads the WSUS API from, as the admin console installs it.
    Private ReadOnly ApiFolder As String = Path.Combine(FileIO.SpecialDirectories.ProgramFiles, "Update Services", "Api")

    Public Sub New()
        MyBase.New(Sensor.ProgramPath("WSUSXML", "WSUSXML.exe"))
        ' The API folder lies outside Hosts and is never deleted, so the copy must overwrite what
        ' an earlier test left there.
        Directory.CreateDirectory(ApiFolder)
        File.Copy(Sensor.ProgramPath("stubs/Microsoft.UpdateServices.Administration", "Microsoft.UpdateServices.Administration.dll"), Path.Combine(ApiFolder, "Microsoft.UpdateServices.Administration.dll"), True)
        Dim wsus = Directory.CreateDirectory(Path.Combine(Hosts, "localhost", "wsus")).FullName
        File.WriteAllLines(Path.Combine(wsus, "server.txt"), {"Port=8530"})
        ' Every count is distinct. Server errors (117) and stale approvals (116) are written in
        ' the opposite order to their values, so a swapped mapping shows up.
        File.WriteAllLines(Path.Combine(wsus, "status.txt"), {"ApprovedUpdateCount=101", "ComputersUpToDateCount=102", "ComputerTargetCount=103", "ComputerTargetsNeedingUpdatesCount=104", "ComputerTargetsWithUpdateErrorsCount=105", "CriticalOrSecurityUpdatesNotApprovedForInstallCount=106", "DeclinedUpdateCount=107", "ExpiredUpdateCount=108", "NotApprovedUpdateCount=109", "UpdateCount=110", "UpdatesNeededByComputersCount=111", "UpdatesNeedingFilesCount=112", "UpdatesUpToDateCount=113", "UpdatesWithClientErrorsCount=114", "UpdatesWithServerErrorsCount=117", "UpdatesWithStaleUpdateApprovalsCount=116"})
        Dim synced = Function(name As String, days As Integer) String.Format("{0}={1:yyyy-MM-dd HH:mm:ss}", name, Date.Now.AddDays(-days))
        ' The computers last synced 1, 10 and 40 days ago. Two of them are older than 7 days, and
        ' one is older than 30.
        File.WriteAllLines(Path.Combine(wsus, "computers.txt"), {synced("pc1", 1), synced("pc2", 10), synced("pc3", 40)})
        ' Of the three NotApproved updates, KB1 and KB4 have a nonzero second field. Updates Never
        ' Approved is expected to be 2.
        File.WriteAllLines(Path.Combine(wsus, "updates.txt"), {"KB1=NotApproved|2", "KB2=NotApproved|0", "KB3=Approved|4", "KB4=NotApproved|1"})
    End Sub

    <Fact>
    Public Sub WritesEveryStatisticAsAChannel()
        Dim run = Me.Run("-ws=localhost")
        Assert.Equal(0, run.Item1)
        Dim channels = Sensor.Channels(run.Item2)
        Assert.Equal(19, channels.Count)
        ' With no -d the window is 7 days: pc2 and pc3.
        Assert.Equal("2", channels("Computers Unreporting since (7 Days)"))
        Assert.Equal("101", channels("Updates Approved For Installation"))
        Assert.Equal("102", channels("Computers Up to date"))
        Assert.Equal("103", channels("Computers Registered"))
        Assert.Equal("104", channels("Computers That Need Updates"))
        Assert.Equal("105", channels("Computers With Updates Errors"))
        Assert.Equal("106", channels("Critical Or Security Updates Not Approved For Install"))
        Assert.Equal("107", channels("Declined Updates"))
        Assert.Equal("108", channels("Expired Updates"))
        Assert.Equal("109", channels("Not Approved Update Count"))
        Assert.Equal("110", channels("Updates"))
        Assert.Equal("111", channels("Updates Needed By Computers"))
        Assert.Equal("112", channels("Updates Needing Files"))
        Assert.Equal("113", channels("Updates Up To Date"))
        Assert.Equal("114", channels("Updates With Client Errors"))
        Assert.Equal("116", channels("Updates With Stale Update Approvals"))
        Assert.Equal("117", channels("Updates With Server Errors"))
        Assert.Equal("2", channels("Updates Never Approved"))
    End Sub

    <Fact>
    Public Sub SelectsOneChannelAndCountsUnreportingByDays()
        ' -c=3 must leave Computers Registered as the only channel.
        Dim channels = Sensor.Channels(Run("-ws=localhost", "-c=3").Item2)
        Assert.Equal({"Computers Registered"}, channels.Keys)
        ' The channel name carries the day count. Only pc3, at 40 days, is older than 30.
        channels = Sensor.Channels(Run("-ws=localhost", "-c=0", "-d=30").Item2)
        Assert.Equal("1", channels("Computers Unreporting since (30 Days)"))
        ' -pfc alone, without -ws, is expected to exit with 0.
        Assert.Equal(0, Run("-pfc").Item1)
    End Sub

    <Fact>
    Public Sub ReportsAMissingServiceAndAMissingConsole()
        ' server.txt gives 8530, so asking for 8531 finds no service.
        Assert.Equal("No WSUS webservice found on localhost at port 8531", ErrorText("-ws=localhost", "-wp=8531"))
        ' wsus01 has no folder under Hosts. The text names it without the leading backslashes and
        ' with the default port 8530.
        Assert.Equal("No WSUS webservice found on wsus01 at port 8530", ErrorText("-ws=\\wsus01"))

        ' Moving the folder away simulates a probe without the admin console. Finally moves it
        ' back so later tests still find the library.
        Directory.Move(ApiFolder, ApiFolder & ".away")
        Try
            Assert.Equal("This sensor requires the WSUS admin console to be installed on the probe device.", ErrorText("-ws=localhost"))
        Finally
            Directory.Move(ApiFolder & ".away", ApiFolder)
        End Try

        ' -d alone has no server, so the usage is shown with exit code 2.
        Dim help = Run("-d=3")
        Assert.Equal(2, help.Item1)
        Assert.StartsWith("Usage: WSUSXML.exe -ws=server", help.Item2)
    End Sub

End Class
