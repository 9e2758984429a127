Imports System.ComponentModel

Public Class ConstantsTests

    <Fact>
    Public Sub PickListsCarryNamesBothWays()
        Dim converter = TypeDescriptor.GetConverter(GetType(Constants.Trigger))
        ' The standard values are the converter's pick list, and sorting the converted names makes
        ' the check independent of their order in that list.
        Dim names = converter.GetStandardValues().Cast(Of Constants.Trigger).Select(Function(t) converter.ConvertToString(t))
        Assert.Equal({"Daily", "Monthly", "OneTime", "Weekly", "WhenIloggedOn", "WhenTheComputerStarts"}, names.OrderBy(Function(n) n))
        Assert.Equal("Monthly", converter.ConvertToString(Constants.triggers.Monthly))
        ' ConvertFromString gives back a Trigger whose MyType is the matching OTriggers member.
        Assert.Equal(Constants.OTriggers.Monthly, CType(converter.ConvertFromString("Monthly"), Constants.Trigger).MyType)

        Dim actions = TypeDescriptor.GetConverter(GetType(Constants.Action))
        ' The display text is Startprogram with a lower-case p, unlike the member name
        ' StartProgram.
        Assert.Equal("Startprogram", actions.ConvertToString(Constants.Actions.StartProgram))
        Assert.Equal(Constants.OAction.Startprogram, CType(actions.ConvertFromString("Startprogram"), Constants.Action).MyType)
    End Sub
End Class
