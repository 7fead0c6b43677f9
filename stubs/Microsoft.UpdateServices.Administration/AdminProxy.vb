' Stand-in for the WSUS administration API (installed with the WSUS admin console, which these
' machines lack): the members the WSUS sensor calls. A server is the folder "wsus" in the machine's
' folder under WINDOWS_HOSTS (the local names mean "localhost"): server.txt (Port=, UseSsl=),
' status.txt (the UpdateServerStatus counts by name), computers.txt ("name=last sync time" lines)
' and updates.txt ("title=approval state|not installed count" lines). A server without that
' folder, or asked on another port or protocol, answers 404 as a host without the WSUS service does.
Imports System.Globalization

Public Class AdminProxy

    Public Shared Function GetUpdateServer(serverName As String, useSecureConnection As Boolean, portNumber As Integer) As IUpdateServer
        Dim name = If(serverName, "")
        Dim address As Net.IPAddress = Nothing
        If name = "" OrElse name = "." OrElse name.ToLowerInvariant() = "localhost" OrElse (Net.IPAddress.TryParse(name, address) AndAlso Net.IPAddress.IsLoopback(address)) Then name = "localhost"
        Dim folder = Path.Combine(If(Environment.GetEnvironmentVariable("WINDOWS_HOSTS"), ""), name, "wsus")
        Dim server = Values(Path.Combine(folder, "server.txt"))
        If Not Directory.Exists(folder) OrElse Value(server, "Port", "8530") <> portNumber.ToString() OrElse CBool(Value(server, "UseSsl", "False")) <> useSecureConnection Then
            Throw New Net.WebException("The request failed with HTTP status 404: Not Found.", Net.WebExceptionStatus.ProtocolError)
        End If
        Return New IUpdateServer(folder)
    End Function

    ''' <summary>
    ''' The "key=value" lines of a file, in order.
    ''' </summary>
    Friend Shared Function Values(file As String) As List(Of KeyValuePair(Of String, String))
        Dim result As New List(Of KeyValuePair(Of String, String))
        If IO.File.Exists(file) Then
            For Each line In IO.File.ReadAllLines(file)
                Dim index = line.IndexOf("="c)
                If index > 0 Then result.Add(New KeyValuePair(Of String, String)(line.Substring(0, index).Trim(), line.Substring(index + 1).Trim()))
            Next
        End If
        Return result
    End Function

    Friend Shared Function Value(values As List(Of KeyValuePair(Of String, String)), key As String, defaultValue As String) As String
        Dim found = values.FirstOrDefault(Function(pair) pair.Key = key)
        Return If(found.Key Is Nothing, defaultValue, found.Value)
    End Function

End Class

''' <summary>
''' In the real API, IUpdateServer is an interface; here it is a class that only GetUpdateServer can
''' create.
''' </summary>
Public Class IUpdateServer

    Private ReadOnly _folder As String

    Friend Sub New(folder As String)
        _folder = folder
    End Sub

    Public Function GetStatus() As UpdateServerStatus
        Return New UpdateServerStatus(AdminProxy.Values(Path.Combine(_folder, "status.txt")))
    End Function

    Public Function GetComputerTargets() As ComputerTargetCollection
        Dim computers As New ComputerTargetCollection
        For Each line In AdminProxy.Values(Path.Combine(_folder, "computers.txt"))
            computers.Add(New IComputerTarget(Date.Parse(line.Value, CultureInfo.InvariantCulture)))
        Next
        Return computers
    End Function

    ''' <summary>
    ''' The updates in the scope's approval state, with the number of computers that have not
    ''' installed each.
    ''' </summary>
    Public Function GetSummariesPerUpdate(updateScope As UpdateScope, computersScope As ComputerTargetScope) As UpdateSummaryCollection
        Dim summaries As New UpdateSummaryCollection
        For Each line In AdminProxy.Values(Path.Combine(_folder, "updates.txt"))
            Dim parts = line.Value.Split("|"c)
            ' Unlike the real server, which takes updates in any of the flagged approval states
            ' and counts only the computers that computersScope matches, this stub compares the
            ' state's enum text exactly with each line's first field and ignores computersScope.
            If parts(0) = updateScope.ApprovedStates.ToString() Then summaries.Add(New IUpdateSummary(CInt(parts(1))))
        Next
        Return summaries
    End Function

End Class

Public Class UpdateServerStatus

    Private ReadOnly _counts As List(Of KeyValuePair(Of String, String))

    Friend Sub New(counts As List(Of KeyValuePair(Of String, String)))
        _counts = counts
    End Sub

    Private Function Count(name As String) As Integer
        Return CInt(AdminProxy.Value(_counts, name, "0"))
    End Function

    Public ReadOnly Property ApprovedUpdateCount As Integer
        Get
            Return Count("ApprovedUpdateCount")
        End Get
    End Property

    Public ReadOnly Property ComputersUpToDateCount As Integer
        Get
            Return Count("ComputersUpToDateCount")
        End Get
    End Property

    Public ReadOnly Property ComputerTargetCount As Integer
        Get
            Return Count("ComputerTargetCount")
        End Get
    End Property

    Public ReadOnly Property ComputerTargetsNeedingUpdatesCount As Integer
        Get
            Return Count("ComputerTargetsNeedingUpdatesCount")
        End Get
    End Property

    Public ReadOnly Property ComputerTargetsWithUpdateErrorsCount As Integer
        Get
            Return Count("ComputerTargetsWithUpdateErrorsCount")
        End Get
    End Property

    Public ReadOnly Property CriticalOrSecurityUpdatesNotApprovedForInstallCount As Integer
        Get
            Return Count("CriticalOrSecurityUpdatesNotApprovedForInstallCount")
        End Get
    End Property

    Public ReadOnly Property DeclinedUpdateCount As Integer
        Get
            Return Count("DeclinedUpdateCount")
        End Get
    End Property

    Public ReadOnly Property ExpiredUpdateCount As Integer
        Get
            Return Count("ExpiredUpdateCount")
        End Get
    End Property

    Public ReadOnly Property NotApprovedUpdateCount As Integer
        Get
            Return Count("NotApprovedUpdateCount")
        End Get
    End Property

    Public ReadOnly Property UpdateCount As Integer
        Get
            Return Count("UpdateCount")
        End Get
    End Property

    Public ReadOnly Property UpdatesNeededByComputersCount As Integer
        Get
            Return Count("UpdatesNeededByComputersCount")
        End Get
    End Property

    Public ReadOnly Property UpdatesNeedingFilesCount As Integer
        Get
            Return Count("UpdatesNeedingFilesCount")
        End Get
    End Property

    Public ReadOnly Property UpdatesUpToDateCount As Integer
        Get
            Return Count("UpdatesUpToDateCount")
        End Get
    End Property

    Public ReadOnly Property UpdatesWithClientErrorsCount As Integer
        Get
            Return Count("UpdatesWithClientErrorsCount")
        End Get
    End Property

    Public ReadOnly Property UpdatesWithServerErrorsCount As Integer
        Get
            Return Count("UpdatesWithServerErrorsCount")
        End Get
    End Property

    Public ReadOnly Property UpdatesWithStaleUpdateApprovalsCount As Integer
        Get
            Return Count("UpdatesWithStaleUpdateApprovalsCount")
        End Get
    End Property

End Class

Public Class ComputerTargetCollection
    Inherits List(Of IComputerTarget)
End Class

Public Class IComputerTarget

    Public ReadOnly Property LastSyncTime As Date

    Friend Sub New(lastSyncTime As Date)
        Me.LastSyncTime = lastSyncTime
    End Sub

End Class

''' <summary>
''' Only NotApproved is defined here, while the real flags enum also has LatestRevisionApproved,
''' HasStaleUpdateApprovals, Declined and Any.
''' </summary>
Public Enum ApprovedStates
    NotApproved = 1
End Enum

''' <summary>
''' Only the approval state is kept of the real scope's filters, and it is the only one
''' GetSummariesPerUpdate reads.
''' </summary>
Public Class UpdateScope
    Public Property ApprovedStates As ApprovedStates
End Class

''' <summary>
''' The body is empty, unlike the real scope with its filter properties.
''' </summary>
Public Class ComputerTargetScope
End Class

Public Class UpdateSummaryCollection
    Inherits List(Of IUpdateSummary)
End Class

Public Class IUpdateSummary

    Public ReadOnly Property NotInstalledCount As Integer

    Friend Sub New(notInstalledCount As Integer)
        Me.NotInstalledCount = notInstalledCount
    End Sub

End Class
