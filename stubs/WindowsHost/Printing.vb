' Stand-in for System.Printing (absent under Mono): the print queues of a machine, each a file
' "printers/Name.queue" in its folder with "Job=name|submitted (UTC)" lines and a "Faults=" line
' naming the active fault flags.
Namespace System.Printing

    Public Class PrintServer

        Private ReadOnly _printers As String

        ''' <summary>
        ''' A print server by its path ("\\name"); Nothing is the local one.
        ''' </summary>
        Public Sub New(path As String)
            _printers = IO.Path.Combine(Machines.Folder(path), "printers")
        End Sub

        Public Function GetPrintQueues() As List(Of PrintQueue)
            If Not Directory.Exists(_printers) Then Return New List(Of PrintQueue)
            ' Returns a List ordered by file name, where System.Printing returns a
            ' PrintQueueCollection.
            Return Directory.GetFiles(_printers, "*.queue").OrderBy(Function(f) f).Select(Function(f) New PrintQueue(f)).ToList()
        End Function

    End Class

    Public Class PrintQueue

        Private ReadOnly _file As String
        Private _values As List(Of KeyValuePair(Of String, String))

        Friend Sub New(file As String)
            _file = file
            Refresh()
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileNameWithoutExtension(_file)
            End Get
        End Property

        ''' <summary>
        ''' Reads the queue's state again.
        ''' </summary>
        Public Sub Refresh()
            _values = Machines.Values(_file)
        End Sub

        Public Function GetPrintJobInfoCollection() As List(Of PrintSystemJobInfo)
            ' Returns a List of the "Job" lines in file order, where System.Printing returns a
            ' PrintJobInfoCollection.
            Return _values.Where(Function(v) v.Key = "Job").Select(Function(v) New PrintSystemJobInfo(v.Value)).ToList()
        End Function

        Private Function Fault(flag As String) As Boolean
            Return Machines.Value(_values, "Faults", "").Split(","c).Any(Function(f) f.Trim() = flag)
        End Function

        Public ReadOnly Property IsDoorOpened As Boolean
            Get
                Return Fault("IsDoorOpened")
            End Get
        End Property

        Public ReadOnly Property IsManualFeedRequired As Boolean
            Get
                Return Fault("IsManualFeedRequired")
            End Get
        End Property

        Public ReadOnly Property NeedUserIntervention As Boolean
            Get
                Return Fault("NeedUserIntervention")
            End Get
        End Property

        Public ReadOnly Property IsOffline As Boolean
            Get
                Return Fault("IsOffline")
            End Get
        End Property

        Public ReadOnly Property IsOutOfMemory As Boolean
            Get
                Return Fault("IsOutOfMemory")
            End Get
        End Property

        Public ReadOnly Property IsOutOfPaper As Boolean
            Get
                Return Fault("IsOutOfPaper")
            End Get
        End Property

        Public ReadOnly Property IsPaperJammed As Boolean
            Get
                Return Fault("IsPaperJammed")
            End Get
        End Property

        Public ReadOnly Property HasPaperProblem As Boolean
            Get
                Return Fault("HasPaperProblem")
            End Get
        End Property

        Public ReadOnly Property IsPaused As Boolean
            Get
                Return Fault("IsPaused")
            End Get
        End Property

        Public ReadOnly Property IsInError As Boolean
            Get
                Return Fault("IsInError")
            End Get
        End Property

        Public ReadOnly Property IsNotAvailable As Boolean
            Get
                Return Fault("IsNotAvailable")
            End Get
        End Property

        Public ReadOnly Property IsTonerLow As Boolean
            Get
                Return Fault("IsTonerLow")
            End Get
        End Property

        ''' <summary>
        ''' False when the queue's faults name "NoToner".
        ''' </summary>
        Public ReadOnly Property HasToner As Boolean
            Get
                Return Not Fault("NoToner")
            End Get
        End Property

    End Class

    Public Class PrintSystemJobInfo

        Public ReadOnly Property JobName As String
        Public ReadOnly Property TimeJobSubmitted As Date

        ''' <summary>
        ''' A job from "name|submitted", the time being UTC as the spooler gives it.
        ''' </summary>
        Friend Sub New(line As String)
            Dim parts = line.Split("|"c)
            JobName = parts(0)
            TimeJobSubmitted = Machines.ToDate(parts(1)).ToUniversalTime()
        End Sub

    End Class

End Namespace
