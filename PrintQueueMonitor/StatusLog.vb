''' <summary>
''' The run's log: the arguments with their secret values masked, and progress lines, printed when
''' the sensor is not run by the probe's service.
''' </summary>
Public Class StatusLog

    Private ReadOnly pbRunByService As Boolean = CustomSensors.Globals.RunByService()

    Public Sub AddItem(asText As String, abShow As Boolean)
        If abShow AndAlso Not pbRunByService Then Console.WriteLine(asText)
    End Sub

    ''' <summary>
    ''' Logs the arguments with every non-empty secret value replaced by "****".
    ''' </summary>
    Public Sub AddItem(aoArguments As IEnumerable(Of String), asSecrets As String())
        Dim lsLine = String.Join(" ", aoArguments)
        For Each lsSecret In asSecrets
            If lsSecret <> "" Then lsLine = lsLine.Replace(lsSecret, "****")
        Next
        AddItem("Arguments: " & lsLine, True)
    End Sub

End Class
