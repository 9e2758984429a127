' Manages tasks in the root folder of the Windows Task Scheduler through its COM interfaces:
' deleting a task, adding, replacing or removing its triggers, and listing task names. Each method
' opens its own scheduler connection, gets the root folder "\", and shares no state with the
' others. The trigger methods all read the task's current definition, change its Triggers
' collection in memory, and then register the whole definition again under the same name. Nothing
' reaches the scheduler until that final RegisterTaskDefinition call, so an exception part-way
' through leaves the stored task as it was.
Imports System.IO

Public Class TaskActions

#Region "Main Task Actions"
    'Delete a task from the scheduler
    Public Shared Sub DeleteTask(ByVal TaskName As String)
        Dim service As ITaskService = New TaskSchedulerClass
        service.Connect()
        Dim TaskFolder As ITaskFolder = service.GetFolder("\")

        ' The scheduler entry is removed first; if this throws, the file under the system Tasks
        ' folder is not touched.
        TaskFolder.DeleteTask(TaskName, 0)
        File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\Tasks\" & TaskName)

    End Sub
#End Region

#Region "Trigger Actions"
    'Add new trigger
    Public Shared Sub AddTriger(ByVal TaskName As String, ByVal Trigger As Constants.Trigger, ByVal TriggerProperties As Constants.TriggerProperties)
        Dim service As ITaskService = New TaskSchedulerClass
        service.Connect()
        Dim TaskFolder As ITaskFolder = service.GetFolder("\")
        ' Triggers are edited on this in-memory copy, which only takes effect when it is
        ' registered again below.
        Dim TaskDefinition As ITaskDefinition = TaskFolder.GetTask(TaskName).Definition


        'Setting up triggers
        Select Case Trigger.ToString
            Case Constants.triggers._Daily.ToString
                Dim dailyTrigger As IDailyTrigger
                ' The numbers passed to Create are Task Scheduler trigger type codes: 1 time, 2
                ' daily, 3 weekly, 4 monthly, 8 boot, 9 logon.
                dailyTrigger = TaskDefinition.Triggers.Create(2)
                dailyTrigger.StartBoundary = TriggerProperties._StartTime
                dailyTrigger.DaysInterval = TriggerProperties._Reoccuerance

            Case Constants.triggers._Weekly.ToString
                Dim wklyTrigger As IWeeklyTrigger
                wklyTrigger = TaskDefinition.Triggers.Create(3)
                wklyTrigger.StartBoundary = TriggerProperties._StartTime
                wklyTrigger.DaysOfWeek = TriggerProperties._DaysOfWeek
                wklyTrigger.WeeksInterval = TriggerProperties._Reoccuerance

            Case Constants.triggers._Monthly.ToString
                Dim MonthTrigger As IMonthlyTrigger
                MonthTrigger = TaskDefinition.Triggers.Create(4)
                MonthTrigger.StartBoundary = TriggerProperties._StartTime
                MonthTrigger.DaysOfMonth = TriggerProperties._DaysOfMonth
                MonthTrigger.MonthsOfYear = TriggerProperties._Months


            Case Constants.triggers._OneTime.ToString
                Dim onetime As ITimeTrigger
                onetime = TaskDefinition.Triggers.Create(1)
                onetime.StartBoundary = TriggerProperties._StartTime

            Case Constants.triggers._WhenTheComputerStarts.ToString
                Dim boot As IBootTrigger
                boot = TaskDefinition.Triggers.Create(8)
                ' The start boundary is today's date in "yyyy-MM-dd" form, then "T", then the
                ' current time of day. For example, at 14:05:09.1234567 the time part is
                ' "14:05:09.1234567", so the boot trigger is active from the moment it is added.
                Dim runAtbooting As String = DateTime.Today.ToString("yyyy-MM-dd") & _
                         "T" & Now.TimeOfDay.ToString
                boot.StartBoundary = runAtbooting

            Case Constants.triggers._WhenIloggedOn.ToString
                Dim LogingOn As ILogonTrigger
                LogingOn = TaskDefinition.Triggers.Create(9)
                Dim runAtlogingOn As String = DateTime.Today.ToString("yyyy-MM-dd") & _
            "T" & Now.TimeOfDay.ToString
                LogingOn.StartBoundary = runAtlogingOn
        End Select
        'register the task
        TaskFolder.RegisterTaskDefinition(TaskName, TaskDefinition, _
                                 _TASK_CREATION.TASK_CREATE_OR_UPDATE, My.User.Name, vbNullString, _
                                 _TASK_LOGON_TYPE.TASK_LOGON_NONE)
    End Sub


    'Deleting a trigger
    Public Shared Sub DeleteTrigger(ByVal TaskName As String, ByVal Trigger As Constants.Trigger)
        Dim service As ITaskService = New TaskSchedulerClass
        service.Connect()
        Dim TaskFolder As ITaskFolder = service.GetFolder("\")
        Dim TaskDefinition As ITaskDefinition = TaskFolder.GetTask(TaskName).Definition
        ' Type codes in the order of Constants.OTriggers.
        Dim Codes() As Integer = {2, 3, 4, 1, 8, 9}
        Dim i As Integer
        ' The trigger collection is 1-based.
        For i = 1 To TaskDefinition.Triggers.Count
            If TaskDefinition.Triggers(i).Type = Codes(Trigger.MyType) Then
                ' Only the first trigger of the matching type is removed. Exit For also stops the
                ' loop before the removal shifts the later indices. If nothing matches, the task
                ' is registered again unchanged.
                TaskDefinition.Triggers.Remove(i)
                Exit For
            End If
        Next
        TaskFolder.RegisterTaskDefinition(TaskName, TaskDefinition, _
                                 _TASK_CREATION.TASK_CREATE_OR_UPDATE, My.User.Name, vbNullString, _
                                 _TASK_LOGON_TYPE.TASK_LOGON_NONE)
    End Sub

    'Editing a trigger
    Public Shared Sub EditTrigger(ByVal TaskName As String, ByVal Trigger As Constants.Trigger, ByVal TriggerProperties As Constants.TriggerProperties)
        Dim service As ITaskService = New TaskSchedulerClass
        service.Connect()
        Dim TaskFolder As ITaskFolder = service.GetFolder("\")
        Dim TaskDefinition As ITaskDefinition = TaskFolder.GetTask(TaskName).Definition
        'Deletes the trigger
        TaskDefinition.Triggers.Remove(1)
        'setting up triggers
        Select Case Trigger.ToString
            Case Constants.triggers._Daily.ToString
                Dim dailyTrigger As IDailyTrigger
                dailyTrigger = TaskDefinition.Triggers.Create(2)
                dailyTrigger.StartBoundary = TriggerProperties._StartTime
                dailyTrigger.DaysInterval = TriggerProperties._Reoccuerance

            Case Constants.triggers._Weekly.ToString
                Dim wklyTrigger As IWeeklyTrigger
                wklyTrigger = TaskDefinition.Triggers.Create(3)
                wklyTrigger.StartBoundary = TriggerProperties._StartTime
                wklyTrigger.DaysOfWeek = TriggerProperties._DaysOfWeek
                wklyTrigger.WeeksInterval = TriggerProperties._Reoccuerance

            Case Constants.triggers._Monthly.ToString
                Dim MonthTrigger As IMonthlyTrigger
                MonthTrigger = TaskDefinition.Triggers.Create(4)
                MonthTrigger.StartBoundary = TriggerProperties._StartTime
                MonthTrigger.DaysOfMonth = TriggerProperties._DaysOfMonth
                MonthTrigger.MonthsOfYear = TriggerProperties._Months


            Case Constants.triggers._OneTime.ToString
                Dim onetime As ITimeTrigger
                onetime = TaskDefinition.Triggers.Create(1)
                onetime.StartBoundary = TriggerProperties._StartTime

            Case Constants.triggers._WhenTheComputerStarts.ToString
                Dim boot As IBootTrigger
                boot = TaskDefinition.Triggers.Create(8)
                Dim runAtbooting As String = DateTime.Today.ToString("yyyy-MM-dd") & _
                         "T" & Now.TimeOfDay.ToString
                boot.StartBoundary = runAtbooting

            Case Constants.triggers._WhenIloggedOn.ToString
                Dim LogingOn As ILogonTrigger
                LogingOn = TaskDefinition.Triggers.Create(9)
                Dim runAtlogingOn As String = DateTime.Today.ToString("yyyy-MM-dd") & _
            "T" & Now.TimeOfDay.ToString
                LogingOn.StartBoundary = runAtlogingOn
        End Select
        'register the task
        TaskFolder.RegisterTaskDefinition(TaskName, TaskDefinition, _
                                 _TASK_CREATION.TASK_CREATE_OR_UPDATE, My.User.Name, vbNullString, _
                                 _TASK_LOGON_TYPE.TASK_LOGON_NONE)
    End Sub

    'Deleting all triggers
    Public Shared Sub DeleteALLTriggers(ByVal TaskName As String)
        Dim service As ITaskService = New TaskSchedulerClass
        service.Connect()
        Dim TaskFolder As ITaskFolder = service.GetFolder("\")
        Dim TaskDefinition As ITaskDefinition = TaskFolder.GetTask(TaskName).Definition
        Dim i As Integer
        ' Removal runs from the last index down, so each removal only shifts positions that have
        ' already been visited.
        For i = TaskDefinition.Triggers.Count To 1 Step -1
            TaskDefinition.Triggers.Remove(i)
        Next
        TaskFolder.RegisterTaskDefinition(TaskName, TaskDefinition, _
                                 _TASK_CREATION.TASK_CREATE_OR_UPDATE, My.User.Name, vbNullString, _
                                 _TASK_LOGON_TYPE.TASK_LOGON_NONE)
    End Sub
#End Region

#Region "Listing Tasks Actions"
    Public Shared Function GetTasksList() As Array
        Dim service As ITaskService = New TaskSchedulerClass
        service.Connect()
        Dim TaskFolder As ITaskFolder = service.GetFolder("\")
        Dim taskNames As ArrayList = New ArrayList
        ' The flags value 0 leaves out hidden tasks. Only tasks directly in the root folder are
        ' listed, and the collection is fetched again on each pass.
        For I As Integer = 1 To TaskFolder.GetTasks(0).Count

            ' Task paths in the root folder start with "\". Removing the first character turns
            ' "\Backup" into "Backup".
            taskNames.Add(TaskFolder.GetTasks(0)(I).Path.Remove(0, 1))

        Next I
        ' ArrayList.ToArray returns an Object array of these names, which is empty when the root
        ' folder has no visible tasks.
        Return taskNames.ToArray
    End Function



#End Region

End Class
