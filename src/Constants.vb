' Defines the types that describe a scheduled task. Its trigger kinds and action kinds are enums,
' each wrapped in a class that carries a TypeConverter, so that designer-style editors can show
' and parse them as text. The converters build their dropdown lists by reflecting over the public
' shared properties of the triggers and Actions registries. TriggerProperties and ActionProperties
' receive their values from one setter method per kind, and each of those methods writes only its
' own fields. Principles and Settings store plain strings; nothing here checks them.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.IO

''' <summary>
''' A class controal to bind to the properties
''' </summary> 
Public NotInheritable Class Constants

#Region "Types"
    ''' <summary>
    ''' The converters read and write these member names as text, so renaming a member changes which
    ''' strings ConvertFrom accepts and which strings ConvertTo produces.
    ''' </summary>
    Public Enum OTriggers
        Daily
        Weekly
        Monthly
        OneTime
        WhenTheComputerStarts
        WhenIloggedOn
    End Enum


    ''' <summary>
    ''' Properites of the Triggers Days of the week
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TriggerProperties

        ''' <summary>
        ''' Values run from 0 for Sunday to 6 for Saturday; nothing in this class reads them.
        ''' </summary>
        Enum DaysOfWeek
            Sunday = 0
            Monday = 1
            Tuesday = 2
            Wednesday = 3
            Thursday = 4
            Friday = 5
            Saturday = 6
        End Enum

        ''' <summary>
        ''' Months are zero-based, from January = 0 to December = 11, which is one less than
        ''' Date.Month's 1 to 12.
        ''' </summary>
        Enum MonthsOfYear
            January = 0
            February = 1
            March = 2
            April = 3
            May = 4
            June = 5
            July = 6
            August = 7
            September = 8
            October = 9
            November = 10
            December = 11

        End Enum

        ''' <summary>
        ''' Holds the start date as yyyy-MM-dd, then a T, then TimeSpan text; for 8:30 exactly this
        ''' ends in T08:30:00, and a time with fractional seconds adds them, as in
        ''' T08:30:00.5000000.
        ''' </summary>
        Friend Property _StartTime As String
        Friend Property _SyncTimeZone As Boolean
        ''' <summary>
        ''' These fields are Friend and are written only by the trigger methods below; each method
        ''' sets just the fields for its kind.
        ''' </summary>
        Friend Property _Reoccuerance As Integer
        Friend Property _DaysOfWeek As Short
        Friend Property _Months As Short
        Friend Property _DaysOfMonth As Integer

        ''' <summary>
        ''' Leaves _DaysOfWeek, _Months and _DaysOfMonth as they are, so values from an earlier
        ''' Weekly or Monthly call on the same instance stay in place.
        ''' </summary>
        Public Sub Daily(ByVal StartDate As Date, StartTime As Date, SyncTimeZone As Boolean,
                         Reoccurance As Integer)
            _StartTime = StartDate.ToString("yyyy-MM-dd") & "T" & StartTime.TimeOfDay.ToString
            _SyncTimeZone = SyncTimeZone
            _Reoccuerance = Reoccurance

        End Sub

        ''' <summary>
        ''' The days value is stored exactly as passed; it is not checked against the DaysOfWeek
        ''' enum.
        ''' </summary>
        Public Sub Weekly(ByVal StartDate As Date, StartTime As Date, SyncTimeZone As Boolean,
                          Reoccurance As Integer, DaysOfWeek As Short)
            _StartTime = StartDate.ToString("yyyy-MM-dd") & "T" & StartTime.TimeOfDay.ToString
            _SyncTimeZone = SyncTimeZone
            _Reoccuerance = Reoccurance
            _DaysOfWeek = DaysOfWeek

        End Sub
        ''' <summary>
        ''' Stores the months and days-of-month values unchecked, alongside the same start, sync and
        ''' recurrence fields that Daily sets.
        ''' </summary>
        Public Sub Monthly(ByVal StartDate As Date, StartTime As Date, SyncTimeZone As Boolean,
                         Reoccurance As Integer, months As Short, DaysOfMonths As Integer)
            _StartTime = StartDate.ToString("yyyy-MM-dd") & "T" & StartTime.TimeOfDay.ToString
            _SyncTimeZone = SyncTimeZone
            _Reoccuerance = Reoccurance
            _Months = months
            _DaysOfMonth = DaysOfMonths
        End Sub
        ''' <summary>
        ''' Sets only the start; sync and recurrence keep any earlier values, which are False and 0
        ''' on a new instance.
        ''' </summary>
        Public Sub OneTime(ByVal StartDate As Date, StartTime As Date)
            _StartTime = StartDate.ToString("yyyy-MM-dd") & "T" & StartTime.TimeOfDay.ToString
        End Sub

        ''' <summary>
        ''' This method and WhenIloggedOn have empty bodies, so choosing them changes no stored
        ''' field.
        ''' </summary>
        Public Sub WhenComputerStarts()

        End Sub
        Public Sub WhenIloggedOn()

        End Sub

    End Class

    ''' <summary>
    ''' Attaching the converter lets TypeDescriptor-based editors, such as a property grid, show a
    ''' Trigger as text with a dropdown list.
    ''' </summary>
    <TypeConverter(GetType(TriggersConverter))>
    Public Class Trigger
        Public Sub New(ByVal Type As OTriggers)
            MyType = Type
        End Sub

        Private _Type As OTriggers
        ''' <summary>
        ''' Because the setter is Protected, only the constructor or a subclass can change the kind
        ''' after an object is created.
        ''' </summary>
        Public Property MyType As OTriggers
            Get
                Return _Type
            End Get
            Protected Set(ByVal value As OTriggers)
                _Type = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return _Type
        End Function

    End Class
    ''' <summary>
    ''' Keeps one prebuilt Trigger for each OTriggers member. GetStandardValues reads only the
    ''' Public Shared properties, not the Friend fields, so a new kind appears in the list only if
    ''' it also gets a property here. Reflection does not promise any order for the entries.
    ''' </summary>
    Public Class triggers
        Friend Shared ReadOnly _Daily As Object = New Trigger(OTriggers.Daily)
        Friend Shared ReadOnly _Weekly As Object = New Trigger(OTriggers.Weekly)
        Friend Shared ReadOnly _Monthly As Object = New Trigger(OTriggers.Monthly)
        Friend Shared ReadOnly _OneTime As Object = New Trigger(OTriggers.OneTime)
        Friend Shared ReadOnly _WhenTheComputerStarts As Object = New Trigger(OTriggers.WhenTheComputerStarts)
        Friend Shared ReadOnly _WhenIloggedOn As Object = New Trigger(OTriggers.WhenIloggedOn)

        Public Shared ReadOnly Property Daily As Object
            Get
                Return _Daily
            End Get
        End Property
        Public Shared ReadOnly Property Weekly As Object
            Get
                Return _Weekly
            End Get
        End Property
        Public Shared ReadOnly Property Monthly As Object
            Get
                Return _Monthly
            End Get
        End Property
        Public Shared ReadOnly Property OneTime As Object
            Get
                Return _OneTime
            End Get
        End Property
        Public Shared ReadOnly Property WhenTheComputerStarts As Object
            Get
                Return _WhenTheComputerStarts
            End Get
        End Property
        Public Shared ReadOnly Property WhenIloggedOn As Object
            Get
                Return _WhenIloggedOn
            End Get
        End Property
    End Class
    Friend Class TriggersConverter
        Inherits TypeConverter
        ''' <summary>
        ''' Only strings can be converted into a Trigger; CanConvertTo below likewise allows only
        ''' string as the target.
        ''' </summary>
        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String)
        End Function
        ''' <summary>
        ''' Enum.Parse is case-sensitive here and also accepts numbers, so "2" gives Monthly and
        ''' "monthly" throws. Each call returns a new Trigger, not the shared instance from
        ''' triggers.
        ''' </summary>
        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
            If TypeOf value Is String Then
                ' The string is read as a member name, so "Monthly" gives Monthly.
                Return New Trigger([Enum].Parse(GetType(OTriggers), DirectCast(value, String)))
            End If
            Throw New ArgumentException("'value' must be of type 'String'.")
        End Function
        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            Return destinationType Is GetType(String)
        End Function
        ''' <summary>
        ''' Ignores culture and destinationType and returns the enum name; a value of Nothing fails
        ''' when MyType is read.
        ''' </summary>
        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
            Return DirectCast(value, Trigger).MyType.ToString
        End Function

        ''' <summary>
        ''' Exclusivity is not overridden, so the list is not exclusive: an editor may also accept
        ''' typed text, which is then passed to ConvertFrom.
        ''' </summary>
        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Dim value As List(Of Trigger) = New List(Of Trigger)()
            ' For shared properties GetValue ignores its target argument. The CType cast fails if
            ' any public shared property on triggers returns something other than a Trigger.
            Dim info() As PropertyInfo = GetType(triggers).GetProperties(BindingFlags.Static Or BindingFlags.Public)
            Dim i As PropertyInfo
            For Each i In info
                value.Add(CType(i.GetValue(GetType(triggers), Nothing), Trigger))
            Next
            Return New StandardValuesCollection(value)
        End Function
    End Class
#End Region

#Region "Action"

    ''' <summary>
    ''' The single member means the action list offers one choice.
    ''' </summary>
    Public Enum OAction
        Startprogram
    End Enum

    Public Class ActionProperties
        Friend Property _Directory As String
        Friend Property _arguments As String
        Friend Property _startin As String

        ''' <summary>
        ''' Omitted arguments are stored as Nothing; the directory is stored unchecked.
        ''' </summary>
        Public Sub StartProgram(ByVal Directory As String, Optional ByVal Argument As String = Nothing,
                                Optional ByVal Startin As String = Nothing)
            _Directory = Directory
            _arguments = Argument
            _startin = Startin
        End Sub

    End Class
    ''' <summary>
    ''' Works the same way as Trigger, with ActionsConverter as the converter and OAction as the
    ''' kind.
    ''' </summary>
    <TypeConverter(GetType(ActionsConverter))>
    Public Class Action
        Public Sub New(ByVal Type As OAction)
            MyType = Type
        End Sub

        Private _Type As OAction
        Public Property MyType As OAction
            Get
                Return _Type
            End Get
            Protected Set(ByVal value As OAction)
                _Type = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return _Type
        End Function

    End Class
    ''' <summary>
    ''' This is the registry that ActionsConverter reflects over; its one public property yields the
    ''' single shared StartProgram action.
    ''' </summary>
    Public Class Actions
        Friend Shared ReadOnly _Startprogram As Object = New Action(OAction.Startprogram)

        Public Shared ReadOnly Property StartProgram() As Object
            Get
                Return _Startprogram
            End Get
        End Property
    End Class
    Friend Class ActionsConverter
        Inherits TypeConverter
        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String)
        End Function
        ''' <summary>
        ''' The name must match the enum member's casing, so the property name's spelling
        ''' "StartProgram" throws while "Startprogram" parses.
        ''' </summary>
        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
            If TypeOf value Is String Then
                ' The string is read as a member name, so "Startprogram" gives Startprogram.
                Return New Action([Enum].Parse(GetType(OAction), DirectCast(value, String)))
            End If
            Throw New ArgumentException("'value' must be of type 'String'.")
        End Function
        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            Return destinationType Is GetType(String)
        End Function
        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
            Return DirectCast(value, Action).MyType.ToString
        End Function

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' Builds the list the same way as the triggers version; with one property on Actions it
        ''' holds exactly one entry.
        ''' </summary>
        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Dim value As List(Of Action) = New List(Of Action)()
            Dim info() As PropertyInfo = GetType(Actions).GetProperties(BindingFlags.Static Or BindingFlags.Public)
            Dim i As PropertyInfo
            For Each i In info
                value.Add(CType(i.GetValue(GetType(Actions), Nothing), Action))
            Next
            Return New StandardValuesCollection(value)
        End Function
    End Class


#End Region


#Region "Princples"

    ''' <summary>
    ''' All three values are free text; RunLevels and LogonTypes supply the expected constants, but
    ''' nothing here enforces them.
    ''' </summary>
    Friend Class Principles

        Public Property RunLevel As String
        Public Property UserID As String
        Public Property LogonType As String

        Public NotInheritable Class RunLevels
            Public Const LeastPrivilege As String = "LeastPrivilege"
            Public Const HighestAvailable As String = "HighestAvailable"
        End Class


        Public NotInheritable Class LogonTypes
            ''' <summary>
            ''' The constant names describe each option for display, while the values are the
            ''' strings meant to go into LogonType.
            ''' </summary>
            Public Const RunOnlywhenUserIsLoggedON As String = "InteractiveToken"
            Public Const RunWhetherUserIsLoggedonOrNot As String = "Password"
            Public Const RunWhetherUserIsLoggedonOrNot_NoPW As String = "S4U"

        End Class

    End Class
#End Region

    ''' <summary>
    ''' Every flag marked Boolean is stored as text, and no conversion or validation happens in this
    ''' class.
    ''' </summary>
    Friend Class Settings

        '/* 
        '    Can be one of the following:
        '    Queue, IgnoreNew, Parallel, StopExisting
        '*/

        Public Property MultipleInstancesPolicy As String ' 'StopExisting'
        Public Property DisallowStartIfOnBatteries As String 'Boolean
        Public Property StopIfGoingOnBatteries As String 'Boolean
        Public Property AllowHardTerminate As String 'Boolean
        Public Property StartWhenAvailable As String 'Boolean
        Public Property RunOnlyIfNetworkAvailable As String 'Boolean
        Public Property AllowStartOnDemand As String 'Boolean
        Public Property Enabled As String 'Boolean
        Public Property Hidden As String 'Boolean
        Public Property RunOnlyIfIdle As String 'Boolean
        Public Property WakeToRun As String 'Boolean
        Public Property ExecutionTimeLimit As String 'ISO 8601: P3D = 3 days. P1DT12H = 1.5 days.
        ''' <summary>
        ''' Priority is the only numeric setting, and it is stored without a range check.
        ''' </summary>
        Public Property Priority As Integer
        Public Property Duration As String
        Public Property WaitTimeout As String
        Public Property StopOnIdleEnd As String 'Boolean
        Public Property RestartOnIdle As String 'Boolean

    End Class
End Class
