Imports Npgsql

''' <summary>
''' Logs a run to a file and to the table sensor_runs of a PostgreSQL database (ServerSession.sql).
''' </summary>
Public Class ServerSession

    Private ReadOnly psConnectionString As String
    Private ReadOnly psLogFile As String
    ''' <summary>
    ''' piId stays 0 until StartLog reads back the new row's id. EndLog treats 0 as meaning no
    ''' database row exists, so it then writes only the file line.
    ''' </summary>
    Private piId As Integer = 0

    Public Sub New(asConnectionString As String, asLogFile As String)
        psConnectionString = asConnectionString
        psLogFile = asLogFile
    End Sub

    Public Sub StartLog()
        Using loConnection As New NpgsqlConnection(psConnectionString)
            loConnection.Open()
            Using loCommand As New NpgsqlCommand("INSERT INTO sensor_runs (program, machine, started) VALUES (@program, @machine, @started) RETURNING id", loConnection)
                loCommand.Parameters.AddWithValue("program", My.Application.Info.AssemblyName)
                loCommand.Parameters.AddWithValue("machine", Environment.MachineName)
                loCommand.Parameters.AddWithValue("started", Date.Now)
                ' RETURNING id makes ExecuteScalar yield the inserted row's id. If the open or the
                ' insert throws, piId keeps 0 and no start line is written.
                piId = CInt(loCommand.ExecuteScalar())
            End Using
        End Using
        WriteLine(String.Format("Run {0} started", piId))
    End Sub

    ''' <summary>
    ''' Records the end and the exit code; the database row only when StartLog made it.
    ''' </summary>
    Public Sub EndLog()
        If piId > 0 Then
            Using loConnection As New NpgsqlConnection(psConnectionString)
                loConnection.Open()
                Using loCommand As New NpgsqlCommand("UPDATE sensor_runs SET ended = @ended, exit_code = @exit_code WHERE id = @id", loConnection)
                    loCommand.Parameters.AddWithValue("ended", Date.Now)
                    ' Environment.ExitCode is read at the moment EndLog runs, so EndLog must
                    ' follow the Reporter call that sets the severity, or the row records the
                    ' default 0.
                    loCommand.Parameters.AddWithValue("exit_code", Environment.ExitCode)
                    loCommand.Parameters.AddWithValue("id", piId)
                    loCommand.ExecuteNonQuery()
                End Using
            End Using
        End If
        ' Written whether or not a row was updated. Without a successful StartLog the line reads
        ' "Run 0 ended with exit code …".
        WriteLine(String.Format("Run {0} ended with exit code {1}", piId, Environment.ExitCode))
    End Sub

    Private Sub WriteLine(asText As String)
        ' An empty or Nothing path turns file logging off. Each line carries the timestamp and
        ' assembly name, and AppendAllText creates the file when it is absent.
        If psLogFile <> "" Then File.AppendAllText(psLogFile, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2}{3}", Date.Now, My.Application.Info.AssemblyName, asText, Environment.NewLine))
    End Sub

End Class
