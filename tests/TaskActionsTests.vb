''' <summary>
''' Drives TaskActions against the in-memory TaskSchedulerClass and reads the results back through
''' the same interfaces a program uses. Every TaskSchedulerClass shares one root folder for the
''' whole process, so tasks from other tests stay registered; each test registers its own task name
''' with MakeTask before calling TaskActions, and the list test checks with Contains rather than an
''' exact count. Triggers reads a copy of the stored definition, so it sees only what TaskActions
''' has registered. Each expected StartBoundary joins the date passed to a TriggerProperties call
''' with the time of day in At.
''' </summary>
Public Class TaskActionsTests

    ' Registers an empty task on the stand-in service, as any program makes one.
    Private Shared Function MakeTask(ByVal Name As String) As ITaskFolder
        Dim service As ITaskService = New TaskSchedulerClass
        service.Connect()
        Dim folder As ITaskFolder = service.GetFolder("\")
        folder.RegisterTaskDefinition(Name, service.NewTask(0), _TASK_CREATION.TASK_CREATE_OR_UPDATE,
                                      Nothing, Nothing, _TASK_LOGON_TYPE.TASK_LOGON_NONE)
        Return folder
    End Function

    <Fact>
    Public Sub GetTasksListGivesNamesWithoutBackslash()
        MakeTask("ListA")
        MakeTask("ListB")
        Dim names = TaskActions.GetTasksList()
        Assert.Contains("ListA", names.Cast(Of String))
        Assert.Contains("ListB", names.Cast(Of String))
    End Sub

    <Fact>
    Public Sub DeleteTaskRemovesOnlyTheNamedTask()
        MakeTask("KeepMe")
        Dim folder = MakeTask("DropMe")
        TaskActions.DeleteTask("DropMe")
        ' GetTask throws FileNotFoundException for a name that isn't registered, which shows that
        ' DropMe is gone.
        Assert.Throws(Of IO.FileNotFoundException)(Function() folder.GetTask("DropMe"))
        ' Path keeps the leading backslash, unlike the names that GetTasksList gives.
        Assert.Equal("\KeepMe", folder.GetTask("KeepMe").Path)
    End Sub

    ''' <summary>
    ''' Only the time of day counts, because the year-1 date part never appears in a StartBoundary.
    ''' </summary>
    Private Shared ReadOnly At As New Date(1, 1, 1, 14, 30, 0)

    Private Shared Function Triggers(ByVal Name As String) As ITriggerCollection
        Return New TaskSchedulerClass().GetFolder("\").GetTask(Name).Definition.Triggers
    End Function

    <Fact>
    Public Sub AddTrigerTakesTheCallsTriggerProperties()
        MakeTask("Add")
        Dim props As New Constants.TriggerProperties
        props.Daily(New Date(2027, 1, 2), At, False, 2)
        TaskActions.AddTriger("Add", Constants.triggers.Daily, props)
        props.Weekly(New Date(2027, 1, 3), At, False, 3, 10)
        TaskActions.AddTriger("Add", Constants.triggers.Weekly, props)
        ' Days 1, 4 and 20: days past the 16th take bits beyond a Short.
        props.Monthly(New Date(2027, 1, 4), At, False, 1, 5, &H80009)
        TaskActions.AddTriger("Add", Constants.triggers.Monthly, props)
        props.OneTime(New Date(2027, 1, 5), At)
        TaskActions.AddTriger("Add", Constants.triggers.OneTime, props)

        Dim list = Triggers("Add")
        Assert.Equal(4, list.Count)
        ' Triggers are indexed from 1 in the order they were added, and the assignment to
        ' IDailyTrigger fails at run time if another kind sits there.
        Dim daily As IDailyTrigger = list(1)
        Assert.Equal("2027-01-02T14:30:00", daily.StartBoundary)
        Assert.Equal(2, daily.DaysInterval)
        Dim weekly As IWeeklyTrigger = list(2)
        Assert.Equal("2027-01-03T14:30:00", weekly.StartBoundary)
        Assert.Equal(3, weekly.WeeksInterval)
        Assert.Equal(10S, weekly.DaysOfWeek)
        Dim monthly As IMonthlyTrigger = list(3)
        Assert.Equal("2027-01-04T14:30:00", monthly.StartBoundary)
        Assert.Equal(5S, monthly.MonthsOfYear)
        ' The full Integer survives: &H80009 has bits 0, 3 and 19 set, which are days 1, 4 and 20.
        Assert.Equal(&H80009, monthly.DaysOfMonth)
        Dim once As ITimeTrigger = list(4)
        Assert.Equal("2027-01-05T14:30:00", once.StartBoundary)
    End Sub

    <Fact>
    Public Sub EditTriggerReplacesTheFirstTrigger()
        MakeTask("Edit")
        Dim props As New Constants.TriggerProperties
        props.Weekly(New Date(2027, 2, 1), At, False, 1, 2)
        TaskActions.AddTriger("Edit", Constants.triggers.Weekly, props)
        props.Daily(New Date(2027, 2, 2), At, False, 1)
        TaskActions.EditTrigger("Edit", Constants.triggers.Daily, props)
        Dim list = Triggers("Edit")
        Assert.Equal(1, list.Count)
        ' Only one trigger stays, now of type 2 with the new start, so the weekly trigger was
        ' replaced rather than kept.
        Assert.Equal(2, list(1).Type)
        Assert.Equal("2027-02-02T14:30:00", list(1).StartBoundary)
    End Sub

    <Fact>
    Public Sub DeleteTriggerRemovesTheKindGiven()
        MakeTask("DeleteOne")
        Dim props As New Constants.TriggerProperties
        props.Weekly(New Date(2027, 3, 1), At, False, 1, 2)
        TaskActions.AddTriger("DeleteOne", Constants.triggers.Weekly, props)
        ' Props still holds the weekly values, so only the trigger kind differs; just the Daily
        ' one (type 2) is removed, which leaves type 3.
        TaskActions.AddTriger("DeleteOne", Constants.triggers.Daily, props)
        TaskActions.DeleteTrigger("DeleteOne", Constants.triggers.Daily)
        Dim list = Triggers("DeleteOne")
        Assert.Equal(1, list.Count)
        Assert.Equal(3, list(1).Type)
    End Sub

    <Fact>
    Public Sub DeleteALLTriggersLeavesNone()
        MakeTask("DeleteAll")
        Dim props As New Constants.TriggerProperties
        props.OneTime(New Date(2027, 4, 1), At)
        TaskActions.AddTriger("DeleteAll", Constants.triggers.OneTime, props)
        TaskActions.AddTriger("DeleteAll", Constants.triggers.WhenTheComputerStarts, props)
        TaskActions.AddTriger("DeleteAll", Constants.triggers.WhenIloggedOn, props)
        ' All three kinds go, whatever their type.
        TaskActions.DeleteALLTriggers("DeleteAll")
        Assert.Equal(0, Triggers("DeleteAll").Count)
    End Sub
End Class
