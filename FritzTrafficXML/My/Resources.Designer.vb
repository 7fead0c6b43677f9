Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The strongly typed access to Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("FritzTrafficXML.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The HTTP POST of a TR-064 SOAP call, with the [ip], [service], [command] and [length]
        ''' placeholders.
        ''' </summary>
        Friend ReadOnly Property WAN_POST() As String
            Get
                Return ResourceManager.GetString("WAN_POST")
            End Get
        End Property
    End Module
End Namespace
