' Stand-in for the Windows Task Scheduler's COM types (its type library), which can't run here.
' Only the members that the library, its example and its tests call.

Public Enum _TASK_CREATION
    TASK_CREATE_OR_UPDATE = 6
End Enum

Public Enum _TASK_LOGON_TYPE
    TASK_LOGON_NONE = 0
End Enum

Public Interface ITaskService
    Sub Connect()
    Function GetFolder(ByVal Path As String) As ITaskFolder
    Function NewTask(ByVal flags As Integer) As ITaskDefinition
End Interface

Public Interface ITaskFolder
    Function GetTask(ByVal Name As String) As IRegisteredTask
    Function GetTasks(ByVal flags As Integer) As IRegisteredTaskCollection
    Sub DeleteTask(ByVal Name As String, ByVal flags As Integer)
    Function RegisterTaskDefinition(ByVal Name As String, ByVal Definition As ITaskDefinition, ByVal flags As Integer,
                                    ByVal UserId As Object, ByVal Password As Object,
                                    ByVal LogonType As _TASK_LOGON_TYPE) As IRegisteredTask
End Interface

Public Interface IRegisteredTaskCollection
    ReadOnly Property Count As Integer
    Default ReadOnly Property Item(ByVal index As Integer) As IRegisteredTask
End Interface

Public Interface IRegisteredTask
    ReadOnly Property Path As String
    ReadOnly Property Definition As ITaskDefinition
End Interface

Public Interface ITaskDefinition
    ReadOnly Property Triggers As ITriggerCollection
End Interface

Public Interface ITriggerCollection
    ReadOnly Property Count As Integer
    Default ReadOnly Property Item(ByVal index As Integer) As ITrigger
    Function Create(ByVal Type As Integer) As ITrigger
    Sub Remove(ByVal index As Integer)
End Interface

Public Interface ITrigger
    ''' <summary>
    ''' An Integer here, where the real interface returns the trigger-type enumeration; its values 1
    ''' to 4, 8 and 9 match the codes that TriggerCollection.Create takes.
    ''' </summary>
    ReadOnly Property Type As Integer
    Property StartBoundary As String
End Interface

Public Interface ITimeTrigger
    Inherits ITrigger
End Interface

Public Interface IBootTrigger
    Inherits ITrigger
End Interface

Public Interface ILogonTrigger
    Inherits ITrigger
End Interface

Public Interface IDailyTrigger
    Inherits ITrigger
    Property DaysInterval As Integer
End Interface

Public Interface IWeeklyTrigger
    Inherits ITrigger
    Property DaysOfWeek As Short
    Property WeeksInterval As Integer
End Interface

Public Interface IMonthlyTrigger
    Inherits ITrigger
    Property DaysOfMonth As Integer
    Property MonthsOfYear As Short
End Interface
