Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

''' <summary>
''' Request body for a subscription activation, carrying a timestamp, a signature, the subscription
''' code, the email and nested device and software objects; the Newtonsoft and JavaScriptSerializer
''' defaults use these property names as written for the JSON keys.
''' </summary>
<Serializable()> _
Public Class clsSubcription_Activation
    Public property timestamp as String
    Public property signature as String
    Public property subscription as string
    Public Property email As String
    Public property device as clsDevice
    Public property software as clsSoftware

    ''' <summary>
    ''' Builds new clsDevice and clsSoftware objects from the passed ones instead of keeping the
    ''' caller's references.
    ''' </summary>
    sub new(ByVal timestamp as String, ByVal signature As String, ByVal subscription As String, ByVal email as string, ByVal device as clsDevice, ByVal software as clsSoftware)
        me.timestamp = timestamp
        me.signature = signature
        me.subscription = subscription
        me.email = email
        me.device = new clsDevice(device)
        me.software = new clsSoftware(software)
    End Sub

    ''' <summary>
    ''' Builds the nested device and software objects from loose field values, for callers that have
    ''' no clsDevice or clsSoftware yet.
    ''' </summary>
    sub new(ByVal timestamp As String, ByVal signature As String, ByVal subscription As String, ByVal email As String, _
            ByVal fingerprint As String, ByVal operating_system As String, ByVal ram As String, _
            ByVal name As String, ByVal version As String)

        me.timestamp = timestamp
        me.signature = signature
        me.subscription = subscription
        me.email = email
        device = new clsDevice(fingerprint, operating_system, ram)
        software = new clsSoftware(name, version)

    End Sub

End Class

''' <summary>
''' Same shape as the activation request, but it sends an already issued license instead of a
''' subscription code.
''' </summary>
<Serializable()> _
Public Class clsSubcription_License
    Public Property timestamp As String
    Public Property signature As String
    Public Property license As String
    Public Property email As String
    Public property device as clsDevice
    Public property software as clsSoftware

    sub new(ByVal timestamp as String, ByVal signature as String, ByVal license as String, ByVal email as string, ByVal device as clsDevice, ByVal software as clsSoftware)
        me.timestamp = timestamp
        me.signature = signature
        me.license = license
        me.email = email
        me.device = new clsDevice(device)
        me.software = new clsSoftware(software)
    End Sub
End Class

<Serializable()> _
Public Class clsSubscription_Release
    Public Property timestamp As String
    Public Property signature As String
    Public Property license As String
    Public property device as clsDevice
    Public property software as clsSoftware

    ''' <summary>
    ''' Unlike the other requests, it keeps the caller's device instance, so later changes the
    ''' caller makes to it show up here; software is still rebuilt through new clsSoftware.
    ''' </summary>
    sub new(ByVal timestamp As String, ByVal signature As String, ByVal license As String, ByVal device As clsDevice, ByVal software as clsSoftware)
        me.timestamp = timestamp
        me.signature = signature
        me.license = license
        me.device = device
        me.software = new clsSoftware(software)
    End Sub

End Class

''' <summary>
''' Activation reply. Every value, including the expiry date parts, the counts and the optimizer
''' flags, arrives as a string. The first four properties start as empty strings, while the rest
''' stay Nothing when the reply leaves them out.
''' </summary>
<Serializable()> _
Public Class clsActivation_Response
    Public Property result As String = ""
    Public Property reason As String = ""
    public property subscription_type as String = ""
    Public property license as String = ""
    Public property exp_month As String
    Public property exp_day As String
    Public property exp_year As String
    Public Property remaining_licenses As String
    Public Property has_advanced_optimizer As String
    Public Property has_mix_optimizer As String
    public property company as clsCompany = Nothing
End Class

''' <summary>
''' License check reply: the activation reply without the license and remaining_licenses fields.
''' </summary>
<Serializable()> _
Public Class clsLicense_Response
    Public Property result As String = ""
    Public Property reason As String = ""
    Public Property subscription_type As String = ""
    Public property exp_month As String
    Public property exp_day As String
    Public property exp_year As String
    Public Property has_advanced_optimizer As String
    Public Property has_mix_optimizer As String
    Public property company as clsCompany = Nothing
End Class

<Serializable()> _
Public Class clsSubscription_Release_Response
    Public Property result As String
    Public Property reason As String
    Public Property remaining_licenses As String
End Class

''' <summary>
''' Typed form of a license, with integer date parts and Boolean feature flags instead of the
''' response strings.
''' </summary>
<Serializable()>
Public Class clsLicenseInfo
    Public Property Fingerprint As String
    Public Property License As String
    Public Property Email As String
    Public property ExpMonth as Integer
    Public property ExpDay as Integer
    Public property ExpYear as Integer
    Public Property Subscription_Type As String
    Public Property Advanced_Optimizer As Boolean
    Public Property Mix_Optimizer As Boolean
    Public Property Company As clsCompany

    ''' <summary>
    ''' Counts day boundaries between the current moment and midnight at the start of the expiry
    ''' date. One is added to that count. The DateTime constructor throws
    ''' ArgumentOutOfRangeException for an impossible date, for example month 0 or day 31 in April,
    ''' so unset parts of 0 make this getter throw.
    ''' </summary>
    Public ReadOnly Property NumLicenseDaysRemaining As Integer
        Get
            Dim newinterval As DateInterval = DateInterval.Day
            Dim today_datetime As DateTime = Now
            Dim expiry_datetime As New DateTime(ExpYear, ExpMonth, ExpDay)
            NumLicenseDaysRemaining = CType(DateDiff(newinterval, today_datetime, expiry_datetime) + 1, Integer)
        End Get
    End Property


End Class
