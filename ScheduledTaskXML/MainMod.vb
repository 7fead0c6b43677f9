' Checks one scheduled task on a local or remote Windows machine and reports the seconds since its
' last run and its last exit code as sensor XML, or prints the paths of all tasks as one
' comma-separated line. Main parses the arguments, optionally impersonates the given account,
' checks the remote registry service for remote targets, and then GetValue compares the OS major
' versions of this machine and the target to choose the V2 Task Scheduler COM API or the V1 job
' collection. The parsed options live in module fields that every later step reads, so
' GetCommandLineInput must run first; it also turns _computer into the "\\name" form that the
' later steps expect. Any exception goes to the shared error handler, and impersonation is ended
' in Finally.
Imports CustomSensors

Namespace ScheduledTaskXML
Module MainMod

	''' <summary>
	''' When true, debugOutput writes nothing, so console output holds only the sensor result.
	''' </summary>
	Private _runByService As Boolean = CustomSensors.Globals.RunByService
	Private XML As New CustomSensors.XMLReturn

	Private _service As String = "RemoteRegistry"
	Private _user As String = ""
	Private _password As String = ""
	Private _computer As String = ""
	''' <summary>
	''' Keeps the computer name as typed, for error messages. _computer gets a "\\" prefix and may
	''' be set to Nothing in GetValueV2.
	''' </summary>
	Private _orgComputer As String = "localhost"
	Private _task As String = ""
	Private _localOSVersion As Integer = 0
	Private _remoteOSVersion As Integer = 0
    Private _listTasks As Boolean = False
    Private _showHiddenTasks As Boolean = False
    ''' <summary>
    ''' Filled by GetValueV2 and GetSubFolders. It is cleared at the start of each V2 run.
    ''' </summary>
    Private _TaskSubFolders As New List(Of TaskScheduler.ITaskFolder)

	Sub Main()
		Dim impersonator As Impersonate.AliasAccount = Nothing
		Try
			GetCommandLineInput()

			' Impersonation starts only when a user is given, and the Finally block ends it even
			' when a later step throws.
			If _user.Trim.Length > 0 Then
				impersonator = New Impersonate.AliasAccount(_user, _password)
				impersonator.BeginImpersonation()
			End If

			isServiceRunning()
			GetValue()
		Catch ex As Exception
			CustomSensors.Globals.HandleError(ex, False)
		Finally
			If impersonator IsNot Nothing Then impersonator.EndImpersonation()
		End Try
	End Sub

	Private Sub GetCommandLineInput()
		Dim args As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Application.CommandLineArgs
		If args Is Nothing Then ShowHelp()

		For Each p As String In args
			' Two-character switches must match exactly, so "-lx" is ignored rather than treated
			' as "-l".
			If p.Length = 2 Then
				Select Case p
					Case "-l"
						_listTasks = True
                    Case "-h"
                        _showHiddenTasks = True
                End Select
            End If
            ' A value option needs at least one character after its prefix, so "-c=" alone is
            ' ignored. For example, "-c=srv01" gives Substring(3) = "srv01".
            If p.Length > 3 Then
                Select Case p.Substring(0, 3)
                    Case "-u:", "-u="
                        _user = p.Substring(3)
                    Case "-p:", "-p="
                        _password = p.Substring(3)
                    Case "-c:", "-c="
                        _computer = p.Substring(3)
                        _orgComputer = p.Substring(3)
                    Case "-t:", "-t="
                        _task = p.Substring(3)
                End Select
            End If
        Next

        ' And binds tighter than OrElse, so help is shown when the computer is empty, or when the
        ' task is empty and -l is absent. Listing still needs -c.
        If _computer = "" OrElse _task = "" AndAlso Not _listTasks Then
            ShowHelp()
        End If

        _password = Globals.FormatString(_password)

		' Leading backslashes are removed and exactly two are added back, so "\\\srv01" and
		' "srv01" both become "\\srv01". An empty name becomes "\\", which later code treats as
		' the local machine.
		While _computer.StartsWith("\")
			_computer = _computer.Substring(1)
		End While
		_computer = "\\" + _computer
	End Sub


	Private Sub debugOutput(ByVal s As String, Optional LF As Boolean = True)
		If _runByService Then Exit Sub
		' In list mode, debug text is suppressed so stdout carries only the comma-separated list.
		If _listTasks Then Exit Sub

		If LF Then Console.WriteLine(s) Else Console.Write(s)
	End Sub


	Private Sub isServiceRunning()
		' The service check runs only for remote targets. ServiceController takes the bare host
		' name, so the "\\" prefix is removed.
		If _computer = "\\" OrElse Globals.IsLocalIpAddress(_computer) Then Exit Sub

		debugOutput("Check if Remote Registry Service is running.", True)
		Dim sc As New System.ServiceProcess.ServiceController(_service, _computer.Replace("\\", ""))
		If sc.Status <> System.ServiceProcess.ServiceControllerStatus.Running Then
			Throw New ApplicationException(String.Format("Remote Registry Service is not running. Status: {0}", sc.Status.ToString))
		End If
		debugOutput("Remote Registry Service is running.", True)
	End Sub

	Private Sub GetValue()
		debugOutput("Determine local OS major version... ", False)
		_localOSVersion = Environment.OSVersion.Version.Major()
		debugOutput(_localOSVersion.ToString, True)

		debugOutput("Determine remote OS major version... ", False)
		_remoteOSVersion = GetRemoteOS()
		debugOutput(_remoteOSVersion.ToString, True)


		' Local 5 with remote 5 uses V1, and local 5 with remote above 5 is refused. A local
		' version above 5 uses V1 for a remote 5 and V2 for a remote above 5. Any version below 5
		' is unsupported. For example, local 10 with remote 6 uses GetValueV2.
		Select Case _localOSVersion
			Case 5
				Select Case _remoteOSVersion
					Case 5
						GetValueV1()
					Case Is > 5
						Throw New Exception("This sensor cannot target a Vista/2008/Win7 machine from a XP/2003 probe.")
					Case Else
						Throw New Exception("Target OS is not supported.")
				End Select
			Case Is > 5
				Select Case _remoteOSVersion
					Case 5
						GetValueV1()
					Case Is > 5
						GetValueV2()
					Case Else
						Throw New Exception("Target OS is not supported.")
				End Select
			Case Else
				Throw New Exception("Probe OS is not supported.")
		End Select
	End Sub

	Private Function GetRemoteOS() As Integer
		Dim conOptions As New Management.ConnectionOptions
		If _user.Length > 0 Then
			conOptions.Username = _user
			conOptions.Password = _password
			conOptions.Impersonation = Management.ImpersonationLevel.Impersonate
		End If

		Dim scope As New System.Management.ManagementScope(_computer + "\root\cimv2", conOptions)
		' If connecting with the supplied credentials raises a ManagementException, one retry is
		' made with the current, possibly impersonated, identity. A second failure propagates.
		Try
			scope.Connect()
		Catch ex As Management.ManagementException
			scope = New System.Management.ManagementScope(_computer + "\root\cimv2")
			scope.Connect()
		End Try

		Dim query As New System.Management.ObjectQuery("select * from win32_OperatingSystem")
		Dim searcher As New System.Management.ManagementObjectSearcher(scope, query)

		Dim Name As String = ""
		Dim Version As String = ""
		' The last returned object wins. A version such as "6.1.7601" yields 6; if nothing is
		' returned, CInt("") throws.
		For Each queryObj As Management.ManagementObject In searcher.Get()
			Name = CStr(queryObj("Name")).Split("|"c)(0).Trim
			Version = CStr(queryObj("Version"))
		Next
		Return CInt(Version.Split("."c)(0))
	End Function

	''' <summary>
	''' Depth-first recursion appends every descendant folder to _TaskSubFolders after the folder
	''' that was passed in.
	''' </summary>
	Private Sub GetSubFolders(ByVal folder As TaskScheduler.ITaskFolder)
		For Each subFolder As TaskScheduler.ITaskFolder In folder.GetFolders(0)
            _TaskSubFolders.Add(subFolder)
            GetSubFolders(subFolder)
		Next
	End Sub

	Private Sub GetValueV2()
		debugOutput("Using Scheduled Task V2", True)
		Dim taskService As New TaskScheduler.TaskSchedulerClass
		' Passing Nothing to Connect targets the local machine, so local names and addresses are
		' cleared first.
		If _computer = "\\" OrElse Globals.IsLocalIpAddress(_computer) Then _computer = Nothing
		taskService.Connect(_computer, Nothing, Nothing, Nothing)

        _TaskSubFolders.Clear()
        If _listTasks Then
            ' List mode starts at the root folder and adds every descendant. A lookup searches
            ' only the task's parent folder, so "\Backup\Nightly" searches "\Backup".
            _TaskSubFolders.Add(taskService.GetFolder(""))
            GetSubFolders(_TaskSubFolders(0))
        Else
            _TaskSubFolders.Add(taskService.GetFolder(IO.Path.GetDirectoryName(_task)))
        End If

		Dim TaskListFlags As Integer = 0
        ' Flag 1 includes hidden tasks. It is always set for a single-task lookup so a hidden task
        ' can still be found, and set for listing only with -h.
        If _showHiddenTasks OrElse Not _listTasks Then TaskListFlags = 1

        Dim tasks As New List(Of TaskScheduler.IRegisteredTaskCollection)

        For Each taskFolder In _TaskSubFolders
            tasks.Add(taskFolder.GetTasks(TaskListFlags))
        Next

		debugOutput("", True)


		If _listTasks Then
			Dim taskNames As New List(Of String)
            For Each foundTasks In tasks
                For Each item As TaskScheduler.IRegisteredTask In foundTasks
                    ' Commas inside paths become ";;" so the comma-joined output can still be
                    ' split back into paths.
                    taskNames.Add(item.Path.Replace(",", ";;"))
                Next
            Next
			Console.WriteLine(String.Join(",", taskNames.ToArray))
		Else
			Dim objTask As TaskScheduler.IRegisteredTask = Nothing

            For Each foundTasks In tasks
                For Each item As TaskScheduler.IRegisteredTask In foundTasks
                    ' The whole path is compared without regard to case, so _task must include the
                    ' folder and the leading backslash, as in "\Backup\Nightly".
                    If item.Path.ToLower = _task.ToLower Then
                        objTask = item
                        Exit For
                    End If
                Next
            Next

            If objTask Is Nothing Then Throw New ApplicationException(String.Format("Task '{0}' not found on host {1}.", _task, _orgComputer))
            Dim CurrentError As String = ""
            Dim exitCode As Integer = 0

            If objTask IsNot Nothing Then
                Try
                    ' Reading LastTaskResult may throw. Its message is kept and raised only after
                    ' the disabled and never-run checks, so those two errors take precedence.
                    exitCode = objTask.LastTaskResult
                Catch ex As Exception
                    CurrentError = ex.Message
                End Try
            End If

            Select Case True
                Case Not objTask.Enabled : Throw New ApplicationException(String.Format("Task '{0}' is disabled.", _task))
                ' A last run time more than ten calendar years before the current year counts as
                ' never run.
                Case objTask.LastRunTime.Year < (Date.Now.Year - 10) : Throw New ApplicationException(String.Format("Task '{0}' has never run.", _task))
                Case CurrentError.Length > 0 : Throw New ApplicationException(CurrentError)
            End Select

            ' LastRun is reported in seconds, while the text below uses rounded minutes; for
            ' example, 95 seconds gives 2.
            XML.AddValue("LastRun", CInt((Date.Now - objTask.LastRunTime).TotalSeconds), True, XMLReturn.eUnit.TimeSeconds, "", XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No, XMLReturn.eDecimalMode.NotSet)
            XML.AddValue("ExitCode", exitCode.ToString, True, XMLReturn.eUnit.Count, "", XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No, XMLReturn.eDecimalMode.NotSet)
            XML.SetText(String.Format("{0}:Last run {0} minutes ago.", CInt((Date.Now - objTask.LastRunTime).TotalMinutes)))
            XML.WriteValues()
        End If
    End Sub

    Private Sub GetValueV1()
        debugOutput("Using Scheduled Task V1", True)
        debugOutput("", True)

        ' The V1 collection enumerates task names as strings that include the ".job" extension.
        Dim objTaskCollection As New Edanmo.TaskScheduler.TaskCollection

        ' TargetComputer is set only for remote hosts, in "\\name" form. Otherwise the collection
        ' reads the local machine.
        If _computer <> "\\" AndAlso Not Globals.IsLocalIpAddress(_computer) Then objTaskCollection.TargetComputer = _computer

        If _listTasks Then
            Dim taskNames As New List(Of String)
            For Each item As String In objTaskCollection
                taskNames.Add(item.Replace(".job", "").Replace(",", ";;"))
            Next
            Console.WriteLine(String.Join(",", taskNames.ToArray))
        Else
            Dim tasknameFound As Boolean = False
            ' V1 task names have no folder path, so a leading backslash is removed; "\Backup" then
            ' matches "Backup.job".
            If _task.StartsWith("\") Then _task = _task.Substring(1)

            For Each tn As String In objTaskCollection
                ' Both sides drop ".job" and are lowercased, so "backup" and "Backup.job" match.
                If tn.ToLower.Replace(".job", "") = _task.ToLower.Replace(".job", "") Then
                    tasknameFound = True
                    Exit For
                End If
            Next
            If Not tasknameFound Then Throw New ApplicationException(String.Format("Task '{0}' not found on host {1}.", _task, _orgComputer))

            ' Item receives _task as typed, with any leading backslash removed and ".job" left as
            ' given.
            Dim objTask As Edanmo.TaskScheduler.Task = objTaskCollection.Item(_task)
            Dim CurrentError As String = ""
            Dim exitCode As Integer = 0

            If objTask IsNot Nothing Then
                Try
                    exitCode = objTask.ExitCode
                Catch ex As Exception
                    CurrentError = ex.Message
                End Try
            End If

            Select Case True
                Case objTask Is Nothing : Throw New ApplicationException(String.Format("Task '{0}' not found on host {1}.", _task, _orgComputer))
                ' Disabled is one bit in the Flags mask, so it is tested with And rather than
                ' equality.
                Case (objTask.Flags And Edanmo.TaskScheduler.Task.TaskFlags.Disabled) <> 0 : Throw New ApplicationException(String.Format("Task '{0}' is disabled.", _task))
                Case objTask.LastRunTime.Year < (Date.Now.Year - 10) : Throw New ApplicationException(String.Format("Task '{0}' has never run.", _task))
                Case CurrentError.Length > 0 : Throw New ApplicationException(CurrentError)
            End Select

            XML.AddValue("LastRun", CInt((Date.Now - objTask.LastRunTime).TotalSeconds), True, XMLReturn.eUnit.TimeSeconds, "", XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No, XMLReturn.eDecimalMode.NotSet)
            XML.AddValue("ExitCode", exitCode.ToString, True, XMLReturn.eUnit.Count, "", XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No, XMLReturn.eDecimalMode.NotSet)
            XML.SetText(String.Format("{0}:Last run {0} minutes ago.", CInt((Date.Now - objTask.LastRunTime).TotalMinutes)))
            XML.WriteValues()
            ' The task object is released only after the XML has been written. An earlier throw
            ' skips this line.
            If objTask IsNot Nothing Then objTask.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Help text for the -c, -t, -u, -p and -h options. Globals.ShowHelp prints it with the usage
    ''' line and a description of the result.
    ''' </summary>
    Private Sub ShowHelp()
        Dim lstArguments As New List(Of String)
        lstArguments.Add("-c=   The ip-address or hostname of the computer running the task.")
        lstArguments.Add("-t=   The name of the task.")
        lstArguments.Add("-u=   Optional Domain\Username.")
        lstArguments.Add("-p=   Optional Password or PassHash *.")
        lstArguments.Add("-h    Optional include hidden tasks")
        Globals.ShowHelp("-c=computer -t=taskname [-u=username] [-p=password|passhash] [-h]", lstArguments, "The number of minutes since the last run of the task.")
    End Sub

End Module
End Namespace
