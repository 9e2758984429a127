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
        Assert.Throws(Of IO.FileNotFoundException)(Function() folder.GetTask("DropMe"))
        Assert.Equal("\KeepMe", folder.GetTask("KeepMe").Path)
    End Sub
End Class
