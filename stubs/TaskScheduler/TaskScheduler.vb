' Stand-in for the Windows Task Scheduler, under the names of the Microsoft.Win32.TaskScheduler
' library. That library (NuGet package TaskScheduler) only drives the Windows Task Scheduler
' service through COM, which is not on this machine, so this stand-in is built instead. It holds
' only the members this program calls. It schedules and launches nothing: it keeps each registered
' task as one small XML file on this machine, so that registering a task, looking it up and
' deleting it act on the same tasks across instances and process runs.
'
' The folder is <LocalApplicationData>/TaskSchedulerStandIn/Tasks, or the folder named by the
' environment variable TASKSCHEDULER_STANDIN_DIR when that is set (tests use it to keep apart).
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml.Linq

Namespace Microsoft.Win32.TaskScheduler

    ''' <summary>How a task runs with respect to privileges.</summary>
    Public Enum TaskRunLevel
        Highest = 1
    End Enum

    ''' <summary>How the task's account logs on when the task runs.</summary>
    Public Enum TaskLogonType
        Password = 1
        S4U = 2
    End Enum

    ''' <summary>What RegisterTaskDefinition does with the task's name.</summary>
    Public Enum TaskCreation
        ''' <summary>Registers the task, replacing any task of the same name.</summary>
        CreateOrUpdate = 1
    End Enum

    ''' <summary>Days of the week, as flags that can be added together.</summary>
    <Flags>
    Public Enum DaysOfTheWeek As Short
        Sunday = 1
        Monday = 2
        Tuesday = 4
        Wednesday = 8
        Thursday = 16
        Friday = 32
        Saturday = 64
    End Enum

    ''' <summary>Reads and writes the task files.</summary>
    Friend NotInheritable Class TaskStore
        Private Sub New()
        End Sub

        Friend Const FolderVariable As String = "TASKSCHEDULER_STANDIN_DIR"

        Friend Shared Function Folder() As String
            Dim custom = Environment.GetEnvironmentVariable(FolderVariable)
            If Not String.IsNullOrEmpty(custom) Then Return custom
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create),
                                "TaskSchedulerStandIn", "Tasks")
        End Function

        ''' <summary>The task's path without leading or trailing backslashes; "\Name" and "Name" are the same task.</summary>
        Friend Shared Function NormalizePath(taskPath As String) As String
            If taskPath Is Nothing Then Throw New ArgumentNullException(NameOf(taskPath))
            Dim p = taskPath.Trim().Trim("\"c)
            If p.Length = 0 Then Throw New ArgumentException("A task needs a name.", NameOf(taskPath))
            Return p
        End Function

        ''' <summary>The file of a task: letters and digits kept, every other character written as %XXXX.</summary>
        Friend Shared Function FileOf(taskPath As String) As String
            Dim name As New StringBuilder()
            For Each c In NormalizePath(taskPath)
                If Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "-"c OrElse c = " "c Then
                    name.Append(c)
                Else
                    name.Append("%"c).Append((AscW(c) And &HFFFF).ToString("X4", CultureInfo.InvariantCulture))
                End If
            Next
            Return Path.Combine(Folder(), name.ToString() & ".task.xml")
        End Function

        Friend Shared Sub Save(taskPath As String, definition As TaskDefinition)
            Dim file = FileOf(taskPath)
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            Dim doc As New XDocument(New XElement("Task",
                                                  New XAttribute("path", NormalizePath(taskPath)),
                                                  definition.ToXml()))
            ' Written beside the target first, so a reader never sees half a file.
            Dim temp = file & "." & Guid.NewGuid().ToString("N") & ".tmp"
            doc.Save(temp)
            IO.File.Copy(temp, file, True)
            IO.File.Delete(temp)
        End Sub

        Friend Shared Function Load(taskPath As String) As TaskDefinition
            Dim file = FileOf(taskPath)
            If Not IO.File.Exists(file) Then Return Nothing
            Dim doc = XDocument.Load(file)
            Return TaskDefinition.FromXml(doc.Root.Element("Definition"))
        End Function

        Friend Shared Function Delete(taskPath As String) As Boolean
            Dim file = FileOf(taskPath)
            If Not IO.File.Exists(file) Then Return False
            IO.File.Delete(file)
            Return True
        End Function

        Friend Shared Function Attr(e As XElement, name As String) As String
            Dim a = e.Attribute(name)
            Return If(a Is Nothing, Nothing, a.Value)
        End Function

        Friend Shared Function IntAttr(e As XElement, name As String) As Integer
            Dim s = Attr(e, name)
            If String.IsNullOrEmpty(s) Then Return 0
            Return Integer.Parse(s, CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>A connection to the task scheduler of this machine.</summary>
    Public Class TaskService
        Implements IDisposable

        Private _disposed As Boolean

        Public Sub New()
        End Sub

        ''' <summary>The folder the program registers its tasks in.</summary>
        Public ReadOnly Property RootFolder As TaskFolder
            Get
                CheckOpen()
                Return New TaskFolder()
            End Get
        End Property

        ''' <summary>A new, empty task definition, to be filled and registered with RootFolder.</summary>
        Public Function NewTask() As TaskDefinition
            CheckOpen()
            Return New TaskDefinition()
        End Function

        ''' <summary>The registered task of that path, or Nothing when there is none.</summary>
        Public Function GetTask(taskPath As String) As Task
            CheckOpen()
            Dim definition = TaskStore.Load(taskPath)
            If definition Is Nothing Then Return Nothing
            Return New Task(TaskStore.NormalizePath(taskPath), definition)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _disposed = True
        End Sub

        Private Sub CheckOpen()
            If _disposed Then Throw New ObjectDisposedException(NameOf(TaskService))
        End Sub
    End Class

    ''' <summary>The folder of registered tasks.</summary>
    Public Class TaskFolder
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Registers (saves) the task under its path and gives it back as registered. The account
        ''' and logon type are kept in the task's Principal; the password is used by nothing here and
        ''' is never written down.
        ''' </summary>
        Public Function RegisterTaskDefinition(taskPath As String, definition As TaskDefinition, createType As TaskCreation,
                                               userId As String, password As String, logonType As TaskLogonType,
                                               sddl As String) As Task
            If definition Is Nothing Then Throw New ArgumentNullException(NameOf(definition))
            Dim name = TaskStore.NormalizePath(taskPath)
            If logonType = TaskLogonType.Password AndAlso String.IsNullOrEmpty(userId) Then
                Throw New ArgumentException("A task that logs on with a password needs a user.", NameOf(userId))
            End If
            If userId IsNot Nothing Then definition.Principal.UserId = userId
            definition.Principal.LogonType = logonType
            TaskStore.Save(name, definition)
            Return New Task(name, TaskStore.Load(name))
        End Function

        ''' <summary>Deletes the registered task of that name.</summary>
        ''' <param name="exceptionOnNotExists">When True, a missing task throws FileNotFoundException.</param>
        Public Sub DeleteTask(name As String, exceptionOnNotExists As Boolean)
            If Not TaskStore.Delete(name) AndAlso exceptionOnNotExists Then
                Throw New FileNotFoundException("The task '" & TaskStore.NormalizePath(name) & "' does not exist.")
            End If
        End Sub
    End Class

    ''' <summary>A registered task.</summary>
    Public Class Task
        Private ReadOnly _path As String
        Private ReadOnly _definition As TaskDefinition

        Friend Sub New(taskPath As String, definition As TaskDefinition)
            _path = taskPath
            _definition = definition
        End Sub

        Public ReadOnly Property Definition As TaskDefinition
            Get
                Return _definition
            End Get
        End Property

        ''' <summary>Whether the task may run; this stand-in runs none either way.</summary>
        Public Property Enabled As Boolean = True
    End Class

    ''' <summary>What a task is: its description, account, triggers and actions.</summary>
    Public Class TaskDefinition
        Private ReadOnly _registrationInfo As New TaskRegistrationInfo()
        Private ReadOnly _principal As New TaskPrincipal()
        Private ReadOnly _triggers As New TriggerCollection()
        Private ReadOnly _actions As New ActionCollection()

        Friend Sub New()
        End Sub

        Public ReadOnly Property RegistrationInfo As TaskRegistrationInfo
            Get
                Return _registrationInfo
            End Get
        End Property

        Public ReadOnly Property Principal As TaskPrincipal
            Get
                Return _principal
            End Get
        End Property

        Public ReadOnly Property Triggers As TriggerCollection
            Get
                Return _triggers
            End Get
        End Property

        Public ReadOnly Property Actions As ActionCollection
            Get
                Return _actions
            End Get
        End Property

        Friend Function ToXml() As XElement
            Dim triggers As New XElement("Triggers")
            For Each t In _triggers.Items
                triggers.Add(t.ToXml())
            Next
            Dim actions As New XElement("Actions")
            For Each a In _actions.Items
                actions.Add(a.ToXml())
            Next
            Return New XElement("Definition",
                                New XElement("RegistrationInfo", New XAttribute("description", If(_registrationInfo.Description, ""))),
                                New XElement("Principal",
                                             New XAttribute("userId", If(_principal.UserId, "")),
                                             New XAttribute("logonType", CInt(_principal.LogonType).ToString(CultureInfo.InvariantCulture)),
                                             New XAttribute("runLevel", CInt(_principal.RunLevel).ToString(CultureInfo.InvariantCulture))),
                                triggers, actions)
        End Function

        Friend Shared Function FromXml(e As XElement) As TaskDefinition
            Dim d As New TaskDefinition()
            Dim info = e.Element("RegistrationInfo")
            If info IsNot Nothing Then d._registrationInfo.Description = TaskStore.Attr(info, "description")
            Dim p = e.Element("Principal")
            If p IsNot Nothing Then
                d._principal.UserId = TaskStore.Attr(p, "userId")
                d._principal.LogonType = CType(TaskStore.IntAttr(p, "logonType"), TaskLogonType)
                d._principal.RunLevel = CType(TaskStore.IntAttr(p, "runLevel"), TaskRunLevel)
            End If
            For Each t In e.Element("Triggers").Elements()
                d._triggers.Add(Trigger.FromXml(t))
            Next
            For Each a In e.Element("Actions").Elements()
                d._actions.Add(Action.FromXml(a))
            Next
            Return d
        End Function
    End Class

    Public Class TaskRegistrationInfo
        Friend Sub New()
        End Sub

        Public Property Description As String
    End Class

    ''' <summary>The account a task runs as.</summary>
    Public Class TaskPrincipal
        Friend Sub New()
        End Sub

        Public Property RunLevel As TaskRunLevel
        Public Property UserId As String
        Public Property LogonType As TaskLogonType
    End Class

    ''' <summary>The triggers of a task, in the order they were added.</summary>
    Public Class TriggerCollection
        Friend ReadOnly Items As New List(Of Trigger)

        Friend Sub New()
        End Sub

        Public Function Add(unboundTrigger As Trigger) As Trigger
            If unboundTrigger Is Nothing Then Throw New ArgumentNullException(NameOf(unboundTrigger))
            Items.Add(unboundTrigger)
            Return unboundTrigger
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    ''' <summary>The actions of a task, in the order they were added.</summary>
    Public Class ActionCollection
        Friend ReadOnly Items As New List(Of Action)

        Friend Sub New()
        End Sub

        Public Function Add(action As Action) As Action
            If action Is Nothing Then Throw New ArgumentNullException(NameOf(action))
            Items.Add(action)
            Return action
        End Function
    End Class

    ''' <summary>Something a task does when it runs.</summary>
    Public MustInherit Class Action
        Friend Sub New()
        End Sub

        Friend MustOverride Function ToXml() As XElement

        Friend Shared Function FromXml(e As XElement) As Action
            Select Case e.Name.LocalName
                Case "Exec"
                    Return New ExecAction(TaskStore.Attr(e, "path"), TaskStore.Attr(e, "arguments"), TaskStore.Attr(e, "workingDirectory"))
                Case Else
                    Throw New InvalidDataException("Unknown action '" & e.Name.LocalName & "' in a task file.")
            End Select
        End Function
    End Class

    ''' <summary>Runs a program with arguments.</summary>
    Public Class ExecAction
        Inherits Action

        Private ReadOnly _path As String
        Private ReadOnly _arguments As String
        Private ReadOnly _workingDirectory As String

        Public Sub New(path As String, arguments As String, workingDirectory As String)
            _path = path
            _arguments = arguments
            _workingDirectory = workingDirectory
        End Sub

        Friend Overrides Function ToXml() As XElement
            Dim e As New XElement("Exec", New XAttribute("path", If(_path, "")))
            If _arguments IsNot Nothing Then e.Add(New XAttribute("arguments", _arguments))
            If _workingDirectory IsNot Nothing Then e.Add(New XAttribute("workingDirectory", _workingDirectory))
            Return e
        End Function
    End Class

    ''' <summary>How often a trigger fires again after it starts.</summary>
    Public Class RepetitionPattern
        Friend Sub New()
        End Sub

        ''' <summary>The time between two runs; TimeSpan.Zero for no repetition.</summary>
        Public Property Interval As TimeSpan
    End Class

    ''' <summary>When a task starts. The program sets these members by name (CallByName).</summary>
    Public MustInherit Class Trigger
        Private ReadOnly _repetition As New RepetitionPattern()

        Friend Sub New()
        End Sub

        ''' <summary>The first time the trigger fires.</summary>
        Public Property StartBoundary As DateTime

        ''' <summary>The trigger's own name or label.</summary>
        Public Property Id As String

        Public ReadOnly Property Repetition As RepetitionPattern
            Get
                Return _repetition
            End Get
        End Property

        Friend MustOverride ReadOnly Property Kind As String

        Friend Overridable Sub WriteTo(e As XElement)
        End Sub

        Friend Overridable Sub ReadFrom(e As XElement)
        End Sub

        Friend Function ToXml() As XElement
            Dim e As New XElement(Kind,
                                  New XAttribute("startBoundary", StartBoundary.ToString("o", CultureInfo.InvariantCulture)),
                                  New XAttribute("interval", Repetition.Interval.ToString("c", CultureInfo.InvariantCulture)))
            If Id IsNot Nothing Then e.Add(New XAttribute("id", Id))
            WriteTo(e)
            Return e
        End Function

        Friend Shared Function FromXml(e As XElement) As Trigger
            Dim t As Trigger
            Select Case e.Name.LocalName
                Case "Time" : t = New TimeTrigger()
                Case "Daily" : t = New DailyTrigger()
                Case "Weekly" : t = New WeeklyTrigger(CType(0, DaysOfTheWeek), 1)
                Case Else : Throw New InvalidDataException("Unknown trigger '" & e.Name.LocalName & "' in a task file.")
            End Select
            t.StartBoundary = DateTime.Parse(TaskStore.Attr(e, "startBoundary"), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
            t.Repetition.Interval = TimeSpan.ParseExact(TaskStore.Attr(e, "interval"), "c", CultureInfo.InvariantCulture)
            t.Id = TaskStore.Attr(e, "id")
            t.ReadFrom(e)
            Return t
        End Function
    End Class

    ''' <summary>Fires once at StartBoundary (and again every Repetition.Interval when set).</summary>
    Public Class TimeTrigger
        Inherits Trigger

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Time"
            End Get
        End Property
    End Class

    ''' <summary>Fires at StartBoundary's time of day every DaysInterval days.</summary>
    Public Class DailyTrigger
        Inherits Trigger

        Private _daysInterval As Short = 1

        Public Sub New()
        End Sub

        Public Property DaysInterval As Short
            Get
                Return _daysInterval
            End Get
            Set(value As Short)
                If value < 1 Then Throw New ArgumentOutOfRangeException(NameOf(value), "DaysInterval must be at least 1.")
                _daysInterval = value
            End Set
        End Property

        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Daily"
            End Get
        End Property

        Friend Overrides Sub WriteTo(e As XElement)
            e.Add(New XAttribute("daysInterval", _daysInterval.ToString(CultureInfo.InvariantCulture)))
        End Sub

        Friend Overrides Sub ReadFrom(e As XElement)
            _daysInterval = CShort(TaskStore.IntAttr(e, "daysInterval"))
        End Sub
    End Class

    ''' <summary>Fires at StartBoundary's time of day on the DaysOfWeek, every weeksInterval weeks.</summary>
    Public Class WeeklyTrigger
        Inherits Trigger

        Private _weeksInterval As Short

        Public Sub New(daysOfWeek As DaysOfTheWeek, weeksInterval As Short)
            If weeksInterval < 1 Then Throw New ArgumentOutOfRangeException(NameOf(weeksInterval), "weeksInterval must be at least 1.")
            Me.DaysOfWeek = daysOfWeek
            _weeksInterval = weeksInterval
        End Sub

        Public Property DaysOfWeek As DaysOfTheWeek

        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Weekly"
            End Get
        End Property

        Friend Overrides Sub WriteTo(e As XElement)
            e.Add(New XAttribute("daysOfWeek", CInt(DaysOfWeek).ToString(CultureInfo.InvariantCulture)),
                  New XAttribute("weeksInterval", _weeksInterval.ToString(CultureInfo.InvariantCulture)))
        End Sub

        Friend Overrides Sub ReadFrom(e As XElement)
            DaysOfWeek = CType(TaskStore.IntAttr(e, "daysOfWeek"), DaysOfTheWeek)
            _weeksInterval = CShort(TaskStore.IntAttr(e, "weeksInterval"))
        End Sub
    End Class

End Namespace
