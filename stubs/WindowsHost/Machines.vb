' Part of the stand-in for the Windows hosts (WMI, services, Task Scheduler, print spooler): each
' machine is a folder under the path in the environment variable WINDOWS_HOSTS, and plain files in
' it hold the machine's state (README.md beside this file). This module finds and reads them.
Friend Module Machines

    ''' <summary>
    ''' The folder of a machine; ".", "localhost", a loopback address, empty and Nothing mean the
    ''' folder "localhost", and leading backslashes are ignored. A machine without a folder cannot
    ''' be reached, as a host that doesn't answer RPC.
    ''' </summary>
    Public Function Folder(machine As String) As String
        Dim name = If(machine, "").TrimStart("\"c)
        Dim address As Net.IPAddress = Nothing
        If name = "" OrElse name = "." OrElse name.ToLowerInvariant() = "localhost" OrElse (Net.IPAddress.TryParse(name, address) AndAlso Net.IPAddress.IsLoopback(address)) Then name = "localhost"
        Dim path = IO.Path.Combine(If(Environment.GetEnvironmentVariable("WINDOWS_HOSTS"), ""), name)
        If Not Directory.Exists(path) Then Throw New Runtime.InteropServices.COMException("The RPC server is unavailable. (Exception from HRESULT: 0x800706BA)", &H800706BA)
        Return path
    End Function

    ''' <summary>
    ''' The "key=value" lines of a file, in order; a key may repeat. A missing file has none.
    ''' </summary>
    Public Function Values(file As String) As List(Of KeyValuePair(Of String, String))
        Dim result As New List(Of KeyValuePair(Of String, String))
        If IO.File.Exists(file) Then
            For Each line In IO.File.ReadAllLines(file)
                Dim index = line.IndexOf("="c)
                If index > 0 Then result.Add(New KeyValuePair(Of String, String)(line.Substring(0, index).Trim(), line.Substring(index + 1).Trim()))
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' The first value of a key, or the default when the key is missing.
    ''' </summary>
    Public Function Value(values As List(Of KeyValuePair(Of String, String)), key As String, defaultValue As String) As String
        For Each pair In values
            If String.Equals(pair.Key, key, StringComparison.OrdinalIgnoreCase) Then Return pair.Value
        Next
        Return defaultValue
    End Function

    Public Function ToDate(text As String) As Date
        Return Date.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeLocal).ToLocalTime()
    End Function

End Module
