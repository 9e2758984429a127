' Stand-in for the Windows Task Scheduler service, which can't run here: one root folder of tasks
' held in memory, shared by every TaskSchedulerClass in the process as the machine-wide service is.
Imports System.IO

Public Class TaskSchedulerClass
    Implements ITaskService

    Private Shared ReadOnly RootFolder As New TaskFolder

    ''' <summary>
    ''' Empty here, so skipping it changes nothing, whereas the real service must be connected
    ''' before its other methods can be used.
    ''' </summary>
    Public Sub Connect() Implements ITaskService.Connect
    End Sub

    Public Function GetFolder(ByVal Path As String) As ITaskFolder Implements ITaskService.GetFolder
        If Path <> "\" Then Throw New FileNotFoundException("No such folder.", Path)
        Return RootFolder
    End Function

    Public Function NewTask(ByVal flags As Integer) As ITaskDefinition Implements ITaskService.NewTask
        Return New TaskDefinition
    End Function
End Class

Friend Class TaskFolder
    Implements ITaskFolder

    ' Task names are not case-sensitive; the list comes out sorted by name.
    Private ReadOnly Tasks As New SortedDictionary(Of String, TaskDefinition)(StringComparer.OrdinalIgnoreCase)

    Public Function GetTask(ByVal Name As String) As IRegisteredTask Implements ITaskFolder.GetTask
        If Not Tasks.ContainsKey(Name) Then Throw New FileNotFoundException("No such task.", Name)
        Return New RegisteredTask(Name, Tasks(Name))
    End Function

    Public Function GetTasks(ByVal flags As Integer) As IRegisteredTaskCollection Implements ITaskFolder.GetTasks
        Dim list As New RegisteredTaskCollection
        For Each entry In Tasks
            list.Add(New RegisteredTask(entry.Key, entry.Value))
        Next
        Return list
    End Function

    Public Sub DeleteTask(ByVal Name As String, ByVal flags As Integer) Implements ITaskFolder.DeleteTask
        If Not Tasks.Remove(Name) Then Throw New FileNotFoundException("No such task.", Name)
    End Sub

    ''' <summary>Creates or replaces the task of that name with a copy of the definition.</summary>
    Public Function RegisterTaskDefinition(ByVal Name As String, ByVal Definition As ITaskDefinition, ByVal flags As Integer,
                                           ByVal UserId As Object, ByVal Password As Object,
                                           ByVal LogonType As _TASK_LOGON_TYPE) As IRegisteredTask Implements ITaskFolder.RegisterTaskDefinition
        ' Flags, UserId, Password and LogonType are ignored here, so every call creates or
        ' replaces the task; the real service obeys the flags and, with create-only, fails when
        ' the task already exists.
        Tasks(Name) = DirectCast(Definition, TaskDefinition).Copy()
        Return GetTask(Name)
    End Function
End Class

Friend Class RegisteredTaskCollection
    Inherits List(Of IRegisteredTask)
    Implements IRegisteredTaskCollection

    Public ReadOnly Property CountOfTasks As Integer Implements IRegisteredTaskCollection.Count
        Get
            Return Count
        End Get
    End Property

    ' Indexed from 1.
    Public ReadOnly Property Task(ByVal index As Integer) As IRegisteredTask Implements IRegisteredTaskCollection.Item
        Get
            Return Me(index - 1)
        End Get
    End Property
End Class

Friend Class RegisteredTask
    Implements IRegisteredTask

    Private ReadOnly Name As String
    Private ReadOnly Stored As TaskDefinition

    Public Sub New(ByVal Name As String, ByVal Stored As TaskDefinition)
        Me.Name = Name
        Me.Stored = Stored
    End Sub

    Public ReadOnly Property Path As String Implements IRegisteredTask.Path
        Get
            Return "\" & Name
        End Get
    End Property

    ' A copy: a change counts only once RegisterTaskDefinition stores it.
    Public ReadOnly Property Definition As ITaskDefinition Implements IRegisteredTask.Definition
        Get
            Return Stored.Copy()
        End Get
    End Property
End Class

Friend Class TaskDefinition
    Implements ITaskDefinition

    Private ReadOnly TriggerList As New TriggerCollection

    Public ReadOnly Property Triggers As ITriggerCollection Implements ITaskDefinition.Triggers
        Get
            Return TriggerList
        End Get
    End Property

    Public Function Copy() As TaskDefinition
        Dim result As New TaskDefinition
        For Each item In TriggerList
            result.TriggerList.Add(item.Copy())
        Next
        Return result
    End Function
End Class

Friend Class TriggerCollection
    Inherits List(Of TaskTrigger)
    Implements ITriggerCollection

    Public ReadOnly Property CountOfTriggers As Integer Implements ITriggerCollection.Count
        Get
            Return Count
        End Get
    End Property

    ' Indexed from 1.
    Public ReadOnly Property Trigger(ByVal index As Integer) As ITrigger Implements ITriggerCollection.Item
        Get
            Return Me(index - 1)
        End Get
    End Property

    ' Type codes: 1 time, 2 daily, 3 weekly, 4 monthly, 8 boot, 9 logon.
    Public Function Create(ByVal Type As Integer) As ITrigger Implements ITriggerCollection.Create
        Dim made As TaskTrigger
        Select Case Type
            Case 1 : made = New TimeTrigger
            Case 2 : made = New DailyTrigger
            Case 3 : made = New WeeklyTrigger
            Case 4 : made = New MonthlyTrigger
            Case 8 : made = New BootTrigger
            Case 9 : made = New LogonTrigger
            ' Any other code throws here, while the real collection also makes the other trigger
            ' kinds, such as event (0), monthly day-of-week (5), idle (6) and registration (7).
            Case Else : Throw New ArgumentException("Unknown trigger type.", NameOf(Type))
        End Select
        made.TriggerType = Type
        Add(made)
        Return made
    End Function

    Public Sub RemoveTrigger(ByVal index As Integer) Implements ITriggerCollection.Remove
        If index < 1 OrElse index > Count Then Throw New ArgumentException("No trigger at that index.", NameOf(index))
        RemoveAt(index - 1)
    End Sub
End Class

Friend MustInherit Class TaskTrigger
    Implements ITrigger

    Friend TriggerType As Integer

    Public ReadOnly Property Type As Integer Implements ITrigger.Type
        Get
            Return TriggerType
        End Get
    End Property

    Public Property StartBoundary As String Implements ITrigger.StartBoundary

    Public Function Copy() As TaskTrigger
        Return DirectCast(MemberwiseClone(), TaskTrigger)
    End Function
End Class

Friend Class TimeTrigger
    Inherits TaskTrigger
    Implements ITimeTrigger
End Class

Friend Class BootTrigger
    Inherits TaskTrigger
    Implements IBootTrigger
End Class

Friend Class LogonTrigger
    Inherits TaskTrigger
    Implements ILogonTrigger
End Class

Friend Class DailyTrigger
    Inherits TaskTrigger
    Implements IDailyTrigger
    Public Property DaysInterval As Integer Implements IDailyTrigger.DaysInterval
End Class

Friend Class WeeklyTrigger
    Inherits TaskTrigger
    Implements IWeeklyTrigger
    Public Property DaysOfWeek As Short Implements IWeeklyTrigger.DaysOfWeek
    Public Property WeeksInterval As Integer Implements IWeeklyTrigger.WeeksInterval
End Class

Friend Class MonthlyTrigger
    Inherits TaskTrigger
    Implements IMonthlyTrigger
    Public Property DaysOfMonth As Integer Implements IMonthlyTrigger.DaysOfMonth
    Public Property MonthsOfYear As Short Implements IMonthlyTrigger.MonthsOfYear
End Class
