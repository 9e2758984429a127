''' <summary>
''' Holds the shared state for one task being assembled. The timestamp, the date string and the
''' author are computed once, when the module is first used, from today's date, the current time of
''' day and the signed-in user. The remaining fields hold one object of each Constants type, to be
''' filled in elsewhere.
''' </summary>
Module BasicTaskVarialbles


#Region "Required Variables"
    'Author of The Task
    Friend XMLdate As Date = Today.Date
    Friend Task_DateFormat As String = XMLdate.ToString("yyyy-MM-dd") & "T" & (DateTime.Now.TimeOfDay.ToString)

    Friend Author As String = My.User.Name
    Public TaskName As String
    Public TaskDiscription As String

    'Triggers
    Public Trigger As Constants.Trigger
    'Triggers properites
    Public TriggerProperties As Constants.TriggerProperties

    'Actions
    Public Action As Constants.Action
    'Actions Properties
    Public ActionProperties As Constants.ActionProperties

    'Princples
    Public Princples As Constants.Principles

    Public Settings As Constants.Settings
#End Region



End Module
