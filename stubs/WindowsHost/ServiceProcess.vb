' Stand-in for System.ServiceProcess (whose calls throw under Mono): the status of a service of a
' machine, read from "services.txt" in its folder ("Name=Status" lines).
Namespace System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
        ContinuePending = 5
        PausePending = 6
        Paused = 7
    End Enum

    Public Class ServiceController

        Private ReadOnly _name As String
        Private ReadOnly _machine As String

        Public Sub New(name As String, machineName As String)
            _name = name
            _machine = machineName
        End Sub

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Dim text = Machines.Value(Machines.Values(Path.Combine(Machines.Folder(_machine), "services.txt")), _name, Nothing)
                If text Is Nothing Then Throw New InvalidOperationException(String.Format("Service {0} was not found on computer '{1}'.", _name, _machine))
                Return CType([Enum].Parse(GetType(ServiceControllerStatus), text, True), ServiceControllerStatus)
            End Get
        End Property

    End Class

End Namespace
