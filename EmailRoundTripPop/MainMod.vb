' Measures how long an email takes to go round through the mail server. Each run sends a tagged
' message over SMTP, and the next run fetches POP3 headers to find that message. Main parses the
' command-line switches into module fields. SendAndReceive reads the last round-trip ID from a
' per-sensor file, lets GetMail find and delete this sensor's mail, then sends a new message and
' stores its ID. A timer shared by GetMail and timerElapsed bounds the header fetch, and _handled
' tells later code that a timeout was already reported. Results go out as console text and the
' process exit code.
Imports System.IO
Imports System.Net.Mail
Imports System.Reflection
Imports System.Threading
Imports System.Timers
Imports Chilkat
Imports System.Xml
Imports System.Windows.Forms
Imports CustomSensors

Module MainMod
    Private Const UnlockCode As String = "YOUR_CHILKAT_UNLOCK_CODE"
    ''' <summary>
    ''' Header that carries the per-message GUID; GetMail compares it with the ID saved by the
    ''' previous run.
    ''' </summary>
    Private Const idRoundTripHeader As String = "X-EmailRoundTrip"
    ''' <summary>
    ''' Header that carries the sensor ID, so GetMail can delete every message this sensor sent,
    ''' including stale ones from earlier runs.
    ''' </summary>
    Private Const idSensorHeader As String = "X-VELVIVELSensor"
    Private _mailMan As MailMan
    Private minPRTGVersion As Version = New Version("8.2.0.1863")
    Private _runByService As Boolean = Globals.RunByService
    Private _timer As New System.Timers.Timer
    ''' <summary>
    ''' Set by timerElapsed after a timeout so that Main and GetMail do not report a second error or
    ''' a result for the same run.
    ''' </summary>
    Private _handled As Boolean = False
    Private _lastSubject As String = ""
    ''' <summary>
    ''' Text printed by SendAndReceive after a follow-up run; GetMail sets it to either the seconds
    ''' message or the failure message.
    ''' </summary>
    Private _exitToPRTG As String = ""
    Private _sensorID As Integer = 0
    Private _user As String = ""
    Private _password As String = ""
    Private _mailServer As String = ""
    Private _mailSMPTPort As Integer = 25
    Private _mailPOPPort As Integer = 110
    Private _mailUseSSL As Boolean = False
    Private _to As String = ""
    Private _from As String = ""
    ''' <summary>
    ''' In milliseconds; used both as the POP3 connect timeout and as the timer interval that bounds
    ''' the header fetch.
    ''' </summary>
    Private _timeOut As Integer = 10000
    Sub Main()
        Try
            GetCommandLineInput()
            SendAndReceive()
        Catch ex As Exception
            ' Skips reporting when the timeout handler has already reported this run's failure.
            If Not _handled Then
                Globals.HandleError(ex)
            End If
        End Try
    End Sub
    Private Sub GetCommandLineInput()
        Dim cmd = My.Application.CommandLineArgs()
        Dim _timeOutSec As Integer = 0
        If cmd Is Nothing Then
            ShowHelp()
        End If
        ' Each switch is matched by its prefix plus separator, so "-to:" and "-to=" both work, and
        ' the value is the rest of the argument; four-character prefixes are tried before
        ' three-character ones, so "-pp=" never matches "-p=".
        For Each arg As String In cmd
            ' The value needs at least one character, so an empty "-to=" leaves the field at its
            ' default.
            If arg.Length > 4 Then
                Select Case arg.Substring(0, 4).ToLower
                    Case "-fr:", "-fr=" : _from = arg.Substring(4)
                    Case "-to:", "-to=" : _to = arg.Substring(4)
                    Case "-pp:", "-pp="
                        Dim newPort As Integer
                        ' A value that does not parse keeps the default port.
                        If Integer.TryParse(arg.Substring(4), newPort) Then
                            _mailPOPPort = newPort
                        End If
                    Case "-sp:", "-sp="
                        Dim newPort As Integer
                        If Integer.TryParse(arg.Substring(4), newPort) Then
                            _mailSMPTPort = newPort
                        End If
                    Case "-id:", "-id="
                        Dim newID As Integer
                        If Integer.TryParse(arg.Substring(4), newID) Then
                            _sensorID = newID
                        End If
                End Select
            End If
            If arg.Length > 3 Then
                Select Case arg.Substring(0, 3).ToLower
                    Case "-u:", "-u="
                        _user = arg.Substring(3)
                    Case "-p:", "-p="
                        _password = arg.Substring(3)
                    Case "-s:", "-s="
                        _mailServer = arg.Substring(3)
                    Case "-t:", "-t="
                        ' A non-numeric value leaves _timeOutSec at zero, which keeps the
                        ' 10-second default below.
                        Integer.TryParse(arg.Substring(3), _timeOutSec)
                End Select
                ' "-ssl" is matched exactly, inside the length check, which its four characters
                ' pass.
                Select Case arg
                    Case "-ssl" : _mailUseSSL = True
                End Select
            End If
        Next
        ' All five of these values are required, and if any is empty the help is shown.
        If _user = "" OrElse _password = "" OrElse _mailServer = "" OrElse _to = "" OrElse _from = "" Then
            ShowHelp()
        End If
        If _timeOutSec > 0 Then
            ' For example, -t=30 gives 30000 ms.
            _timeOut = _timeOutSec * 1000
        End If
        _password = Globals.FormatString(_password)
    End Sub
    Private Sub SendAndReceive()
        ' An empty ID means there is nothing to check: this is the first run, the file is missing
        ' or unreadable, or the file was cleared.
        Dim roundTripID As String = GetLastRoundTrip()
        If roundTripID = "" Then
            ' The first run only sends a message, and the next run measures it.
            SendMail()
            Console.WriteLine("0:First email send")
            Environment.ExitCode = 0
        Else
            ' Receiving comes before sending, so the new message is not part of this scan, and
            ' SendMail's new ID replaces the one GetMail clears.
            GetMail(roundTripID)
            SendMail()
            Console.WriteLine(_exitToPRTG)
        End If
    End Sub
    Private Sub SendMail()
        ' A new GUID for each message; it is saved only after Send returns, so a send that throws
        ' leaves the previous ID in the file.
        Dim roundTripID As String = System.Guid.NewGuid().ToString()
        Dim objMailMessage As New MailMessage
        With objMailMessage
            .To.Add(_to)
            .From = New MailAddress(_from, "VELVIVEL.EmailRoundTripPop Sensor")
            .Subject = "RoundTripSensor"
            .Body = "This email is generated by VELVIVEL.EmailRoundTripPop version " & My.Application.Info.Version.ToString() & Environment.NewLine
            .Headers.Add(idSensorHeader, _sensorID.ToString())
            .Headers.Add(idRoundTripHeader, roundTripID)
        End With
        Dim objSmtpClient As New SmtpClient
        If Not _runByService Then
            Console.WriteLine($"Sending email to {_to}.")
        End If
        With objSmtpClient
            .Host = _mailServer
            .EnableSsl = _mailUseSSL
            .Port = _mailSMPTPort
            .Send(objMailMessage)
        End With
        ' Overwrites the file, so only the newest ID is kept.
        SaveLastRoundTrip(roundTripID)
    End Sub
    Private Sub GetMail(id As String)
        Dim emailFound As Chilkat.Email = Nothing
        _mailMan = New MailMan
        With _mailMan
            .UnlockComponent(UnlockCode)
            .MailHost = _mailServer
            .MailPort = _mailPOPPort
            .PopUsername = _user
            .PopPassword = _password
            .PopSsl = _mailUseSSL
            .ConnectTimeout = _timeOut
        End With

        ' Starts the watchdog before the blocking header fetch; if it fires first, timerElapsed
        ' ends the session.
        AddHandler _timer.Elapsed, AddressOf timerElapsed
        _timer.Interval = _timeOut
        _timer.Enabled = True
        _timer.Start()

        If Not _runByService Then
            Console.WriteLine($"Retreiving emails from mailserver {_mailServer}")
        End If

        ' CheckMail returns the message count, so this asks for the headers of messages 0 to
        ' count-1 with zero body lines each.
        Dim msgSet As EmailBundle = _mailMan.GetHeaders(0, 0, _mailMan.CheckMail - 1)

        ' Under the timer's lock, so a timeout that fires now is either reported before this or
        ' not at all.
        SyncLock _timer
            _timer.Stop()
        End SyncLock
        ' After a reported timeout all result handling is skipped, and the saved ID stays in the
        ' file.
        If Not _handled Then
            If Not _runByService Then
                Console.WriteLine("Checking for errors")
            End If

            ' Throws if the error XML holds connect errors, and Main reports the exception.
            CheckMailError(_mailMan.LastErrorXml)

            If Not msgSet Is Nothing Then
                If Not _runByService Then
                    Console.Write($"Checking {msgSet.MessageCount} emails")
                End If
                For i As Integer = 0 To msgSet.MessageCount - 1
                    If Not _runByService Then
                        Console.Write(".")
                    End If
                    ' Only a message whose round-trip header equals the saved ID counts, and the
                    ' first match is used.
                    If msgSet.GetEmail(i).GetHeaderField(idRoundTripHeader) = id Then
                        emailFound = msgSet.GetEmail(i)
                        If Not _runByService Then
                            Console.WriteLine()
                        End If
                        If _runByService Then
                            Exit For
                        End If
                        Console.WriteLine("Roundtrip email received")
                        Exit For
                    End If
                Next
                If emailFound Is Nothing AndAlso Not _runByService Then
                    Console.WriteLine()
                End If


                ' A second pass deletes every message tagged with this sensor's ID, both the
                ' matched one and any stale ones, so they do not pile up in the mailbox.
                For i As Integer = 0 To msgSet.MessageCount - 1
                    If msgSet.GetEmail(i).GetHeaderField(idSensorHeader) = _sensorID.ToString() Then
                        If Not _runByService Then
                            If msgSet.GetEmail(i).GetHeaderField(idRoundTripHeader) = id Then
                                Console.WriteLine("Deleting roundtrip email")
                            Else
                                Console.WriteLine("Deleting old roundtrip email")
                            End If
                        End If
                        _mailMan.DeleteEmail(msgSet.GetEmail(i))
                    End If
                Next
            End If

            If Not emailFound Is Nothing Then
                Dim strFirst As String = ""
                Dim strLast As String = ""
                ' The first Received header was added last, at final delivery, and the last one is
                ' the earliest hop. The text after the first ';' in each header value is taken as
                ' its timestamp.
                For i As Integer = 0 To emailFound.NumHeaderFields - 1
                    If emailFound.GetHeaderFieldName(i) = "Received" Then
                        strFirst = emailFound.GetHeaderFieldValue(i).Split(";"c)(1)
                        Exit For
                    End If
                Next
                For i As Integer = emailFound.NumHeaderFields - 1 To 0 Step -1
                    If emailFound.GetHeaderFieldName(i) = "Received" Then
                        strLast = emailFound.GetHeaderFieldValue(i).Split(";"c)(1)
                        Exit For
                    End If
                Next
                ' Delivery time minus first-hop time; for example, if the first header's time is 7
                ' seconds after the last header's time, the result is 7.
                Dim time As System.TimeSpan = (CDate(strFirst) - CDate(strLast))
                ' CInt rounds to the nearest whole second.
                Dim seconds As Integer = CInt(time.TotalSeconds)
                ' The same number fills both placeholders, e.g. "7:Roundtrip completed in 7 sec.".
                _exitToPRTG = String.Format("{0}:Roundtrip completed in {0} sec.", seconds)
                Environment.ExitCode = 0
            Else
                If Not _runByService Then
                    Console.WriteLine()
                End If
                _exitToPRTG = "Roundtrip did not complete."
                ' Exit code 4 means the message was not found.
                Environment.ExitCode = 4
            End If
            ' The ID is cleared whether or not the message was found, and SendMail then writes the
            ' new one.
            SaveLastRoundTrip("")
        End If
    End Sub
    ''' <summary>
    ''' Joins with spaces the text of every pop3-connect error element that does not begin with
    ''' "-ERR" and throws the result as one exception. Elements that begin with "-ERR", the POP3
    ''' negative reply, are ignored.
    ''' </summary>
    Private Sub CheckMailError(strXml As String)
        Dim errorValue As String = ""
        If strXml IsNot Nothing AndAlso strXml.Length > 0 Then
            Dim docXML As New XmlDocument
            ' With no resolver set, the XML cannot load external resources.
            docXML.XmlResolver = Nothing
            docXML.LoadXml(strXml)
            For Each node As XmlNode In docXML.SelectNodes("//pop3-connect/error")
                If node.InnerText.Trim.StartsWith("-ERR") = False Then
                    If errorValue <> "" Then
                        errorValue &= " "
                    End If
                    errorValue &= node.InnerText
                End If
            Next
            If errorValue.Length > 0 Then
                Throw New Exception(errorValue)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the first line of the sensor's file. A missing file gives an empty string. An empty
    ''' file gives an empty line array, so Lines(0) throws, and the Catch also returns an empty
    ''' string.
    ''' </summary>
    Private Function GetLastRoundTrip() As String
        Try
            Dim LogFile As String = Globals.GetLogFile(_sensorID)
            If File.Exists(LogFile) Then
                Dim Lines() As String = File.ReadAllLines(LogFile)
                Return Lines(0)
            End If
        Catch
            Return ""
        End Try
        Return ""
    End Function
    Private Sub SaveLastRoundTrip(id As String)
        Dim LogFile As String = Globals.GetLogFile(_sensorID)
        ' Writing an empty string leaves an empty file, which GetLastRoundTrip reads as no ID.
        File.WriteAllText(LogFile, id)
    End Sub
    Private Sub ShowHelp()
        Dim Options As New List(Of String)

        Options.Add("-to=  Address to send the mail to.")
        Options.Add("-fr=  From address of the mail to send.")
        Options.Add("-u=   Username of the mailbox to check for incomming mail.")
        Options.Add("-p=   Password or PassHash * of the mailbox to check for incomming mail.")
        Options.Add("-s=   Mailserver.")
        Options.Add("-pp=  Optional mailserver POP port. If omitted port 110 is used as default.")
        Options.Add("-sp=  Optional mailserver SMTP port. If omitted port 25 is used as default.")
        Options.Add("-ssl  Optional use a ssl connection to connect to your mailserver.")
        Options.Add("-t=   Optional timeout in seconds. If omitted a timeout of 10 seconds is used as default.")

        Globals.ShowHelp("-to=toaddress -fr=fromaddress -u=username -p=password|passhash -s=mailserver [-pp=POPport] [-sp=SMTPport] [-ssl] [-t=xx]", Options, "The number of seconds it took for the roundtrip to complete.")
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread while GetHeaders blocks the main thread; it locks the same
    ''' _timer object that GetMail locks when it stops the timer.
    ''' </summary>
    Private Sub timerElapsed(sender As Object, e As ElapsedEventArgs)
        SyncLock _timer
            ' Stopped once GetHeaders returned: the run goes on with its results.
            If Not _timer.Enabled Then Return
            ' Disabling the timer first stops any later tick from reporting a second time.
            _timer.Enabled = False
            _handled = True
            ' Ends the POP3 session that GetHeaders is using, which stops the fetch. The mail object
            ' stays, since GetHeaders still holds it, and HandleError ends the process.
            _mailMan.Pop3EndSession()
            Globals.HandleError($"Timeout connection to mailserver {_mailServer} on port {_mailPOPPort}", False)
        End SyncLock
    End Sub
End Module
