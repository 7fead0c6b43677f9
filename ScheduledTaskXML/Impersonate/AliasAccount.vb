Imports System.Runtime.InteropServices
Imports System.Security.Principal

Namespace Impersonate

    ''' <summary>
    ''' Runs the calls between BeginImpersonation and EndImpersonation as another Windows account,
    ''' given as "domain\user" or "user".
    ''' </summary>
    Public Class AliasAccount

        Private Const LOGON32_LOGON_INTERACTIVE As Integer = 2
        Private Const LOGON32_PROVIDER_DEFAULT As Integer = 0

        <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)>
        Private Shared Function LogonUser(userName As String, domain As String, password As String, logonType As Integer, logonProvider As Integer, ByRef token As IntPtr) As Boolean
        End Function

        <DllImport("kernel32.dll", SetLastError:=True)>
        Private Shared Function CloseHandle(handle As IntPtr) As Boolean
        End Function

        Private ReadOnly _user As String
        Private ReadOnly _domain As String
        Private ReadOnly _password As String
        ''' <summary>
        ''' Holds the handle from LogonUser. IntPtr.Zero means no handle is open, which
        ''' EndImpersonation checks before closing it.
        ''' </summary>
        Private _token As IntPtr = IntPtr.Zero
        Private _context As WindowsImpersonationContext

        Public Sub New(user As String, password As String)
            Dim index = user.IndexOf("\"c)
            ' With no backslash, IndexOf returns -1, so the domain is "." (the local account
            ' database) and Substring(0) keeps the whole name. "corp\ann" gives "corp" and "ann";
            ' "ann" gives "." and "ann".
            _domain = If(index >= 0, user.Substring(0, index), ".")
            _user = user.Substring(index + 1)
            _password = password
        End Sub

        Public Sub BeginImpersonation()
            If Not LogonUser(_user, _domain, _password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, _token) Then
                ' SetLastError on the import lets GetLastWin32Error return LogonUser's failure
                ' code, which the exception turns into the system message.
                Throw New ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
            End If
            ' Impersonation applies to the calling thread until Undo is called.
            _context = WindowsIdentity.Impersonate(_token)
        End Sub

        ''' <summary>
        ''' Undoes the impersonation; safe to call when it never began.
        ''' </summary>
        Public Sub EndImpersonation()
            If _context IsNot Nothing Then _context.Undo()
            _context = Nothing
            If _token <> IntPtr.Zero Then CloseHandle(_token)
            ' Both fields are reset, so a second EndImpersonation call does nothing.
            _token = IntPtr.Zero
        End Sub

    End Class

End Namespace
