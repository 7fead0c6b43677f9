''' <summary>
''' Runs PrintQueueMonitor against a hosts folder in which localhost has an Office queue (three jobs
''' and three faults) and a Labels queue (one job). The constructor writes these files before each
''' test, and HostsTests gives each instance its own folder and sets WINDOWS_HOSTS on every run. The
''' tests cover the queue listing, old-job counting, fault codes and their error levels, logging to
''' a file and to a PostgreSQL table, and the missing-queue and usage texts.
''' </summary>
Public Class PrintQueueMonitorTests
    Inherits HostsTests

    Public Sub New()
        MyBase.New(Sensor.ProgramPath("PrintQueueMonitor", "PrintQueueMonitor.exe"))
        Dim printers = Directory.CreateDirectory(Path.Combine(Hosts, "localhost", "printers")).FullName
        ' Each job line stores its submission time in UTC with a trailing Z, counted back by the
        ' given number of minutes from now.
        Dim job = Function(name As String, minutes As Integer) String.Format("Job={0}|{1:yyyy-MM-ddTHH:mm:ssZ}", name, Date.UtcNow.AddMinutes(-minutes))
        ' The Office jobs are 120, 2 and 90 minutes old. NoToner is among the faults, so the queue
        ' reports HasToner as False.
        File.WriteAllLines(Path.Combine(printers, "Office.queue"), {job("Invoice.pdf", 120), job("Letter.docx", 2), job("Report.xlsx", 90), "Faults=IsDoorOpened,IsPaperJammed,NoToner"})
        File.WriteAllLines(Path.Combine(printers, "Labels.queue"), {job("Label.zpl", 1)})
    End Sub

    <Fact>
    Public Sub ListsThePrintQueues()
        ' Labels comes before Office because the queue files are read in name order.
        Assert.Equal("Labels\Office", Run("/PS=localhost", "/L").Item2.Trim())
    End Sub

    <Fact>
    Public Sub CountsTheWaitingJobsAndNamesTheFaults()
        ' /MO is in minutes: the jobs of 120 and 90 minutes count, the one of 2 minutes doesn't.
        ' The faults are checked without /C too.
        Dim run = Me.Run("/PS=127.0.0.1", "/PQ=office", "/MO=60")
        Assert.Equal("2:There were 2 jobs in Print queue for more than 60 minutes in print queue  Active errors:CODE_1, CODE_7, CODE_13", run.Item2.Trim())
        Assert.Equal(1, run.Item1)
    End Sub

    <Fact>
    Public Sub CapsAndDefaultsTheErrorLevels()
        ' 9 is capped at 3 (error); "x" keeps the default 2; the 14th value is ignored.
        Dim run = Me.Run("/PS=localhost", "/PQ=Office", "/MO=60", "/C", "/EL=0,0,0,0,0,0,9,0,0,0,0,0,x,3")
        ' With code 1 set to level 0 it drops out of the text, and the run must end with exit code
        ' 2.
        Assert.Equal(2, run.Item1)
        Assert.EndsWith("Active errors:CODE_7, CODE_13", run.Item2.Trim())

        ' Here codes 1 and 13 are at level 0 and code 7 at 1: only CODE_7 stays in the text, and
        ' the run must end with exit code 0.
        run = Me.Run("/PS=localhost", "/PQ=Office", "/MO=60", "/C", "/EL=0,1,1,1,1,1,1,1,1,1,1,1,0")
        Assert.Equal(0, run.Item1)
        Assert.EndsWith("Active errors:CODE_7", run.Item2.Trim())
    End Sub

    <Fact>
    Public Sub LogsTheRunToFileAndDatabase()
        Dim logFile = Path.Combine(Hosts, "run.log")
        Dim connection = "Host=127.0.0.1;Database=sensors;Username=sensors;Password=sensors"
        ' The row count is read before and after the run, so exactly one new row must appear in
        ' sensor_runs.
        Dim before = Query("SELECT count(*) FROM sensor_runs")
        Dim run = Me.Run("/PS=localhost", "/PQ=Office", "/MO=3600", "/C", "/SL=" & logFile, "/CN=" & connection)
        Assert.Equal(1, run.Item1)
        Assert.Equal(CInt(before) + 1, CInt(Query("SELECT count(*) FROM sensor_runs")))
        ' psql with -tA prints one row with no header and fields joined by "|". It prints the
        ' comparison as "t".
        Dim row = Query("SELECT id, program, exit_code, ended >= started FROM sensor_runs ORDER BY id DESC LIMIT 1").Split("|"c)
        Assert.Equal({"PrintQueueMonitor", "1", "t"}, row.Skip(1))
        Dim lines = File.ReadAllLines(logFile)
        ' Both log lines must carry the id of the new database row, which ties the file entries to
        ' that run.
        Assert.EndsWith(String.Format("PrintQueueMonitor Run {0} started", row(0)), lines(0))
        Assert.EndsWith(String.Format("PrintQueueMonitor Run {0} ended with exit code 1", row(0)), lines(1))
    End Sub

    Private Function Query(sql As String) As String
        ' -t drops the headers and -A the alignment. The SQL sits inside double quotes on the
        ' command line, so it must not contain one.
        Dim info As New ProcessStartInfo("psql", "-h 127.0.0.1 -U sensors -d sensors -tAc """ & sql & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        ' Passing PGPASSWORD through the environment keeps psql from prompting for the password.
        info.EnvironmentVariables("PGPASSWORD") = "sensors"
        Using p = Process.Start(info)
            Return p.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    <Fact>
    Public Sub ReportsAMissingQueueAndShowsHelpWithoutServerOrQueue()
        ' A missing queue gives the "0:"-prefixed text, yet the run ends with exit code 2.
        Dim run = Me.Run("/PS=localhost", "/PQ=Plotter", "/MO=60")
        Assert.Equal("0:Print queue Plotter not found on Print Server localhost. Please verify the Print Queue Name and Print Server name", run.Item2.Trim())
        Assert.Equal(2, run.Item1)

        ' Each argument set lacks either /PS or /PQ, and both must show the usage with exit code
        ' 2.
        For Each arguments In {({"/PQ=Office", "/MO=60"}), ({"/PS=localhost", "/MO=60"})}
            run = Me.Run(arguments)
            Assert.Equal(2, run.Item1)
            Assert.StartsWith("Usage: PrintQueueMonitor.exe /PS=printserver", run.Item2)
        Next
    End Sub

End Class
