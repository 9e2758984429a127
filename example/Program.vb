' Makes one task on the stand-in service, then works on it through TaskActions.
Module Program

    Sub Main()
        ' Every TaskSchedulerClass shares one root folder, so the folder fetched here shows the
        ' tasks that TaskActions changes by name.
        Dim service As ITaskService = New TaskSchedulerClass
        service.Connect()
        Dim folder As ITaskFolder = service.GetFolder("\")
        folder.RegisterTaskDefinition("Backup", service.NewTask(0), _TASK_CREATION.TASK_CREATE_OR_UPDATE,
                                      Nothing, Nothing, _TASK_LOGON_TYPE.TASK_LOGON_NONE)
        Show("Made the task Backup", folder)

        Dim props As New Constants.TriggerProperties
        ' Every week on Monday and Wednesday (2 + 8) at 09:00.
        props.Weekly(New Date(2027, 1, 4), New Date(1, 1, 1, 9, 0, 0), False, 1, 10)
        TaskActions.AddTriger("Backup", Constants.triggers.Weekly, props)
        Show("Added a weekly trigger", folder)

        ' The same props object is refilled with daily values, every 1 day from 2027-01-05 at
        ' 18:30, before EditTrigger reads it.
        props.Daily(New Date(2027, 1, 5), New Date(1, 1, 1, 18, 30, 0), False, 1)
        ' EditTrigger replaces the task's first trigger, so the weekly trigger becomes this daily
        ' one and the task does not gain a second trigger.
        TaskActions.EditTrigger("Backup", Constants.triggers.Daily, props)
        Show("Edited it into a daily trigger", folder)

        ' Removes the trigger of the Daily kind, which leaves the task with no trigger.
        TaskActions.DeleteTrigger("Backup", Constants.triggers.Daily)
        Show("Deleted the daily trigger", folder)

        Console.WriteLine("GetTasksList: " & String.Join(", ", TaskActions.GetTasksList().Cast(Of String)))
        TaskActions.DeleteTask("Backup")
        Show("Deleted the task", folder)
    End Sub

    Private Sub Show(ByVal Title As String, ByVal Folder As ITaskFolder)
        Console.WriteLine(Title & ":")
        Dim tasks = Folder.GetTasks(0)
        If tasks.Count = 0 Then Console.WriteLine("  no task")
        ' Both collections are indexed from 1 up to Count, as the Task Scheduler's collections
        ' are.
        For i As Integer = 1 To tasks.Count
            Console.WriteLine("  " & tasks(i).Path)
            Dim triggers = tasks(i).Definition.Triggers
            For j As Integer = 1 To triggers.Count
                Console.WriteLine("    trigger type " & triggers(j).Type & ", start " & triggers(j).StartBoundary)
            Next
        Next
    End Sub
End Module
