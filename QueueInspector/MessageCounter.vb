' Counts the messages in one message queue on a local or remote machine, or lists that machine's
' queues, or sends test messages to one queue, as the command-line switches select. Main parses
' the arguments into module fields and begins impersonation when a user name is given. It then
' checks that a service is running locally and, for a named remote server, there too, and runs
' exactly one of the three actions. Settings pass between methods only through the shared module
' fields, so ParseCommandLine and ResolveServerName must run before anything reads ServerName,
' QueueName or QueueType. With no age limit, the count first tries a WMI query and falls back to
' walking the queue with an enumerator.
Imports System
Imports System.Collections.Generic
Imports System.Messaging
Imports System.ServiceProcess
Imports System.Collections.ObjectModel

Module MessageCounter

    ''' <summary>
    ''' Collects progress entries from most steps and is passed to Reporter for errors, help and the
    ''' final result.
    ''' </summary>
    Private Logger As StatusLog = New StatusLog()

    ''' <summary>
    ''' Empty means Main starts no impersonation and QueryWmiCount connects without explicit
    ''' credentials. ParseCommandLine also resets it to empty when it equals one fixed value.
    ''' </summary>
    Private UserName As String = String.Empty
    Private Password As String = String.Empty
    Private QueueType As String = p.ev(-1264684932)
    Private QueueName As String = String.Empty
    ''' <summary>
    ''' ServerName is what the queue and WMI calls use. RemoteServer keeps the name as typed for the
    ''' remote service check. ResolveServerName may rewrite ServerName but leaves RemoteServer as
    ''' typed.
    ''' </summary>
    Private ServerName As String = p.ev(-1264684946)
    Private RemoteServer As String = p.ev(-1264684946)
    ''' <summary>
    ''' Minimum age in minutes for a message to be counted. Zero counts every message, and it is the
    ''' only value that lets ReportMessageCount try WMI first.
    ''' </summary>
    Private AgeMinutes As Integer = 0

    Private ListQueuesOnly As Boolean = False
    Private SendTestMessagesOnly As Boolean = False

    ''' <summary>
    ''' Module-level and never reset, so it keeps growing across CountMessages calls. The timing log
    ''' in ReportMessageCount reports it.
    ''' </summary>
    Private _messagesSeen As Integer = 0

    <STAThread()>
    Public Sub Main()
        Dim impersonator As AliasAccount = Nothing
        ' impersonator is created only when a user name was given. Finally calls EndImpersonation
        ' on it even when a later step throws.
        Try
            ParseCommandLine()
            If UserName.Trim.Length > 0 Then
                impersonator = New AliasAccount(UserName, Password)
                impersonator.BeginImpersonation()
            End If
            CheckServiceStatus()
            Dim selected As Boolean = True
            ' ListQueuesOnly takes precedence: when both flags are set, only the queue list is
            ' printed.
            If selected = ListQueuesOnly Then
                PrintQueueList()
            ElseIf selected = SendTestMessagesOnly Then
                SendTestMessages()
            Else
                ReportMessageCount()
            End If
        Catch ex As Exception
            Reporter.LogError(ex, Logger, True)
        Finally
            If impersonator IsNot Nothing Then
                impersonator.EndImpersonation()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each argument is matched by its length. One longer than four characters is tested against
    ''' the four-character prefixes and also the three-character ones, one longer than three against
    ''' the three-character ones, and one of exactly two against the standalone switches. A repeated
    ''' option overwrites the earlier value, so the last one wins.
    ''' </summary>
    Private Sub ParseCommandLine()
        Dim arguments As ReadOnlyCollection(Of String) = My.Application.CommandLineArgs
        If (arguments Is Nothing) Then
            ShowHelp()
        End If

        Dim argument As String
        Dim prefix4 As String
        Dim prefix3 As String
        Dim switchArgument As String
        For Each argument In arguments
            If (argument.Length > 4) Then
                prefix4 = argument.Substring(0, 4)
                If (prefix4 = p.ev(-1264685026)) OrElse (prefix4 = p.ev(-1264685035)) Then
                    QueueName = argument.Substring(4)
                ElseIf (prefix4 = p.ev(-1264685056)) OrElse (prefix4 = p.ev(-1264684993)) Then
                    QueueType = argument.Substring(4)
                End If
            End If
            If (argument.Length > 3) Then
                prefix3 = argument.Substring(0, 3)
                If (prefix3 = p.ev(-1264685014)) OrElse (prefix3 = p.ev(-1264685024)) Then
                    UserName = argument.Substring(3)
                ElseIf (prefix3 = p.ev(-1264684834)) OrElse (prefix3 = p.ev(-1264684844)) Then
                    Password = argument.Substring(3)
                ElseIf (prefix3 = p.ev(-1264684862)) OrElse (prefix3 = p.ev(-1264684805)) Then
                    ServerName = argument.Substring(3)
                ElseIf (prefix3 = p.ev(-1264684815)) OrElse (prefix3 = p.ev(-1264684817)) Then
                    ' CInt throws on a non-numeric value, and the exception reaches the catch in
                    ' Main, which ends the run.
                    AgeMinutes = CInt(argument.Substring(3))
                End If
            End If
            If (argument.Length = 2) Then
                switchArgument = argument
                If (switchArgument = p.ev(-1264684827)) Then
                    ListQueuesOnly = True
                ElseIf (switchArgument = p.ev(-1264684910)) Then
                    SendTestMessagesOnly = True
                End If
            End If
        Next
        ' Logged while UserName and Password still hold their values as typed, before the reset
        ' and the Reporter.bx call below.
        Logger.AddItem(arguments, New String() {UserName, Password})
        If (UserName = p.ev(-1264684917)) Then
            UserName = String.Empty
        End If
        ' A queue name is required unless only the queue list is wanted.
        If ((QueueName = String.Empty) AndAlso Not (ListQueuesOnly)) Then
            ShowHelp()
        End If
        Password = Reporter.bx(Password)
        ' Runs last so it works on the final ServerName taken from the arguments.
        ResolveServerName()
    End Sub

    ''' <summary>
    ''' RemoteServer keeps the original value. When Reporter.IsIP accepts it, ServerName becomes the
    ''' fixed value that CheckServiceStatus tests for. Otherwise a string that IPAddress.TryParse
    ''' accepts is reverse-resolved and cut to its first label, so a host entry of db01.corp.local
    ''' yields db01. Any other name is kept as given.
    ''' </summary>
    Private Sub ResolveServerName()
        RemoteServer = ServerName
        If Reporter.IsIP(ServerName) Then
            ServerName = p.ev(-1264681396)
        Else
            Dim address As System.Net.IPAddress = Nothing
            If System.Net.IPAddress.TryParse(ServerName, address) Then
                Dim fullName As String = System.Net.Dns.GetHostEntry(address).HostName
                Dim separators() As Char = {"."c}
                ServerName = fullName.Split(separators)(0)
            End If
        End If
    End Sub

    Private Sub CheckServiceStatus()
        If Not ListQueuesOnly Then
            Logger.AddItem(p.ev(-1264684924), True)
        End If

        ' The local check comes first. A service that is not running raises an exception carrying
        ' its status, which Main logs.
        Dim controller As ServiceController = New ServiceController(p.ev(-1264684736))
        If (controller.Status <> ServiceControllerStatus.Running) Then
            Throw New Exception(String.Format(p.ev(-1264684673), controller.Status.ToString))
        End If
        If Not ListQueuesOnly Then
            Logger.AddItem(p.ev(-1264684744), True)
        End If
        If Not ListQueuesOnly Then
            Logger.AddItem(p.ev(-1264684593), True)
        End If
        ' The remote check is skipped when ServerName holds the fallback value or Reporter.IsIP
        ' accepts it.
        If (ServerName <> p.ev(-1264681396)) AndAlso Not Reporter.IsIP(ServerName) Then
            ' Checks against RemoteServer, the name as typed, not the possibly shortened
            ' ServerName.
            controller = New ServiceController(p.ev(-1264684736), RemoteServer)
            If (controller.Status <> ServiceControllerStatus.Running) Then
                Throw New Exception(String.Format(p.ev(-1264684672), RemoteServer))
            End If
            If Not ListQueuesOnly Then
                Logger.AddItem(String.Format(p.ev(-1264683435), RemoteServer), True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' QueueType, compared in upper case, picks public or private queues, and any value other than
    ''' the one tested falls through to private. It throws when no queue matches, so callers never
    ''' get an empty path.
    ''' </summary>
    Private Function GetQueuePath() As String
        Dim queueArray() As MessageQueue
        If (QueueType.ToUpper = p.ev(-1264683494)) Then
            Logger.AddItem(p.ev(-1264683497), True)
            queueArray = MessageQueue.GetPublicQueuesByMachine(ServerName)
        Else
            Logger.AddItem(p.ev(-1264683468), True)
            queueArray = MessageQueue.GetPrivateQueuesByMachine(ServerName)
        End If
        Dim str As String = String.Empty

        Dim queue As MessageQueue
        For Each queue In queueArray
            ' The first queue whose name ends with QueueName wins. EndsWith is case-sensitive,
            ' and a short name can match the tail of a longer one.
            If queue.QueueName.EndsWith(QueueName) Then
                Logger.AddItem(p.ev(-1264683318), True)
                str = queue.Path
                Exit For
            End If
        Next
        If (str = String.Empty) Then
            Throw New Exception(p.ev(-1264683274))
        End If
        Return str
    End Function

    ''' <summary>
    ''' Each lookup sits in its own Try, so if one fails the other's names still print, with a fixed
    ''' entry between the two groups. Each name is cut to its last backslash segment. Any occurrence
    ''' of the join separator inside a name is replaced, so the separator only marks boundaries
    ''' between names.
    ''' </summary>
    Private Sub PrintQueueList()
        Dim names As List(Of String) = New List(Of String)
        Try
            Dim queues As MessageQueue() = MessageQueue.GetPublicQueuesByMachine(ServerName)
            Dim queue As MessageQueue
            For Each queue In queues
                Dim parts As String() = queue.QueueName.Split("\"c)
                names.Add(parts(parts.Length - 1).Replace(p.ev(-1264681694), p.ev(-1264683386)))
            Next
        Catch e1 As Exception
        End Try
        names.Add(p.ev(-1264683329))
        Try
            Dim queues As MessageQueue() = MessageQueue.GetPrivateQueuesByMachine(ServerName)
            Dim queue As MessageQueue
            For Each queue In queues
                Dim parts As String() = queue.QueueName.Split("\"c)
                names.Add(parts(parts.Length - 1).Replace(p.ev(-1264681694), p.ev(-1264683386)))
            Next
        Catch e2 As Exception
        End Try

        Console.WriteLine(String.Join(p.ev(-1264681694), names.ToArray))
    End Sub

    ''' <summary>
    ''' Once the WMI query returns without throwing, flag is set even if TryParse fails, and
    ''' messageCount then stays 0 with no fallback. Only a thrown exception or a nonzero AgeMinutes
    ''' leads to enumerating the queue.
    ''' </summary>
    Private Sub ReportMessageCount()

        Dim messageCount As Integer = 0
        Dim dateTime1 As DateTime = DateTime.Now
        Dim flag As Boolean = False
        If (AgeMinutes = 0) Then
            Logger.AddItem(p.ev(-1264683337), True)
            Try
                Integer.TryParse(QueryWmiCount(), messageCount)
                flag = True
            Catch exception1 As Exception
                Logger.AddItem(p.ev(-1264683353), True)
            End Try
        End If

        If Not (flag) Then
            Logger.AddItem(p.ev(-1264683185), True)
            ' Using closes the queue after the count, and when the count fails.
            Using queue As New MessageQueue(GetQueuePath, QueueAccessMode.Peek)
                ' SetAll makes the enumerator load every message property, including the
                ' ArrivedTime that CountMessages reads.
                queue.MessageReadPropertyFilter.SetAll()

                messageCount = CountMessages(queue)
            End Using
            ' Elapsed seconds are measured from dateTime1, set before the WMI attempt, so time
            ' spent on a failed WMI query is included.
            Logger.AddItem(String.Format(p.ev(-1264683168), _messagesSeen, (DateTime.Now - dateTime1).TotalSeconds), True)
        End If
        Reporter.LogError(messageCount, p.ev(-1264681510), Reporter.ReportSeverity.Ok, False, Logger)
    End Sub

    Private Sub SendTestMessages()
        ' Using closes the queue when a send fails too.
        Using queue As New MessageQueue(GetQueuePath, QueueAccessMode.SendAndReceive)
            Logger.AddItem(p.ev(-1264683215), True)
            ' Recoverable makes MSMQ store each message on disk so it survives a restart of the
            ' service.
            queue.DefaultPropertiesToSend.Recoverable = True
            ' Sends ten messages, each with the same body and label.
            For index As Integer = 1 To 10
                queue.Send(p.ev(-1264683060), p.ev(-1264683011))
            Next
            queue.Close()
        End Using
    End Sub

    Private Function QueryWmiCount() As String
        ' Takes the third colon-separated field of the queue path. A path with fewer than two
        ' colons makes the index throw, and ReportMessageCount then falls back to enumeration.
        Dim queuePath As String = GetQueuePath.Split(New Char() {":"c})(2)
        Dim connectionOptions As New System.Management.ConnectionOptions
        If (UserName.Length > 0) Then
            connectionOptions.Username = UserName
            connectionOptions.Password = Password
            connectionOptions.Impersonation = System.Management.ImpersonationLevel.Impersonate
        End If
        Dim scope As System.Management.ManagementScope = New System.Management.ManagementScope(p.ev(-1264681323) & ServerName & p.ev(-1264683028), connectionOptions)
        Try
            ' If connecting with the given credentials raises a ManagementException, it retries
            ' once with the current identity. A second failure propagates.
            scope.Connect()
        Catch ex As System.Management.ManagementException
            scope = New System.Management.ManagementScope(p.ev(-1264681323) & ServerName & p.ev(-1264683028))
            scope.Connect()
        End Try
        Dim AllServices As New System.Management.ObjectQuery(p.ev(-1264683118))
        Dim searcher As New System.Management.ManagementObjectSearcher(scope, AllServices)
        ' Both sides of the comparison are lowercased and use backslashes, so case and slash
        ' direction do not affect the match.
        Dim comparedPath As String = queuePath.ToLower.Replace("/"c, "\"c)
        Logger.AddItem(String.Format(p.ev(-1264683943), comparedPath), True)
        For Each queryObj As System.Management.ManagementObject In searcher.Get
            Logger.AddItem(CStr(queryObj(p.ev(-1264683921))).ToLower.Replace("/"c, "\"c), True)
            ' The first object whose name matches supplies the count, and the loop stops there.
            If CStr(queryObj(p.ev(-1264683921))).ToLower.Replace("/"c, "\"c) = comparedPath Then
                Logger.AddItem(p.ev(-1264684006), True)
                Return CStr(queryObj(p.ev(-1264684010)))
            End If
        Next
        Logger.AddItem(p.ev(-1264683976), True)
        ' No match returns a fixed value instead of throwing. ReportMessageCount passes it through
        ' TryParse and does not fall back to enumeration.
        Return p.ev(-1264684508)
    End Function

    ''' <summary>
    ''' Walks the queue with an enumerator that only reads, so no message is removed.
    ''' </summary>
    Private Function CountMessages(queue As MessageQueue) As Integer

        Logger.bv(p.ev(-1264683992), True)

        Dim count As Integer = 0
        Using enumerator As MessageEnumerator = queue.GetMessageEnumerator2()
            enumerator.Reset()
            ' A MessageQueueException while moving ends the walk silently, and the count reached
            ' so far is returned.
            Try
                Do While enumerator.MoveNext()
                    Dim message As Message = enumerator.Current
                    ' A message counts only when it arrived more than AgeMinutes minutes ago. With
                    ' AgeMinutes = 30, a message that arrived at 10:00 is counted from 10:30 on. With
                    ' 0, every message already in the queue counts.
                    If (message.ArrivedTime.AddMinutes(AgeMinutes) < DateTime.Now) Then
                        count = (count + 1)
                    End If
                    ' _messagesSeen counts every message seen, whatever its age. It feeds the timing
                    ' log, and every 1000th message adds a progress entry.
                    _messagesSeen = (_messagesSeen + 1)
                    If (_messagesSeen Mod 1000) = 0 Then
                        Logger.bv(p.ev(-1264681396), True)
                    End If
                Loop
            Catch exception As MessageQueueException
            End Try
        End Using
        Logger.AddItem(p.ev(-1264681396), True)
        Return count
    End Function

    ''' <summary>
    ''' Builds six usage lines and passes them with the logger to Reporter.LogError.
    ''' </summary>
    Private Sub ShowHelp()
        Dim options As List(Of String) = New List(Of String)
        options.Add(p.ev(-1264683817))
        options.Add(p.ev(-1264683794))
        options.Add(p.ev(-1264683904))
        options.Add(p.ev(-1264683683))
        options.Add(p.ev(-1264683772))
        options.Add(p.ev(-1264683546))
        Reporter.LogError(p.ev(-1264683601), options, Logger, p.ev(-1264686588))
    End Sub

End Module
