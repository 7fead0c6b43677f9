' Stand-in for System.Management (WMI; its calls throw under Mono): the Win32_OperatingSystem query
' of a machine, answered from "os.txt" in its folder (Name= and Version= lines).
Imports System.Text.RegularExpressions

Namespace System.Management

    Public Enum ImpersonationLevel
        Impersonate = 3
    End Enum

    Public Class ConnectionOptions
        Public Property Username As String
        Public Property Password As String
        Public Property Impersonation As ImpersonationLevel
    End Class

    Public Class ManagementException
        Inherits SystemException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' A namespace path such as "\\host\root\cimv2"; "\\\root\cimv2" is the local machine.
    ''' </summary>
    Public Class ManagementScope

        Private ReadOnly _options As ConnectionOptions
        Friend ReadOnly Machine As String

        Public Sub New(path As String)
            Me.New(path, New ConnectionOptions())
        End Sub

        Public Sub New(path As String, options As ConnectionOptions)
            ' The first two characters are always dropped, so a bare namespace such as root\cimv2,
            ' which the real class takes as the local machine, yields the machine name root.
            Machine = path.Substring(2).Split("\"c)(0)
            _options = options
        End Sub

        ''' <summary>
        ''' As WMI does, credentials are refused on a connection to the local machine.
        ''' </summary>
        Public Sub Connect()
            Dim folder = Machines.Folder(Machine)
            If Not String.IsNullOrEmpty(_options.Username) AndAlso Path.GetFileName(folder) = "localhost" Then
                Throw New ManagementException("User credentials cannot be used for local connections")
            End If
        End Sub

    End Class

    Public Class ObjectQuery

        Friend ReadOnly QueryString As String

        Public Sub New(query As String)
            QueryString = query
        End Sub

    End Class

    Public Class ManagementObject

        Private ReadOnly _properties As List(Of KeyValuePair(Of String, String))

        Friend Sub New(properties As List(Of KeyValuePair(Of String, String)))
            _properties = properties
        End Sub

        ''' <summary>
        ''' A property missing from os.txt gives Nothing here, where the real object throws a
        ''' ManagementException (Not found).
        ''' </summary>
        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return Machines.Value(_properties, propertyName, Nothing)
            End Get
        End Property

    End Class

    Public Class ManagementObjectSearcher

        Private ReadOnly _scope As ManagementScope
        Private ReadOnly _query As ObjectQuery

        Public Sub New(scope As ManagementScope, query As ObjectQuery)
            _scope = scope
            _query = query
        End Sub

        Public Function [Get]() As List(Of ManagementObject)
            Dim wmiClass = Regex.Match(_query.QueryString, "from\s+(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
            If Not wmiClass.Equals("Win32_OperatingSystem", StringComparison.OrdinalIgnoreCase) Then Throw New ManagementException("Invalid class ")
            Return New List(Of ManagementObject) From {New ManagementObject(Machines.Values(Path.Combine(Machines.Folder(_scope.Machine), "os.txt")))}
        End Function

    End Class

End Namespace
