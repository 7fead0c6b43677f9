' Command-line check of one print queue on a print server: it counts jobs that have waited longer
' than a set number of minutes and lists which hardware conditions are flagged. Main parses the
' arguments into module-level fields and opens a ServerSession log if a connection string was
' given. It then either lists every queue on the server or runs the scan. The scan finds the named
' queue, counts stale jobs and calls PrintQueueErrors, which raises the shared piErrorLevel field.
' The scan reads that field afterwards to pick the reported severity, so PrintQueueErrors must run
' first.
Imports System.IO
Imports System.Printing

Module PrintQueueChecker

    Private poLogger As StatusLog = New StatusLog()
    ''' <summary>
    ''' Positions here line up with liErrorCodeLevel and with the Case indices in PrintQueueErrors,
    ''' so index 0 pairs with the door-open check and index 12 with the no-toner check.
    ''' </summary>
    Private lsErrorCodes() As String = {"CODE_1", "CODE_2", "CODE_3", "CODE_4", "CODE_5", "CODE_6", "CODE_7", "CODE_8", "CODE_9", "CODE_10", _
                                        "CODE_11", "CODE_12", "CODE_13"}
    ''' <summary>
    ''' Severity per condition, from 0 to 3, overwritten by the /EL option; a level of 0 keeps the
    ''' condition out of the report entirely.
    ''' </summary>
    Private liErrorCodeLevel() As Integer = {2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2}

    Private psConnectionString As String = String.Empty
    Private psLogFile As String = String.Empty
    Private psPrintServer As String = String.Empty
    Private psPrintServerName As String = String.Empty
    Private psPrintQueue As String = String.Empty
    Private piMinutesOffline As Integer = 0
    Private pbScanAllPrintQueues As Boolean = False
    Private pbListAllPrinters As Boolean = False
    ''' <summary>
    ''' Highest severity among the active conditions; only PrintQueueErrors raises it, and
    ''' PerformPrintQueueScan maps it to a report severity.
    ''' </summary>
    Private piErrorLevel As Integer = 0

    <STAThread()> _
    Public Sub Main()

        Dim loLogger As ServerSession = Nothing

        Try
            ParseCommandLine()

            ' loLogger stays Nothing when no connection string was given, which is why the Finally
            ' block tests it before calling EndLog.
            If psConnectionString.Trim().Length > 0 Then
                loLogger = New ServerSession(psConnectionString, psLogFile)
                loLogger.StartLog()
            End If

            If pbListAllPrinters = True Then
                ListAllPrintQueues()
            Else
                PerformPrintQueueScan()
            End If

        Catch ex As Exception
            ' Any exception from parsing, queue lookup or scanning, including the queue-not-found
            ' error, is reported here through the module's StatusLog.
            Reporter.LogError(ex, poLogger, False)
        Finally
            If Not loLogger Is Nothing Then
                loLogger.EndLog()
            End If
        End Try

    End Sub

    Private Sub ParseCommandLine()

        Dim myArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Application.CommandLineArgs

        If myArgs Is Nothing Then
            ' no arguments passed from scheduler need to enter args manually
            DisplayCommandLineOptions()
        End If

        ' The two-letter switches /C and /L match only in upper case, while the longer options
        ' accept an all-upper or all-lower prefix.
        For Each lsArg As String In myArgs

            'handle 2 character command line parameters
            If lsArg.Length() = 2 Then
                Select Case lsArg
                    Case "/C"
                        pbScanAllPrintQueues = True
                    Case "/L"
                        pbListAllPrinters = True
                End Select
            End If

            ' For these options the value starts after the separator at index 3, so "/PQ=Laser1"
            ' gives "Laser1"; /SL keeps the separator, and the value is passed through
            ' Reporter.LeftTrimChar after the loop.
            If lsArg.Length() > 3 Then
                Select Case lsArg.Substring(0, 3)
                    Case "/CN", "/cn"
                        psConnectionString = lsArg.Substring(4)
                    Case "/SL", "/sl"
                        psLogFile = lsArg.Substring(3)
                    Case "/PS", "/ps"
                        ' The value follows the "=" (or ":") after the option's name.
                        psPrintServer = lsArg.Substring(4)
                        psPrintServerName = lsArg.Substring(4)
                        'psPrintServer needs to be preceeded with \\ check done below
                    Case "/PQ", "/pq"
                        psPrintQueue = lsArg.Substring(4)
                    Case "/MO", "/mo"
                        ' A non-numeric value leaves piMinutesOffline at 0, and then every job
                        ' submitted before now counts as waiting too long.
                        If IsNumeric(lsArg.Substring(4)) Then
                            piMinutesOffline = CInt(lsArg.Substring(4))
                        End If
                End Select
            End If

            If lsArg.Length > 4 Then

                Select Case lsArg.Substring(0, 4)
                    Case "/EL=", "/el="
                        ' For example, "/EL=0,3,5" sets levels 0, 3 and 3 for the first three
                        ' conditions; the 5 is capped at 3, and entries that are not integers
                        ' leave the default of 2.
                        Dim lsErrorList As String = lsArg.Substring(4)
                        Dim laErrorCodeSeverity() As String = lsErrorList.Split(","c)
                        Dim liValue As Integer

                        ' The upper bound is the shorter of the two lists, so extra values are
                        ' ignored and a short list changes only the leading conditions.
                        For liIndex As Integer = 0 To Math.Min(laErrorCodeSeverity.Length - 1, liErrorCodeLevel.Length - 1)
                            If Integer.TryParse(laErrorCodeSeverity(liIndex), liValue) = True Then
                                liErrorCodeLevel(liIndex) = Math.Min(liValue, 3)  ' if too large value
                            End If
                        Next
                End Select
            End If

        Next

        poLogger.AddItem(myArgs, New String() {psConnectionString, psLogFile})

        ' first 2 parameters are must have
        If psPrintServer = String.Empty OrElse psPrintQueue = String.Empty And Not pbListAllPrinters Then
            DisplayCommandLineOptions()
        End If

        psLogFile = Reporter.LeftTrimChar(psLogFile)

        ' add \\ prefix
        If psPrintServer.StartsWith("\\") = False Then
            ' "PRN01" becomes "\\PRN01"; psPrintServerName keeps the form as typed for use in
            ' messages.
            psPrintServer = "\\" + psPrintServer
        End If

        ' checks for valid ip address
        If Reporter.IsIP(psPrintServer) Then
            ' When Reporter.IsIP accepts the prefixed value, the server path is set to Nothing
            ' before any connection is made.
            psPrintServer = Nothing
        End If


    End Sub

    Private Function GetPrintServer(ByVal asPrintServer As String) As PrintServer
        Try
            ' The connection uses the module field psPrintServer prepared by ParseCommandLine.
            Return New PrintServer(psPrintServer)
        Catch ex As Exception
            ' One specific HRESULT becomes an AccessViolationException that names the server;
            ' every other failure is rethrown unchanged.
            If Runtime.InteropServices.Marshal.GetHRForException(ex) = -2147023095 Then
                Throw New AccessViolationException("Access to Print Server Denied " + psPrintServer)
            End If

            Throw

        End Try

    End Function

    Private Sub ListAllPrintQueues()

        Dim loPrintQueueNames As New List(Of String)

        For Each pq As PrintQueue In GetPrintServer(psPrintServer).GetPrintQueues()
            ' Backslashes inside names become "|" so that a backslash can separate the joined
            ' names, e.g. queues "A" and "B\C" print as "A\B|C".
            loPrintQueueNames.Add(pq.Name.Replace("\", "|"))
        Next

        Console.WriteLine(String.Join("\", loPrintQueueNames.ToArray()))
    End Sub

    Private Sub PerformPrintQueueScan()

        Dim liJobsOffline As Integer = 0
        Dim lbValidPrintQueue As Boolean = False
        Dim lsActiveErrors As String = String.Empty

        poLogger.AddItem("Sc.(59)++Performing Print Queue scan", True)

        For Each oPrintQueue As PrintQueue In GetPrintServer(psPrintServer).GetPrintQueues()
            poLogger.AddItem(String.Format("Checking item {0}", oPrintQueue.Name), True)

            ' The match ignores case, so "laser1" finds a queue named "Laser1".
            If oPrintQueue.Name.ToLower() = psPrintQueue.ToLower() Then
                poLogger.AddItem("   Item is valid print queue", True)

                ' Refresh can throw exception if the print queue is offline
                Try
                    ' Errors are swallowed so that the job count and status checks still run for a
                    ' queue that is offline.
                    oPrintQueue.Refresh()
                Catch ex As Exception

                End Try

                lbValidPrintQueue = True

                For Each oJob As PrintSystemJobInfo In oPrintQueue.GetPrintJobInfoCollection()
                    poLogger.AddItem(String.Format("   Job:{0}", oJob.JobName), True)
                    ' The submit time is converted to local time before it is compared with
                    ' DateTime.Now. With 15 minutes, a job submitted at 10:00 is counted at 10:20
                    ' because 10:15 is earlier.
                    Dim llTimeSubmitted As DateTime = System.TimeZone.CurrentTimeZone.ToLocalTime(oJob.TimeJobSubmitted)
                    If llTimeSubmitted.AddMinutes(piMinutesOffline) < DateTime.Now Then
                        liJobsOffline = liJobsOffline + 1
                    End If
                Next

                ' This call must come before the severity selection below, because it is what
                ' raises piErrorLevel.
                lsActiveErrors = PrintQueueErrors(oPrintQueue)

                ' only scan 1 print queue
                If pbScanAllPrintQueues = False Then
                    Exit For
                End If
                Exit For
            End If
        Next

        ' This exception reaches the handler in Main, and the message shows the server name as
        ' typed rather than the prefixed path.
        If lbValidPrintQueue = False Then
            Throw New ApplicationException(String.Format("Print queue {0} not found on Print Server {1}. Please verify the Print Queue Name and Print Server name", psPrintQueue, psPrintServerName))
        End If


        Dim lsErrorText As String = String.Format("There were {0} jobs in Print queue for more than {1} minutes{2}", liJobsOffline, piMinutesOffline, lsActiveErrors)

        If piMinutesOffline > 0 Then
            lsErrorText = String.Format("There were {0} jobs in Print queue for more than {1} minutes in print queue {2}", liJobsOffline, piMinutesOffline, lsActiveErrors)
        End If

        ' Levels 0 and 1 leave the result Ok, 2 gives Warning and 3 gives system_error; /EL
        ' parsing caps levels at 3.
        Dim loResultCode As Reporter.ReportSeverity = Reporter.ReportSeverity.Ok

        Select Case piErrorLevel
            Case 0, 1
            Case 2
                loResultCode = Reporter.ReportSeverity.Warning
            Case 3
                loResultCode = Reporter.ReportSeverity.system_error
        End Select

        Reporter.LogError(liJobsOffline, lsErrorText, loResultCode, False, poLogger)

    End Sub

    Private Function PrintQueueErrors(ByVal oPrintQueue As PrintQueue) As String
        Dim loErrors As New List(Of String)
        Dim lbError As Boolean = False

        ' Each index reads one status property, and every index assigns lbError, so no value
        ' carries over from the previous condition.
        For liIndex As Integer = 0 To liErrorCodeLevel.Length - 1
            Select Case liIndex
                Case 0
                    lbError = oPrintQueue.IsDoorOpened
                Case 1
                    lbError = oPrintQueue.IsManualFeedRequired
                Case 2
                    lbError = oPrintQueue.NeedUserIntervention
                Case 3
                    lbError = oPrintQueue.IsOffline
                Case 4
                    lbError = oPrintQueue.IsOutOfMemory
                Case 5
                    lbError = oPrintQueue.IsOutOfPaper
                Case 6
                    lbError = oPrintQueue.IsPaperJammed
                Case 7
                    lbError = oPrintQueue.HasPaperProblem
                Case 8
                    lbError = oPrintQueue.IsPaused
                Case 9
                    lbError = oPrintQueue.IsInError
                Case 10
                    lbError = oPrintQueue.IsNotAvailable
                Case 11
                    lbError = oPrintQueue.IsTonerLow
                Case 12
                    ' The flag is inverted, so the condition is active when the queue reports no
                    ' toner.
                    lbError = oPrintQueue.HasToner = False
            End Select

            ' If the door is open at level 1 and the queue is out of paper at level 3,
            ' piErrorLevel becomes 3 and the text is " Active errors:CODE_1, CODE_6".
            If lbError = True AndAlso liErrorCodeLevel(liIndex) > 0 Then
                piErrorLevel = Math.Max(piErrorLevel, liErrorCodeLevel(liIndex))
                loErrors.Add(lsErrorCodes(liIndex))
            End If
        Next

        If loErrors.Count = 0 Then
            Return String.Empty
        End If

        ' returns string containing list of active error codes to display
        Return " Active errors:" + String.Join(", ", loErrors.ToArray)
    End Function

    ''' <summary>
    ''' The usage text goes out through Reporter.LogError; nothing here stops the program, so
    ''' control returns to the caller.
    ''' </summary>
    Private Sub DisplayCommandLineOptions()
        Dim lsOptions As New List(Of String)
        lsOptions.Add("Mandatory")
        lsOptions.Add("/PS=<PrintServerName> Name of Print Server")
        lsOptions.Add("/PQ=<PrintQueueName> Name of Print Queue")
        lsOptions.Add("/MO=<Integer> Minutes Offline = Number of minutes jobs are in queue")
        lsOptions.Add("")
        lsOptions.Add("Optional")
        lsOptions.Add("/C (performs a scan of all print queues only valid combined with /PS")
        lsOptions.Add("/SL=<Path And Filename> (logs details to file and database if connection string supplied")
        lsOptions.Add("/CN=<ConnectionString> Must be supplied if /SL is supplied")
        lsOptions.Add("/L will display list of all print queues for the supplied print server and exit")
        lsOptions.Add("/EL=<ValueList> Default 2,2,2,2,2,2,2,2,2,2,2,2,2 (0 = disabled, 1 = log entry only, 2 = Warning, 3 = Error)")

        Reporter.LogError("Sc.(124)++Invalid number of arguments supplied.", lsOptions, poLogger, "PrintQueueMain.0c")
    End Sub

End Module
