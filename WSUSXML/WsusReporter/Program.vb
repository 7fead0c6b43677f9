' Gathers summary counts from a WSUS server through its administration API and adds each one to an
' XML report. Main registers an assembly resolver, parses the command-line switches into
' module-level fields, checks for and loads the WSUS API assembly, then collects the statistics.
' Any exception raised during these steps is caught in Main and written to the log. The fields set
' during parsing are read later by GetWsusStatistics and ShouldStatBeCollected, so parsing must
' run first. A NetworkConnection wraps the statistics work when a SQL server is given, and one
' statistic can be picked by index or all of them written.
Imports System.Reflection
Imports Microsoft.UpdateServices.Administration
Imports System.Collections.ObjectModel

Namespace WsusReporter
Module Program

    ''' <summary>
    ''' The same Logger instance is handed to the ReportWriter below, so the program and the report
    ''' share one log.
    ''' </summary>
    Private PTFlog As New Logger()
    ''' <summary>
    ''' Collects the elements appended in GetWsusStatistics until WriteTroubleLog writes them out at
    ''' the end.
    ''' </summary>
    Private xmlReport As ReportWriter = New ReportWriter(PTFlog)
    Private sWSUSserver As String = String.Empty
    ''' <summary>
    ''' Stays 8530 unless a -prt switch is given.
    ''' </summary>
    Private iWSUSPort As Integer = 8530
    Private bUseSSL As Boolean = False
    Private sSQLServer As String = String.Empty
    Private sSQLDB As String = String.Empty
    ''' <summary>
    ''' -1 means every statistic is written; 0 to 18 selects only the block with that index.
    ''' </summary>
    Private iStatisticIndex As Integer = -1
    ''' <summary>
    ''' A computer whose last sync is at least this many days old counts as unreporting.
    ''' </summary>
    Private iDaysToConsiderComputerStale As Integer = 7

    <STAThread()>
    Public Sub Main()

        Try

            ' Registered before any other step so that, if the runtime cannot find an assembly
            ' this program references, CurrentDomain_AssemblyResolve can supply it from the Update
            ' Services API folder.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve

            ' Must run first, because the load and statistics steps read the fields it fills.
            ProcessCommandLineArgs()

            ' Throws FileNotFoundException when the DLL is absent. The catch below logs it, and no
            ' statistics are gathered.
            LoadWsusAssembly()

            GetWsusStatistics()

        Catch ex As IO.FileNotFoundException

            Notifier.WriteToLogFile(("File could not be found: " + ex.FileName + " .processing will stop."), PTFlog, False, False)

        Catch ex As System.Net.WebException

            ' Only a message containing "Unable to connect" gets the short server-and-port text;
            ' any other WebException is logged in full.
            If ex.Message.Contains("Unable to connect") Then
                Notifier.WriteToLogFile(String.Format("Unable to connect to the WSUS Server {0} at port {1}", sWSUSserver, iWSUSPort), PTFlog, False, False)
            Else
                Notifier.WriteToLogFile(ex, PTFlog, False)
            End If

        Catch ex As Exception

            ' Every other failure is logged, and Main then returns normally.
            Notifier.WriteToLogFile(ex, PTFlog, False)

        End Try

    End Sub

    Private Sub ProcessCommandLineArgs()
        Dim cArgs As ReadOnlyCollection(Of String) = My.Application.CommandLineArgs

        If cArgs Is Nothing Then
            ShowHelp()
        End If

        ' Each argument is tested against every switch form, so a repeated switch overwrites the
        ' earlier value.
        For Each s As String In cArgs

            ' Case-sensitive "-h" ends the process at once with exit code 0, so later arguments
            ' and the report are skipped.
            If s = "-h" Then ShowServerSyncReport()
            If s.ToLower() = "-ssl" Then
                bUseSSL = True
            End If


            ' The four-character prefix test is case-sensitive, and an argument of exactly four
            ' characters (such as a bare "-srv") is ignored. Example: "-srv=WSUS01" and
            ' "-srvWSUS01" both give "WSUS01".
            If s.Length > 4 Then

                Select Case s.Substring(0, 4)

                    Case "-srv", "-srv="
                        ' The "=" of the documented "-srv=name" form is not part of the value.
                        sWSUSserver = s.Substring(4).TrimStart("="c)
                    Case "-prt", "-prt="
                        ' TryParse writes into the field directly, so non-numeric text sets the
                        ' port to 0 rather than leaving 8530. "-prt=8531" gives 8531.
                        Integer.TryParse(s.Substring(4).TrimStart("="c), iWSUSPort)
                End Select
            End If

            If s.Length > 3 Then

                ' The prefix is lowercased, so "-DB=x" is accepted, but the value after it keeps
                ' its original case.
                Select Case s.ToLower.Substring(0, 3)

                    Case "-ss", "-ss="
                        ' "-ssl" starts with "-ss" too, and is no SQL server.
                        If s.ToLower() <> "-ssl" Then sSQLServer = s.Substring(3).TrimStart("="c)
                    Case "-db", "-db="
                        sSQLDB = s.Substring(3).TrimStart("="c)
                    Case "-ad", "-ad="
                        ' "-ad=30" sets 30 days. Non-numeric text gives 0, and then every computer
                        ' whose last sync is not in the future counts as unreporting.
                        Integer.TryParse(s.Substring(3).TrimStart("="c), iDaysToConsiderComputerStale)
                    Case "-ly", "-ly="
                        ' "-ly=5" writes only statistic 5. Non-numeric text gives 0, which selects
                        ' only statistic 0.
                        Integer.TryParse(s.Substring(3).TrimStart("="c), iStatisticIndex)
                End Select

            End If

        Next

        ' Records the raw arguments together with the parsed SQL server and database names.
        PTFlog.WriteToLogFile(cArgs, New String() {sSQLServer, sSQLDB})

        ' Help is written when no -srv value was supplied.
        If sWSUSserver = String.Empty Then

            ShowHelp()

        End If

        ' Strips a UNC-style or URL-style prefix, so "\\WSUS01" becomes "WSUS01".
        If (sWSUSserver.StartsWith("\\") Or sWSUSserver.StartsWith("//")) Then
            sWSUSserver = sWSUSserver.Substring(2)
        End If

        ' An index outside -1 to 18 falls back to -1, so "-ly=25" writes every statistic.
        If (iStatisticIndex < -1 OrElse iStatisticIndex > 18) Then
            iStatisticIndex = -1
        End If

        ' The database name is cleaned here, before GetWsusStatistics passes it to
        ' NetworkConnection.
        sSQLDB = Notifier.RemoveInvalidFileNameChars(sSQLDB)

    End Sub

    Private Sub ShowServerSyncReport()
        Environment.Exit(0)
    End Sub


    ''' <summary>
    ''' Using the .net wsus .api, gather the statistics for the report. 
    ''' 
    ''' </summary>
    ''' <remarks>we do not need computer level stats at this time.
    ''' Note that if the database is being deleted or reindexed, the results could be off</remarks>
    Private Sub GetWsusStatistics()

        ' Stays Nothing when no -ss switch was given, and that is checked again before
        ' EndOperations.
        Dim sqlprocessor As NetworkConnection = Nothing

        If sSQLServer <> String.Empty Then

            ' The SQL commands run before any WSUS query, and EndOperations is called only after
            ' the report elements are appended.
            sqlprocessor = New NetworkConnection(sSQLServer, sSQLDB)
            sqlprocessor.RunSQLCommands()

        End If

        ' Uses the parsed server, SSL flag and port. A connection failure surfaces in Main as a
        ' WebException.
        Dim updateServer As IUpdateServer = AdminProxy.GetUpdateServer(sWSUSserver, bUseSSL, iWSUSPort)

        ' One status snapshot supplies every count below except the unreporting and never-approved
        ' tallies.
        Dim status As UpdateServerStatus = updateServer.GetStatus()

        Dim computers As ComputerTargetCollection = updateServer.GetComputerTargets()
        Dim unreporting As Integer = 0

        For Each Computer As IComputerTarget In computers

            ' Age is measured against the local clock. A last sync 10 days ago with the default
            ' threshold of 7 gives 10 >= 7, so the computer is counted.
            Dim sinceLastSync As TimeSpan = DateTime.Now - Computer.LastSyncTime

            If sinceLastSync.TotalDays >= iDaysToConsiderComputerStale Then
                unreporting += 1
            End If

        Next

        Dim neverApproved As Integer = 0

        ' Limits the summaries to updates with stale approvals. Each such update with at least one
        ' computer not having it installed adds one to neverApproved.
        Dim scope As UpdateScope = New UpdateScope()
        scope.ApprovedStates = ApprovedStates.HasStaleUpdateApprovals
        For Each Update As IUpdateSummary In updateServer.GetSummariesPerUpdate(scope, New ComputerTargetScope())

            If Update.NotInstalledCount > 0 Then
                neverApproved += 1
            End If

        Next

        ' Each block below is gated by a fixed index, and elements land in the report in block
        ' order, not index order. The arguments after the value are the same fixed layout options
        ' for every statistic.
        If (ShouldStatBeCollected(1)) Then

            xmlReport.AppendXMLElement("Updates Approved For Installation", CStr(status.ApprovedUpdateCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If


        If (ShouldStatBeCollected(5)) Then

            xmlReport.AppendXMLElement("Xomputers with w Updates Errors", CStr(status.ComputerTargetsWithUpdateErrorsCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(4)) Then

            xmlReport.AppendXMLElement("Xomputers That Need updates", CStr(status.ComputerTargetsNeedingUpdatesCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(0)) Then

            ' The label carries the threshold, for example "(7 Days)" by default.
            xmlReport.AppendXMLElement(String.Format("Xomputers Unreporting since ({0} Days)", iDaysToConsiderComputerStale), CStr(unreporting), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(3)) Then

            xmlReport.AppendXMLElement("Computers Registered", CStr(status.ComputerTargetCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(2)) Then

            xmlReport.AppendXMLElement("Computers Up to date", CStr(status.ComputersUpToDateCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(7)) Then

            xmlReport.AppendXMLElement("Declined updates", CStr(status.DeclinedUpdateCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(8)) Then

            xmlReport.AppendXMLElement("Expired Updates", CStr(status.ExpiredUpdateCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(6)) Then

            xmlReport.AppendXMLElement("Critical Or Security Updates Not Approved For Install", CStr(status.CriticalOrSecurityUpdatesNotApprovedForInstallCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(9)) Then

            xmlReport.AppendXMLElement("Not Approved Update Count", CStr(status.NotApprovedUpdateCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(10)) Then

            xmlReport.AppendXMLElement("Updates", CStr(status.UpdateCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(18)) Then

            xmlReport.AppendXMLElement("Updates Never Approved", CStr(neverApproved), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(11)) Then

            xmlReport.AppendXMLElement("Updates Needed By Computers", CStr(status.UpdatesNeededByComputersCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(12)) Then

            xmlReport.AppendXMLElement("Updates Needing Files", CStr(status.UpdatesNeedingFilesCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(13)) Then

            xmlReport.AppendXMLElement("Updates Up To Date", CStr(status.UpdatesUpToDateCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(14)) Then

            xmlReport.AppendXMLElement("Updates With Client Errors", CStr(status.UpdatesWithClientErrorsCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If
        If (ShouldStatBeCollected(15)) Then

            xmlReport.AppendXMLElement("Updates With Revision Approvals Changed After Update Revision", CStr(status.UpdatesWithServerErrorsCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(16)) Then

            xmlReport.AppendXMLElement("Updates With Stale Update Approvals", CStr(status.UpdatesWithStaleUpdateApprovalsCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        If (ShouldStatBeCollected(17)) Then

            xmlReport.AppendXMLElement("Updates With Server Errors", CStr(status.UpdatesWithServerErrorsCount), True, ReportWriter.ReportColumn.Count, String.Empty, ReportWriter.ColumnGrouping.notset, ReportWriter.SortMode.notset, ReportWriter.FilterMode.notset, ReportWriter.SizeMode.Absolute, ReportWriter.SpacingMode.Normal, ReportWriter.PaddingMode.Normal, ReportWriter.BorderMode.None, ReportWriter.LayoutMode.Auto)

        End If

        ' Appended whatever statistics were selected, so it always marks the end of the gathered
        ' values.
        xmlReport.AppendXMLElement("End of Statistics Gathering")

        If sqlprocessor IsNot Nothing Then
            ' Closes the SQL work started before the WSUS queries.
            sqlprocessor.EndOperations()
        End If

        ' When the report holds only one element, "Complete Success" is inserted ahead of it at
        ' position 0.
        If xmlReport.GetElementCount() = 1 Then

            xmlReport.InsertXMLElement(0, "Complete Success")

        End If

        ' Written last, so it includes every element appended or inserted above.
        xmlReport.WriteTroubleLog()

    End Sub

    ''' <summary>
    ''' Allows the caller to only run selected statistics, which helps with error prone systems
    ''' or slow links when processing over the network.
    ''' </summary>
    ''' <param name="i">the statistic number that will be compared with those supplied in the argument list when the program is invoked.</param>
    ''' <returns>True when the statistic should be collected.</returns>
    Private Function ShouldStatBeCollected(ByVal i As Integer) As Boolean

        ' -1 matches every index; any other value matches exactly one. With iStatisticIndex = 3,
        ' the call with i = 3 returns True and the call with i = 4 returns False.
        If (iStatisticIndex = -1 OrElse iStatisticIndex = i) Then
            Return True
        End If

        Return False
    End Function

    Private Sub LoadWsusAssembly()
        ' The DLL is expected under Program Files in "Update Services\API".
        Dim asmPath As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.ProgramFiles, "Update Services\API\Microsoft.UpdateServices.Administration.dll")
        ' Checking first gives a FileNotFoundException that names the path, which Main writes to
        ' the log.
        If Not IO.File.Exists(asmPath) Then
            Throw New IO.FileNotFoundException("Could not find the assembly Microsoft.UpdateServices.Administration.dll", asmPath)
        End If
        Assembly.LoadFile(asmPath)
    End Sub

    Private Function CurrentDomain_AssemblyResolve(ByVal sender As Object, ByVal args As ResolveEventArgs) As Assembly
        PTFlog.WriteToLogFile("Attempting to resolve assembly: " & New AssemblyName(args.Name).Name, True)
        ' Only assemblies this program references are resolved. A request for any other name falls
        ' through to the end and returns Nothing.
        Dim assemblies As AssemblyName() = System.Reflection.Assembly.GetExecutingAssembly().GetReferencedAssemblies()
        For Each asm As AssemblyName In assemblies
            ' The simple name of the assembly asked for, without its version, culture and key.
            If (New AssemblyName(args.Name).Name = asm.Name) Then
                PTFlog.WriteToLogFile("Found matching assembly name", True)

                Dim apiFolder As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.ProgramFiles, "Update Services\API")
                If Not IO.Directory.Exists(apiFolder) Then
                    PTFlog.WriteToLogFile("Update Services API folder not found in " & apiFolder & ", this menu will not function correctly", True)
                    ' Thrown from inside the resolve event when the API folder is missing. The
                    ' failure then surfaces at the code that needed the assembly.
                    Throw New IO.FileNotFoundException("Directory doesn't exist")
                End If

                ' Loads "<Program Files>\Update Services\API\<simple name>.dll". Only the folder's
                ' existence is checked beforehand, not the file's.
                Return System.Reflection.Assembly.LoadFrom(String.Format("{0}\{1}.dll", apiFolder, asm.Name))

            End If

        Next
        ' Nothing tells the runtime this handler cannot supply the assembly.
        Return Nothing
    End Function

    ''' <summary>
    ''' Only writes the switch descriptions to the trouble log; it does not end the run.
    ''' </summary>
    Private Sub ShowHelp()
        'show the proper help text when the program is run without args
        Dim helptext As New List(Of String)

        helptext.Add("   -srv= or -srv  WSUS Server name")
        helptext.Add(" ex: -srv=WSUSSever01 ")
        helptext.Add("   -prt= or -prt  WSUS Server port")
        helptext.Add(" Default is 8530 ")
        helptext.Add("   -ssl  Indicates that ssl will be used to connect to the WSUS Server")
        helptext.Add("   -ss= or -ss  WSUS Database server name")
        helptext.Add(" Default is not to use the database")
        helptext.Add("   -db=  or -db")
        helptext.Add(" Port used to access SQL database on the WSUS server")
        helptext.Add(" Default is the default SQL port")

        Notifier.WriteTroubleLog("WSUSXML command line arguments", helptext, PTFlog, "velvivel 3rd party")
    End Sub

End Module
End Namespace
