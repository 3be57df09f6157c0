' Extends the top-level ZALTETIX.Common.MonitorRule with an enabled flag, a phone number and six
' alert texts: a down and an up text for each of email, SMS and popup. The Global qualifier is
' needed because this namespace nests under the project root namespace, which is why other files
' import WatchDog.ZALTETIX.Common. Each property only stores and returns its backing field, and
' MonitoredRequestEx fills every one except Enabled when it is constructed.
Namespace ZALTETIX.Common
Public Class MonitorRuleEx
    Inherits Global.ZALTETIX.Common.MonitorRule

    Private _enabled As Boolean
    Private _email As String
    Private _phone As String
    Private _emailTextDown As String
    Private _emailTextUp As String
    Private _smsTextDown As String
    Private _smsTextUp As String
    Private _popupTextDown As String
    Private _popupTextUp As String

    Public Property Enabled() As Boolean
        Get
            Return Me._enabled
        End Get
        Set(ByVal value As Boolean)
            Me._enabled = value
        End Set
    End Property


    Public Property Phone() As String
        Get
            Return Me._phone
        End Get
        Set(ByVal value As String)
            Me._phone = value
        End Set
    End Property

    Public Property EmailTextDown() As String
        Get
            Return Me._emailTextDown
        End Get
        Set(ByVal value As String)
            Me._emailTextDown = value
        End Set
    End Property

    ''' <summary>
    ''' This property is typed Object but backed by a String, and the setter converts with CStr.
    ''' Assigning 42 stores "42", and a value CStr cannot convert throws InvalidCastException;
    ''' SMSTextUp and PopupTextUp behave the same way.
    ''' </summary>
    Public Property EmailTextUp() As Object
        Get
            Return Me._emailTextUp
        End Get
        Set(ByVal value As Object)
            Me._emailTextUp = CStr(value)
        End Set
    End Property

    Public Property SMSTextDown() As String
        Get
            Return Me._smsTextDown
        End Get
        Set(ByVal value As String)
            Me._smsTextDown = value
        End Set
    End Property

    Public Property SMSTextUp() As Object
        Get
            Return Me._smsTextUp
        End Get
        Set(ByVal value As Object)
            Me._smsTextUp = CStr(value)
        End Set
    End Property

    Public Property PopupTextDown() As String
        Get
            Return Me._popupTextDown
        End Get
        Set(ByVal value As String)
            Me._popupTextDown = value
        End Set
    End Property

    Public Property PopupTextUp() As Object
        Get
            Return Me._popupTextUp
        End Get
        Set(ByVal value As Object)
            Me._popupTextUp = CStr(value)
        End Set
    End Property
End Class
End Namespace
