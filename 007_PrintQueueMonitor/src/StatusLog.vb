''' <summary>
''' The run's log: the arguments with their secret values masked, and progress lines, printed when
''' the sensor is not run by the probe's service.
''' </summary>
Public Class StatusLog

    Private ReadOnly _runByService As Boolean = CustomSensors.Globals.RunByService()

    Public Sub AddItem(text As String, show As Boolean)
        If show AndAlso Not _runByService Then Console.WriteLine(text)
    End Sub

    ''' <summary>
    ''' Logs the arguments with every non-empty secret value replaced by "****".
    ''' </summary>
    Public Sub AddItem(arguments As IEnumerable(Of String), secrets As String())
        Dim line = String.Join(" ", arguments)
        For Each secret In secrets
            If secret <> "" Then line = line.Replace(secret, "****")
        Next
        AddItem("Arguments: " & line, True)
    End Sub

End Class
