Imports System
Imports System.Collections.Generic
Imports System.Messaging
Imports System.ServiceProcess
Imports System.Collections.ObjectModel

Module MessageCounter

    Private Журнал As b = New b()

    Private ИмяПользователя As String = String.Empty
    Private Пароль As String = String.Empty
    Private ТипОчереди As String = p.ev(-1264684932)
    Private ИмяОчереди As String = String.Empty
    Private ИмяСервера As String = p.ev(-1264684946)
    Private СерверПрослушки As String = p.ev(-1264684946)
    Private Прошло As Integer = 0

    Private Искать_ТипОчереди_Public As Boolean = False
    Private Искать_ТипОчереди_Private As Boolean = False

    Private _счетчик As Integer = 0

    <STAThread()>
    Public Sub Main()
        Dim Олицетворение As m = Nothing
        ' Олицетворение is created only when a user name was given. Finally calls kh on it even
        ' when a later step throws.
        Try
            ПараметрыКоманднойСтроки()
            If ИмяПользователя.Trim.Length > 0 Then
                Олицетворение = New m(ИмяПользователя, Пароль)
                Олицетворение.kg()
            End If
            ПроверятьСостояние()
            Dim ПодсчетОбъема As Boolean = True
            ' The public flag takes precedence: when both flags are set, only the queue list is
            ' printed.
            If ПодсчетОбъема = Искать_ТипОчереди_Public Then
                ВывестиСписокОчередей()
            ElseIf ПодсчетОбъема = Искать_ТипОчереди_Private Then
                ОтправитьТестовыеСообщения()
            Else
                ИзмерятьОбъемПочты()
            End If
        Catch ex As Exception
            c.bw(ex, Журнал, True)
        Finally
            If Олицетворение IsNot Nothing Then
                Олицетворение.kh()
            End If
        End Try
    End Sub

    Private Sub ПараметрыКоманднойСтроки()
        Dim Аргументы As ReadOnlyCollection(Of String) = My.Application.CommandLineArgs
        If (Аргументы Is Nothing) Then
            ПустойМассивПараметров()
        End If

        Dim Аргумент As String
        Dim Префикс4 As String
        Dim Префикс3 As String
        Dim Ключ As String
        For Each Аргумент In Аргументы
            ' Both blocks run on each argument. An argument only as long as a prefix carries no
            ' value and is ignored.
            If (Аргумент.Length > 4) Then
                Префикс4 = Аргумент.Substring(0, 4)
                If (Префикс4 = p.ev(-1264685026)) OrElse (Префикс4 = p.ev(-1264685035)) Then
                    ИмяОчереди = Аргумент.Substring(4)
                ElseIf (Префикс4 = p.ev(-1264685056)) OrElse (Префикс4 = p.ev(-1264684993)) Then
                    ТипОчереди = Аргумент.Substring(4)
                End If
            End If
            If (Аргумент.Length > 3) Then
                Префикс3 = Аргумент.Substring(0, 3)
                If (Префикс3 = p.ev(-1264685014)) OrElse (Префикс3 = p.ev(-1264685024)) Then
                    ИмяПользователя = Аргумент.Substring(3)
                ElseIf (Префикс3 = p.ev(-1264684834)) OrElse (Префикс3 = p.ev(-1264684844)) Then
                    Пароль = Аргумент.Substring(3)
                ElseIf (Префикс3 = p.ev(-1264684862)) OrElse (Префикс3 = p.ev(-1264684805)) Then
                    ИмяСервера = Аргумент.Substring(3)
                ElseIf (Префикс3 = p.ev(-1264684815)) OrElse (Префикс3 = p.ev(-1264684817)) Then
                    Прошло = CInt(Аргумент.Substring(3))
                End If
            End If
            If (Аргумент.Length = 2) Then
                Ключ = Аргумент
                If (Ключ = p.ev(-1264684827)) Then
                    Искать_ТипОчереди_Public = True
                ElseIf (Ключ = p.ev(-1264684910)) Then
                    Искать_ТипОчереди_Private = True
                End If
            End If
        Next
        Журнал.bu(Аргументы, New String() {ИмяПользователя, Пароль})
        If (ИмяПользователя = p.ev(-1264684917)) Then
            ИмяПользователя = String.Empty
        End If
        ' A queue name is required for every mode except the queue list.
        If ((ИмяОчереди = String.Empty) AndAlso Not (Искать_ТипОчереди_Public)) Then
            ПустойМассивПараметров()
        End If
        Пароль = c.bx(Пароль)
        ОпределитьИмяСервера()
    End Sub

    Private Sub ОпределитьИмяСервера()
        СерверПрослушки = ИмяСервера
        If c.jx(ИмяСервера) Then
            ИмяСервера = p.ev(-1264681396)
        Else
            Dim СокетаAddress As System.Net.IPAddress = Nothing
            ' For an IP address, the reverse-lookup host name is cut at its first dot. Any other
            ' name stays unchanged, and a failed lookup throws.
            If System.Net.IPAddress.TryParse(ИмяСервера, СокетаAddress) Then
                Dim ПолноеИмя As String = System.Net.Dns.GetHostEntry(СокетаAddress).HostName
                Dim Разбиение() As Char = {"."c}
                ИмяСервера = ПолноеИмя.Split(Разбиение)(0)
            End If
        End If
    End Sub

    Private Sub ПроверятьСостояние()
        If Not Искать_ТипОчереди_Public Then
            Журнал.bu(p.ev(-1264684924), True)
        End If

        Dim controller As ServiceController = New ServiceController(p.ev(-1264684736))
        If (controller.Status <> ServiceControllerStatus.Running) Then
            Throw New Exception(String.Format(p.ev(-1264684673), controller.Status.ToString))
        End If
        If Not Искать_ТипОчереди_Public Then
            Журнал.bu(p.ev(-1264684744), True)
        End If
        If Not Искать_ТипОчереди_Public Then
            Журнал.bu(p.ev(-1264684593), True)
        End If
        ' The remote check is skipped when ИмяСервера holds the fallback value or c.jx accepts it.
        If (ИмяСервера <> p.ev(-1264681396)) AndAlso Not c.jx(ИмяСервера) Then
            controller = New ServiceController(p.ev(-1264684736), СерверПрослушки)
            If (controller.Status <> ServiceControllerStatus.Running) Then
                Throw New Exception(String.Format(p.ev(-1264684672), СерверПрослушки))
            End If
            If Not Искать_ТипОчереди_Public Then
                Журнал.bu(String.Format(p.ev(-1264683435), СерверПрослушки), True)
            End If
        End If
    End Sub

    Private Function ПолучитьОчередь() As String
        Dim queueArray() As MessageQueue
        ' Any type other than the one checked here falls back to private queues.
        If (ТипОчереди.ToUpper = p.ev(-1264683494)) Then
            Журнал.bu(p.ev(-1264683497), True)
            queueArray = MessageQueue.GetPublicQueuesByMachine(ИмяСервера)
        Else
            Журнал.bu(p.ev(-1264683468), True)
            queueArray = MessageQueue.GetPrivateQueuesByMachine(ИмяСервера)
        End If
        Dim str As String = String.Empty

        Dim queue As MessageQueue
        For Each queue In queueArray
            ' The first queue whose name ends with ИмяОчереди wins. EndsWith is case-sensitive,
            ' and a short name can match the tail of a longer one.
            If queue.QueueName.EndsWith(ИмяОчереди) Then
                Журнал.bu(p.ev(-1264683318), True)
                str = queue.Path
                Exit For
            End If
        Next
        ' Thrown when no queue matched, including when the machine returned none.
        If (str = String.Empty) Then
            Throw New Exception(p.ev(-1264683274))
        End If
        Return str
    End Function

    Private Sub ВывестиСписокОчередей()
        Dim Список As List(Of String) = New List(Of String)
        ' Each lookup has its own Try, so if one fails, the other list is still printed.
        Try
            Dim Очереди As MessageQueue() = MessageQueue.GetPublicQueuesByMachine(ИмяСервера)
            Dim Очередь As MessageQueue
            For Each Очередь In Очереди
                ' Only the last backslash segment is kept. The join separator is replaced inside
                ' names, so the printed list splits back cleanly.
                Dim Элементы As String() = Очередь.QueueName.Split("\"c)
                Список.Add(Элементы(Элементы.Length - 1).Replace(p.ev(-1264681694), p.ev(-1264683386)))
            Next
        Catch e1 As Exception
        End Try
        Список.Add(p.ev(-1264683329))
        Try
            Dim Очереди As MessageQueue() = MessageQueue.GetPrivateQueuesByMachine(ИмяСервера)
            Dim Очередь As MessageQueue
            For Each Очередь In Очереди
                Dim Элементы As String() = Очередь.QueueName.Split("\"c)
                Список.Add(Элементы(Элементы.Length - 1).Replace(p.ev(-1264681694), p.ev(-1264683386)))
            Next
        Catch e2 As Exception
        End Try

        Console.WriteLine(String.Join(p.ev(-1264681694), Список.ToArray))
    End Sub

    Private Sub ИзмерятьОбъемПочты()

        Dim Отчет As Integer = 0
        Dim dateTime1 As DateTime = DateTime.Now
        Dim flag As Boolean = False
        ' The WMI count is tried only without an age filter, since it gives one total and no
        ' arrival times. If it throws, flag stays False and the messages are enumerated instead.
        If (Прошло = 0) Then
            Журнал.bu(p.ev(-1264683337), True)
            Try
                Integer.TryParse(ЗапроситьКоличествоWMI(), Отчет)
                flag = True
            Catch exception1 As Exception
                Журнал.bu(p.ev(-1264683353), True)
            End Try
        End If

        If Not (flag) Then
            Журнал.bu(p.ev(-1264683185), True)
            ' Using closes the queue after the count, and when the count fails.
            Using queue As New MessageQueue(ПолучитьОчередь, QueueAccessMode.Peek)
                ' SetAll makes every message property readable, including ArrivedTime, which the
                ' age test needs.
                queue.MessageReadPropertyFilter.SetAll()

                Отчет = ПодсчитатьСообщения(queue)
            End Using
            Журнал.bu(String.Format(p.ev(-1264683168), _счетчик, (DateTime.Now - dateTime1).TotalSeconds), True)
        End If
        c.bw(Отчет, p.ev(-1264681510), c.bo.ok, False, Журнал)
    End Sub

    Private Sub ОтправитьТестовыеСообщения()
        ' Using closes the queue when a send fails too.
        Using Очередь As New MessageQueue(ПолучитьОчередь, QueueAccessMode.SendAndReceive)
            Журнал.bu(p.ev(-1264683215), True)
            Очередь.DefaultPropertiesToSend.Recoverable = True
            For index As Integer = 1 To 10
                Очередь.Send(p.ev(-1264683060), p.ev(-1264683011))
            Next
            Очередь.Close()
        End Using
    End Sub

    Private Function ЗапроситьКоличествоWMI() As String
        ' Keeps the third part of the path split on ':'. A path with fewer than two colons throws
        ' IndexOutOfRangeException.
        Dim ПутьОчереди As String = ПолучитьОчередь.Split(New Char() {":"c})(2)
        Dim ПараметрыПодключения As New System.Management.ConnectionOptions
        If (ИмяПользователя.Length > 0) Then
            ПараметрыПодключения.Username = ИмяПользователя
            ПараметрыПодключения.Password = Пароль
            ПараметрыПодключения.Impersonation = System.Management.ImpersonationLevel.Impersonate
        End If
        Dim БазовыйПоиск As System.Management.ManagementScope = New System.Management.ManagementScope(p.ev(-1264681323) & ИмяСервера & p.ev(-1264683028), ПараметрыПодключения)
        ' If connecting with the given credentials raises a ManagementException, the scope is
        ' rebuilt without credentials and connected once more.
        Try
            БазовыйПоиск.Connect()
        Catch ex As System.Management.ManagementException
            БазовыйПоиск = New System.Management.ManagementScope(p.ev(-1264681323) & ИмяСервера & p.ev(-1264683028))
            БазовыйПоиск.Connect()
        End Try
        Dim AllServices As New System.Management.ObjectQuery(p.ev(-1264683118))
        Dim Инструмент As New System.Management.ManagementObjectSearcher(БазовыйПоиск, AllServices)
        ' Both sides are lowercased and '/' becomes '\', so case or slash differences do not
        ' prevent a match.
        Dim СравниваемаяСтрока As String = ПутьОчереди.ToLower.Replace("/"c, "\"c)
        Журнал.bu(String.Format(p.ev(-1264683943), СравниваемаяСтрока), True)
        For Each Запись As System.Management.ManagementObject In Инструмент.Get
            Журнал.bu(CStr(Запись(p.ev(-1264683921))).ToLower.Replace("/"c, "\"c), True)
            If CStr(Запись(p.ev(-1264683921))).ToLower.Replace("/"c, "\"c) = СравниваемаяСтрока Then
                Журнал.bu(p.ev(-1264684006), True)
                Return CStr(Запись(p.ev(-1264684010)))
            End If
        Next
        Журнал.bu(p.ev(-1264683976), True)
        Return p.ev(-1264684508)
    End Function

    Private Function ПодсчитатьСообщения(Очередь As MessageQueue) As Integer

        Журнал.bv(p.ev(-1264683992), True)

        Dim Количество As Integer = 0
        ' The queue was opened with Peek access, so enumeration leaves every message in place.
        ' Using disposes the enumerator even when counting stops early.
        Using enumerator As MessageEnumerator = Очередь.GetMessageEnumerator2()
            enumerator.Reset()
            Try
                ' A MessageQueueException ends the loop, and the count gathered so far is returned
                ' as the result.
                Do While enumerator.MoveNext()
                    Dim message As Message = enumerator.Current
                    ' A message counts only when it arrived more than Прошло minutes ago. With
                    ' Прошло = 30, a message that arrived at 10:00 is counted from 10:30 on. With
                    ' 0, every message already in the queue counts.
                    If (message.ArrivedTime.AddMinutes(Прошло) < DateTime.Now) Then
                        Количество = (Количество + 1)
                    End If
                    ' _счетчик counts every message seen, whatever its age. It feeds the timing
                    ' log, and every 1000th message adds a progress entry.
                    _счетчик = (_счетчик + 1)
                    If (_счетчик Mod 1000) = 0 Then
                        Журнал.bv(p.ev(-1264681396), True)
                    End If
                Loop
            Catch exception As MessageQueueException
            End Try
        End Using
        Журнал.bu(p.ev(-1264681396), True)
        Return Количество
    End Function

    Private Sub ПустойМассивПараметров()
        Dim Свойства As List(Of String) = New List(Of String)
        Свойства.Add(p.ev(-1264683817))
        Свойства.Add(p.ev(-1264683794))
        Свойства.Add(p.ev(-1264683904))
        Свойства.Add(p.ev(-1264683683))
        Свойства.Add(p.ev(-1264683772))
        Свойства.Add(p.ev(-1264683546))
        c.bw(p.ev(-1264683601), Свойства, Журнал, p.ev(-1264686588))
    End Sub

End Module
