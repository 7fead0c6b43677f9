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
    Public Sub LogError(aoException As Exception, aoLogger As StatusLog, abExitNow As Boolean)
        aoLogger.AddItem(aoException.ToString(), True)
        LogError(0, aoException.Message, ReportSeverity.system_error, abExitNow, aoLogger)
    End Sub

    ''' <summary>
    ''' Prints "value:text" and sets the severity as the exit code. Unless abExitNow, the caller goes
    ''' on, so that its Finally blocks still run.
    ''' </summary>
    Public Sub LogError(aiValue As Integer, asText As String, aoSeverity As ReportSeverity, abExitNow As Boolean, aoLogger As StatusLog)
        Console.WriteLine("{0}:{1}", aiValue, asText)
        Environment.ExitCode = aoSeverity
        If abExitNow Then Environment.Exit(aoSeverity)
    End Sub

    ''' <summary>
    ''' Logs what is wrong with the arguments, then shows the help, which ends the run.
    ''' </summary>
    Public Sub LogError(asMessage As String, aoOptions As List(Of String), aoLogger As StatusLog, asSource As String)
        aoLogger.AddItem(String.Format("{0}: {1}", asSource, asMessage), True)
        CustomSensors.Globals.ShowHelp("/PS=printserver /PQ=printqueue /MO=seconds [/C] [/EL=levels] [/SL=logfile /CN=connectionstring] | /PS=printserver /L", aoOptions, "The number of jobs waiting longer than /MO, with the active faults, as value:message.")
    End Sub

    ''' <summary>
    ''' Drops the "=" or ":" that parts an option's name from its value.
    ''' </summary>
    Public Function LeftTrimChar(asText As String) As String
        Return asText.TrimStart("="c, ":"c)
    End Function

    ''' <summary>
    ''' True for the local machine's names and addresses, which are served by the local print
    ''' server.
    ''' </summary>
    Public Function IsIP(asHost As String) As Boolean
        Return CustomSensors.Globals.IsLocalIpAddress(asHost)
    End Function

End Module
