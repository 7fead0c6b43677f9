' Stand-in for the mail component's MailMan (the component is not served): only the members the
' roundtrip sensor calls. Its licence is a purchase check, and there is no key: UnlockComponent
' refuses every code, and while the component is locked its POP3 calls fail, with the reason in
' LastErrorXml under pop3-connect/error.
Public Class MailMan
    Implements IDisposable

    Private Const LockedReason As String = "The component is locked: the unlock code was refused."

    Private _unlocked As Boolean = False

    Public Property MailHost As String
    Public Property MailPort As Integer
    Public Property PopUsername As String
    Public Property PopPassword As String
    Public Property PopSsl As Boolean
    Public Property ConnectTimeout As Integer
    Public Property LastErrorXml As String = ""

    ''' <summary>
    ''' Refuses every code: no licence can be had for this stand-in.
    ''' </summary>
    Public Function UnlockComponent(unlockCode As String) As Boolean
        _unlocked = False
        LastErrorXml = Failure("UnlockComponent")
        Return _unlocked
    End Function

    ''' <summary>
    ''' The number of messages in the mailbox; -1 while locked.
    ''' </summary>
    Public Function CheckMail() As Integer
        LastErrorXml = Failure("CheckMail")
        Return -1
    End Function

    ''' <summary>
    ''' The headers of the messages fromIndex to toIndex; Nothing while locked.
    ''' </summary>
    Public Function GetHeaders(numBodyLines As Integer, fromIndex As Integer, toIndex As Integer) As EmailBundle
        LastErrorXml = Failure("GetHeaders")
        Return Nothing
    End Function

    Public Function DeleteEmail(email As Email) As Boolean
        LastErrorXml = Failure("DeleteEmail")
        Return False
    End Function

    ''' <summary>
    ''' Ends the POP3 session; a locked component has none.
    ''' </summary>
    Public Function Pop3EndSession() As Boolean
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _unlocked = False
    End Sub

    Private Function Failure(method As String) As String
        Return String.Format("<{0}><pop3-connect><host>{1}:{2}</host><error>{3}</error></pop3-connect></{0}>", method, Security.SecurityElement.Escape(MailHost), MailPort, LockedReason)
    End Function

End Class

''' <summary>
''' The messages that GetHeaders fetched.
''' </summary>
Public Class EmailBundle

    Private ReadOnly _emails As New List(Of Email)

    Public ReadOnly Property MessageCount As Integer
        Get
            Return _emails.Count
        End Get
    End Property

    Public Function GetEmail(index As Integer) As Email
        Return _emails(index)
    End Function

End Class

''' <summary>
''' One message's header fields, in order.
''' </summary>
Public Class Email

    Private ReadOnly _fields As New List(Of KeyValuePair(Of String, String))

    Public ReadOnly Property NumHeaderFields As Integer
        Get
            Return _fields.Count
        End Get
    End Property

    Public Function GetHeaderFieldName(index As Integer) As String
        Return _fields(index).Key
    End Function

    Public Function GetHeaderFieldValue(index As Integer) As String
        Return _fields(index).Value
    End Function

    ''' <summary>
    ''' The first field of that name (case ignored), or "" when there is none.
    ''' </summary>
    Public Function GetHeaderField(name As String) As String
        For Each field In _fields
            If String.Equals(field.Key, name, StringComparison.OrdinalIgnoreCase) Then Return field.Value
        Next
        Return ""
    End Function

End Class
