Imports System, System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Namespace TaskScheduler
#Region "TaskSchedulerConstants"
#Region "Enumerations"

    ''' <summary>Defines how the Task Scheduler service handles existing instances of the task when it starts a new instance of the task.</summary>
    Public Enum _TASK_INSTANCES_POLICY
        ''' <summary>Starts a new instance of the task, regardless of whether any other instances of the task are running.</summary>
        TASK_INSTANCES_PARALLEL = 0
        ''' <summary>Starts a new instance of the task after all other instances of the task are complete.</summary>
        TASK_INSTANCES_QUEUE = 1
        ''' <summary>Does not start a new instance if any other instances of the task are running.</summary>
        TASK_INSTANCES_IGNORE_NEW = 2
        ''' <summary>Stops other instances of the task before starting a new instance.</summary>
        TASK_INSTANCES_STOP_EXISTING = 3
    End Enum

    ''' <summary>Specifies the characteristics of the logon account associated with the task created.</summary>
    Public Enum _TASK_PROCESSTOKENSID
        ''' <summary>Runs the task with the default security descriptor.</summary>
        TASK_PROCESSTOKENSID_NONE = 0
        ''' <summary>Adds the Logon SID and default SID to the created user token for the task.</summary>
        TASK_PROCESSTOKENSID_UNRESTRICTED = 1
        ''' <summary>Adds the Logon SID, Local System SID, and default SID to the created user token for the task.</summary>
        TASK_PROCESSTOKENSID_DEFAULT = 2
    End Enum

    ''' <summary>Specifies the run level of the tasks that are created or updated.</summary>
    Public Enum _TASK_RUNLEVEL
        ''' <summary>Specifies least-privilege (LUA) access.</summary>
        TASK_RUNLEVEL_LUA = 0
        ''' <summary>Specifies the highest-available privileges that apply for a task.</summary>
        TASK_RUNLEVEL_HIGHEST = 1
    End Enum

    ''' <summary>Defines the running options for a registered task.</summary>
    Public Enum _TASK_RUN_FLAGS As Integer
        ''' <summary>Enables a registered task to run, if it is disabled, using the SDDL specified in the registered task. If a task is already running, a new instance will not be created.</summary>
        TASK_RUN_NO_FLAGS = &H0
        ''' <summary>Enables a registered task to be run with the current credential, if the registered task contains only a <b>Principal</b> that is the current user and the current user is running in an interactive session. </summary>
        TASK_RUN_AS_SELF = &H1
        ''' <summary>Enables a registered task to run, if it is disabled or if a task is already running, a new instance will be created.</summary>
        TASK_RUN_IGNORE_CONSTRAINTS = &H2
        ''' <summary>Enables a registered task to be run in the session specified.</summary>
        TASK_RUN_USE_SESSION_ID = &H4
        ''' <summary>Enables a registered task to be run under the user specified.</summary>
        TASK_RUN_USER_SID = &H8
    End Enum

    ''' <summary>Task Session state change constants</summary>
    Public Enum _TASK_SESSION_STATE_CHANGE_TYPE
        ''' <summary>
        ''' These values are exchanged with the Task Scheduler service as plain numbers, so each
        ''' must keep its exact value. No member is 0, so an unset variable of this type matches
        ''' none of them.
        ''' </summary>
        TASK_CONSOLE_CONNECT = 1
        ''' <summary>
        ''' Each disconnect value is its matching connect value plus one.
        ''' </summary>
        TASK_CONSOLE_DISCONNECT = 2
        ''' <summary>
        ''' The remote pair stands for a session joined from another computer; the console pair
        ''' above stands for the local console.
        ''' </summary>
        TASK_REMOTE_CONNECT = 3
        TASK_REMOTE_DISCONNECT = 4
        ''' <summary>
        ''' The numbering skips 5 and 6, so the members are not a contiguous range. A range check
        ''' such as 1 to 8 would accept two values with no member, and an array indexed by value
        ''' would hold two unused slots.
        ''' </summary>
        TASK_SESSION_LOCK = 7
        ''' <summary>
        ''' This is the lock value plus one, the same pairing the connect and disconnect members
        ''' use.
        ''' </summary>
        TASK_SESSION_UNLOCK = 8
    End Enum

    ''' <summary>Describes the returned state of a registered task.</summary>
    Public Enum _TASK_STATE
        ''' <summary>The state of the task is unknown.</summary>
        TASK_STATE_UNKNOWN = 0
        ''' <summary>The task is registered but disabled and no instances of the task are queued or running. The task cannot be run until it is enabled.</summary>
        TASK_STATE_DISABLED = 1
        ''' <summary>Instances of the task are queued.</summary>
        TASK_STATE_QUEUED = 2
        ''' <summary>The task is ready to be executed, but no instances are running.</summary>
        TASK_STATE_READY = 3
        ''' <summary>One or more instances of the task is running.</summary>
        TASK_STATE_RUNNING = 4
    End Enum
#End Region
#End Region
End Namespace
