''' <summary>
''' The sensor's output: the "value:message" result with its severity as the exit code, errors and
''' the help.
''' </summary>
Public Module Reporter

    ''' <summary>
    ''' The exit codes the monitor reads.
    ''' </summary>
    Public Enum ReportSeverity
        Ok = 0
        Warning = 1
        system_error = 2
    End Enum

    ''' <summary>
    ''' Reports an exception as "0:message" with a system error.
    ''' </summary>
    Public Sub LogError(ex As Exception, logger As StatusLog, exitNow As Boolean)
        logger.AddItem(ex.ToString(), True)
        LogError(0, ex.Message, ReportSeverity.system_error, exitNow, logger)
    End Sub

    ''' <summary>
    ''' Prints "value:text" and sets the severity as the exit code. Unless exitNow, the caller goes
    ''' on, so that its Finally blocks still run.
    ''' </summary>
    Public Sub LogError(value As Integer, text As String, severity As ReportSeverity, exitNow As Boolean, logger As StatusLog)
        Console.WriteLine("{0}:{1}", value, text)
        Environment.ExitCode = severity
        If exitNow Then Environment.Exit(severity)
    End Sub

    ''' <summary>
    ''' Logs what is wrong with the arguments, then shows the help, which ends the run.
    ''' </summary>
    Public Sub LogError(message As String, options As List(Of String), logger As StatusLog, source As String)
        logger.AddItem(String.Format("{0}: {1}", source, message), True)
        CustomSensors.Globals.ShowHelp("/PS=printserver /PQ=printqueue /MO=seconds [/C] [/EL=levels] [/SL=logfile /CN=connectionstring] | /PS=printserver /L", options, "The number of jobs waiting longer than /MO, with the active faults, as value:message.")
    End Sub

    ''' <summary>
    ''' Drops the "=" or ":" that parts an option's name from its value.
    ''' </summary>
    Public Function LeftTrimChar(text As String) As String
        Return text.TrimStart("="c, ":"c)
    End Function

    ''' <summary>
    ''' True for the local machine's names and addresses, which are served by the local print
    ''' server.
    ''' </summary>
    Public Function IsIP(host As String) As Boolean
        Return CustomSensors.Globals.IsLocalIpAddress(host)
    End Function

End Module
