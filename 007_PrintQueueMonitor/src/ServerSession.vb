Imports Npgsql

''' <summary>
''' Logs a run to a file and to the table sensor_runs of a PostgreSQL database (ServerSession.sql).
''' </summary>
Public Class ServerSession

    Private ReadOnly _connectionString As String
    Private ReadOnly _logFile As String
    Private _id As Integer = 0

    Public Sub New(connectionString As String, logFile As String)
        _connectionString = connectionString
        _logFile = logFile
    End Sub

    Public Sub StartLog()
        Using connection As New NpgsqlConnection(_connectionString)
            connection.Open()
            Using command As New NpgsqlCommand("INSERT INTO sensor_runs (program, machine, started) VALUES (@program, @machine, @started) RETURNING id", connection)
                command.Parameters.AddWithValue("program", My.Application.Info.AssemblyName)
                command.Parameters.AddWithValue("machine", Environment.MachineName)
                command.Parameters.AddWithValue("started", Date.Now)
                _id = CInt(command.ExecuteScalar())
            End Using
        End Using
        WriteLine(String.Format("Run {0} started", _id))
    End Sub

    ''' <summary>
    ''' Records the end and the exit code; the database row only when StartLog made it.
    ''' </summary>
    Public Sub EndLog()
        If _id > 0 Then
            Using connection As New NpgsqlConnection(_connectionString)
                connection.Open()
                Using command As New NpgsqlCommand("UPDATE sensor_runs SET ended = @ended, exit_code = @exit_code WHERE id = @id", connection)
                    command.Parameters.AddWithValue("ended", Date.Now)
                    command.Parameters.AddWithValue("exit_code", Environment.ExitCode)
                    command.Parameters.AddWithValue("id", _id)
                    command.ExecuteNonQuery()
                End Using
            End Using
        End If
        WriteLine(String.Format("Run {0} ended with exit code {1}", _id, Environment.ExitCode))
    End Sub

    Private Sub WriteLine(text As String)
        If _logFile <> "" Then File.AppendAllText(_logFile, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2}{3}", Date.Now, My.Application.Info.AssemblyName, text, Environment.NewLine))
    End Sub

End Class
