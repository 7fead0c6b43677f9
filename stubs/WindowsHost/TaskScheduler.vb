' Stand-in for the Task Scheduler (no COM here): the 2.0 service (TaskSchedulerClass and its
' folders and registered tasks) and the 1.0 wrapper Edanmo.TaskScheduler. The tasks of a machine are
' the ".job" files under "tasks" in its folder, each with LastRunTime=, LastTaskResult=, Enabled=
' and Hidden= lines; the subfolders are the task folders. A task that never ran has no
' LastRunTime and reports 1899-12-30, as the service does.
Namespace TaskScheduler

    Friend Module TaskFiles

        Public ReadOnly NeverRun As New Date(1899, 12, 30)

        Public Function LastRunTime(values As List(Of KeyValuePair(Of String, String))) As Date
            Dim text = Machines.Value(values, "LastRunTime", Nothing)
            Return If(text Is Nothing, NeverRun, Machines.ToDate(text))
        End Function

    End Module

    Public Class TaskSchedulerClass

        Private _tasks As String

        Public Sub Connect(Optional serverName As Object = Nothing, Optional user As Object = Nothing, Optional domain As Object = Nothing, Optional password As Object = Nothing)
            _tasks = Path.Combine(Machines.Folder(CStr(serverName)), "tasks")
        End Sub

        ''' <summary>
        ''' A folder by its path, "\" or "" being the root; "/" separates as "\" does.
        ''' </summary>
        Public Function GetFolder(path As String) As ITaskFolder
            Dim relative = If(path, "").Replace("/"c, "\"c).Trim("\"c)
            Dim folder = IO.Path.Combine(_tasks, relative.Replace("\"c, IO.Path.DirectorySeparatorChar))
            If Not Directory.Exists(folder) Then Throw New FileNotFoundException("The system cannot find the file specified. (Exception from HRESULT: 0x80070002)")
            Return New ITaskFolder(folder, "\" & relative)
        End Function

    End Class

    Public Class ITaskFolder

        Private ReadOnly _folder As String
        Private ReadOnly _path As String

        Friend Sub New(folder As String, path As String)
            _folder = folder
            _path = path
        End Sub

        Public Function GetFolders(flags As Integer) As List(Of ITaskFolder)
            Return Directory.GetDirectories(_folder).OrderBy(Function(d) d).Select(Function(d) New ITaskFolder(d, _path.TrimEnd("\"c) & "\" & Path.GetFileName(d))).ToList()
        End Function

        ''' <summary>
        ''' The tasks of this folder; hidden ones only with flag 1 (TASK_ENUM_HIDDEN).
        ''' </summary>
        Public Function GetTasks(flags As Integer) As IRegisteredTaskCollection
            Dim tasks As New IRegisteredTaskCollection
            For Each file In Directory.GetFiles(_folder, "*.job").OrderBy(Function(f) f)
                Dim task As New IRegisteredTask(_path.TrimEnd("\"c) & "\" & Path.GetFileNameWithoutExtension(file), Machines.Values(file))
                If (flags And 1) = 1 OrElse Not task.Hidden Then tasks.Add(task)
            Next
            Return tasks
        End Function

    End Class

    Public Class IRegisteredTaskCollection
        Inherits List(Of IRegisteredTask)
    End Class

    Public Class IRegisteredTask

        Private ReadOnly _values As List(Of KeyValuePair(Of String, String))

        Friend Sub New(path As String, values As List(Of KeyValuePair(Of String, String)))
            Me.Path = path
            _values = values
        End Sub

        Public ReadOnly Property Path As String

        Public ReadOnly Property Enabled As Boolean
            Get
                Return Boolean.Parse(Machines.Value(_values, "Enabled", "True"))
            End Get
        End Property

        Friend ReadOnly Property Hidden As Boolean
            Get
                Return Boolean.Parse(Machines.Value(_values, "Hidden", "False"))
            End Get
        End Property

        Public ReadOnly Property LastRunTime As Date
            Get
                Return TaskFiles.LastRunTime(_values)
            End Get
        End Property

        Public ReadOnly Property LastTaskResult As Integer
            Get
                Return CInt(Machines.Value(_values, "LastTaskResult", "0"))
            End Get
        End Property

    End Class

End Namespace

Namespace Edanmo.TaskScheduler

    ''' <summary>
    ''' The tasks of the 1.0 service: the ".job" files directly under "tasks", named with ".job".
    ''' </summary>
    Public Class TaskCollection
        Implements IEnumerable

        Public Property TargetComputer As String

        Private ReadOnly Property Tasks As String
            Get
                Return Path.Combine(Machines.Folder(TargetComputer), "tasks")
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Directory.GetFiles(Tasks, "*.job").OrderBy(Function(f) f).Select(Function(f) Path.GetFileName(f)).GetEnumerator()
        End Function

        ''' <summary>
        ''' A task by its name, with or without ".job"; Nothing when there is none.
        ''' </summary>
        Public Function Item(name As String) As Task
            Dim file = Path.Combine(Tasks, If(name.EndsWith(".job", StringComparison.OrdinalIgnoreCase), name, name & ".job"))
            Return If(IO.File.Exists(file), New Task(Machines.Values(file)), Nothing)
        End Function

    End Class

    Public Class Task
        Implements IDisposable

        <Flags>
        Public Enum TaskFlags
            Disabled = 4
            Hidden = 512
        End Enum

        Private _values As List(Of KeyValuePair(Of String, String))

        Friend Sub New(values As List(Of KeyValuePair(Of String, String)))
            _values = values
        End Sub

        Public ReadOnly Property Flags As TaskFlags
            Get
                Return If(Boolean.Parse(Machines.Value(_values, "Enabled", "True")), 0, TaskFlags.Disabled) Or If(Boolean.Parse(Machines.Value(_values, "Hidden", "False")), TaskFlags.Hidden, 0)
            End Get
        End Property

        Public ReadOnly Property ExitCode As Integer
            Get
                Return CInt(Machines.Value(_values, "LastTaskResult", "0"))
            End Get
        End Property

        Public ReadOnly Property LastRunTime As Date
            Get
                Return Global.TaskScheduler.TaskFiles.LastRunTime(_values)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            _values = Nothing
        End Sub

    End Class

End Namespace
