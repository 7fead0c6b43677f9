' Reads a WSUS server's statistics through the WSUS administration API and writes them as count
' channels through XMLReturn for a custom sensor. Main first hooks assembly resolution so the API
' libraries load from the Update Services Api folder. It then calls GetCommandLineInput, which
' fills the module fields that GetValue reads to connect and to pick channels. GetValue gathers
' the server status, counts unreporting computers and unapproved updates still needed, and writes
' one channel per selected index. An error from any step ends in Globals.HandleError, with missing
' API libraries and 404 responses given their own messages.
Imports System.Xml
Imports CustomSensors
Imports Microsoft.UpdateServices.Administration
Imports System.IO
Imports System.Reflection
Imports System.Net
Namespace WSUSXML
Module MainMod
    Const AdminConsoleNotInstalled As String = "This sensor requires the WSUS admin console to be installed on the probe device."

    ''' <summary>
    ''' Shared output buffer that GetValue fills and writes once at the end.
    ''' </summary>
    Dim XML As XMLReturn = New XMLReturn
    Dim _server As String = ""
    Dim _port As Integer = 8530
    Dim _ssl As Boolean = False
    Dim _user As String = ""
    Dim _password As String = ""
    ''' <summary>
    ''' The value -1 means every channel; 0 to 18 selects a single one.
    ''' </summary>
    Dim _channel As Integer = -1
    Dim _days As Integer = 7

    Sub Main()
        Try
            'Setup the resolve eventhandler so that the wsus assemblies will be found.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveEventHandler

            GetCommandLineInput()
            ' GetValue is where the WSUS types are first used, so their assemblies are resolved
            ' only after the handler above is in place.
            GetValue()
        Catch fe As System.IO.FileNotFoundException
            ' Raised by ResolveEventHandler when the Api folder is absent, or by the load itself
            ' when a referenced dll is not in that folder.
            Globals.HandleError(AdminConsoleNotInstalled, False)
        Catch we As System.Net.WebException
            ' The 404 case is recognised only from the message text; any other web error is
            ' reported unchanged.
            If we.Message.Contains("404") Then
                Globals.HandleError(String.Format("No WSUS webservice found on {0} at port {1}", _server, _port), False)
            Else
                Globals.HandleError(we)
            End If
        Catch ex As Exception
            Globals.HandleError(ex)
        End Try
    End Sub

    Private Sub GetCommandLineInput()
        Dim CommandLineArgs As Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Application.CommandLineArgs
        If CommandLineArgs Is Nothing Then ShowHelp()

        ' Arguments may come in any order, and a later repeat overrides an earlier one. The -ws
        ' and -wp prefixes match case-sensitively, while the three-character prefixes match after
        ' lowercasing; values always keep their case.
        For Each argument As String In CommandLineArgs
            ' The -pfc switch ends the process with exit code 0 as soon as it is seen, so later
            ' arguments are never read.
            If argument = "-pfc" Then PreFlichtCheck()

            If argument.ToLower = "-ssl" Then _ssl = True

            ' Requiring more than 4 characters skips a bare prefix such as -ws= that has no value.
            If argument.Length > 4 Then
                Select Case argument.Substring(0, 4)
                    Case "-ws:", "-ws=" : _server = argument.Substring(4)
                    ' A value that does not parse, such as -wp=abc, leaves the port at 0 rather
                    ' than 8530.
                    Case "-wp:", "-wp=" : Integer.TryParse(argument.Substring(4), _port)
                End Select
            End If

            If argument.Length > 3 Then
                Select Case argument.ToLower.Substring(0, 3)
                    Case "-u:", "-u=" : _user = argument.Substring(3)
                    Case "-p:", "-p=" : _password = argument.Substring(3)
                    ' The same holds here: -d=x sets _days to 0, so every computer counts as
                    ' unreporting.
                    Case "-d:", "-d=" : Integer.TryParse(argument.Substring(3), _days)
                    Case "-c:", "-c=" : Integer.TryParse(argument.Substring(3), _channel)
                End Select
            End If
        Next
        If _server = "" Then ShowHelp()
        ' A UNC-style name such as \\wsus01 becomes wsus01.
        If _server.StartsWith("\\") Or _server.StartsWith("//") Then _server = _server.Substring(2)
        ' A channel outside 0 to 18, the index range of GetValue's arrays, falls back to -1,
        ' meaning all channels.
        If _channel < -1 OrElse _channel > 18 Then _channel = -1
        _password = Globals.FormatString(_password)

    End Sub

    Private Sub PreFlichtCheck()
        'I see no value in a pre-flight check for now...
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' Example: with -c=5 only index 5 passes; with no -c every index passes.
    ''' </summary>
    Private Function addchannel(ByVal index As Integer) As Boolean
        If _channel = -1 Then Return True
        If _channel = index Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Writes each WSUS statistic that addchannel lets through as a channel, numbered as the
    ''' statistics of the WSUS report: 0 the computers that have not reported for _days days, 1 to
    ''' 17 the server's status counts, 18 the updates never approved that a computer still needs.
    ''' </summary>
    Private Sub GetValue()
        Dim updateServer As IUpdateServer = AdminProxy.GetUpdateServer(_server, _ssl, _port)
        Dim status As UpdateServerStatus = updateServer.GetStatus()

        ' A computer last synced _days days ago or earlier counts as unreporting.
        Dim unreporting As Integer = 0
        For Each computer As IComputerTarget In updateServer.GetComputerTargets()
            ' Example: with _days at 7, a computer last synced 8.2 days ago gives 8.2 and counts,
            ' while one synced 6.9 days ago does not.
            If (DateTime.Now - computer.LastSyncTime).TotalDays >= _days Then unreporting += 1
        Next

        Dim scope As New UpdateScope()
        scope.ApprovedStates = ApprovedStates.NotApproved
        Dim neverApproved As Integer = 0
        ' A ComputerTargetScope with no filters set is used, so an unapproved update counts once
        ' if any computer in that scope has not installed it.
        For Each update As IUpdateSummary In updateServer.GetSummariesPerUpdate(scope, New ComputerTargetScope())
            If update.NotInstalledCount > 0 Then neverApproved += 1
        Next

        ' The names and values arrays are parallel, and each index is also the channel number. An
        ' entry that is added or moved must change in both arrays and stay within the range that
        ' GetCommandLineInput clamps -c to.
        Dim names() As String = {String.Format("Computers Unreporting since ({0} Days)", _days), "Updates Approved For Installation", "Computers Up to date", "Computers Registered", "Computers That Need Updates", "Computers With Updates Errors", "Critical Or Security Updates Not Approved For Install", "Declined Updates", "Expired Updates", "Not Approved Update Count", "Updates", "Updates Needed By Computers", "Updates Needing Files", "Updates Up To Date", "Updates With Client Errors", "Updates With Revision Approvals Changed After Update Revision", "Updates With Stale Update Approvals", "Updates With Server Errors", "Updates Never Approved"}
        Dim values() As Integer = {unreporting, status.ApprovedUpdateCount, status.ComputersUpToDateCount, status.ComputerTargetCount, status.ComputerTargetsNeedingUpdatesCount, status.ComputerTargetsWithUpdateErrorsCount, status.CriticalOrSecurityUpdatesNotApprovedForInstallCount, status.DeclinedUpdateCount, status.ExpiredUpdateCount, status.NotApprovedUpdateCount, status.UpdateCount, status.UpdatesNeededByComputersCount, status.UpdatesNeedingFilesCount, status.UpdatesUpToDateCount, status.UpdatesWithClientErrorsCount, status.UpdatesWithServerErrorsCount, status.UpdatesWithStaleUpdateApprovalsCount, status.UpdatesWithServerErrorsCount, neverApproved}

        For index As Integer = 0 To names.Length - 1
            If addchannel(index) Then
                XML.AddValue(names(index), values(index).ToString(), True, XMLReturn.eUnit.Count, XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No)
            End If
        Next
        XML.SetText(String.Format("WSUS statistics of {0}", _server))
        ' Output is written once, after every selected channel and the message text have been
        ' added.
        XML.WriteValues()
    End Sub

    Private Function ResolveEventHandler(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As Assembly
        For Each refAssemblyName In Assembly.GetExecutingAssembly().GetReferencedAssemblies()
            ' Only assemblies this program references are redirected to the API folder. Any other
            ' name returns Nothing, so normal load failure applies.
            ' The simple name of the assembly asked for, without its version and key.
            If New AssemblyName(args.Name).Name = refAssemblyName.Name Then
                ' The dll is looked for as its simple name plus .dll inside Update Services\Api
                ' under Program Files. A missing folder raises the admin console message that Main
                ' catches.
                Dim apiDir = Path.Combine(My.Computer.FileSystem.SpecialDirectories.ProgramFiles, "Update Services\Api")
                If Directory.Exists(apiDir) = False Then Throw New System.IO.FileNotFoundException(AdminConsoleNotInstalled)
                Return Assembly.LoadFrom(String.Format("{0}\{1}.dll", apiDir, refAssemblyName.Name))
            End If
        Next
        Return Nothing
    End Function

    Private Sub ShowHelp()
        Dim list As New List(Of String)
        list.Add("-ws=   The name or IP of your WSUS 3.0 server.")
        list.Add("-wp=   Optional, the portnumber of your WSUS server.")
        list.Add(".      (default = port 8530)")
        list.Add("-ssl   Optional, use a secure connection to your WSUS server.")
        list.Add("-c=    Optional, the channel to return the value for.")
        list.Add(".      (Used for backward compatibility only.)")
        list.Add("-d=    Optional, the number of days to report on.")
        list.Add(".      (default = 7 days.)")
        list.Add("-u=    Optional domain\user to connect to your WSUS server.")
        list.Add("-p=    Optional password or passhash * to connect to your WSUS server.")

        ' The usage line leaves out -c, which the list marks as kept for backward compatibility
        ' only.
        Globals.ShowHelp("-ws=server [-wp=port] [-ssl] [-d=days] [-u=domain\user] [-p=password]", list, "WSUS statistics.")
    End Sub

End Module
End Namespace
