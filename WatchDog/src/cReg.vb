''' <summary>
''' Licence check. No licence file or key is issued for this copy, so it always answers
''' unregistered and every registration attempt is refused.
''' </summary>
Public Class cReg
    Private _registered As Boolean = False

    Public Sub CheckLicenseFile()
        _registered = False
    End Sub

    Public Function IsRegistered() As Boolean
        Return _registered
    End Function

    Public ReadOnly Property RegisteredName() As String
        Get
            Return ""
        End Get
    End Property

    Public Function Register(ByVal key As String, ByVal email As String, ByVal name As String, ByVal reserved As String) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Stand-in for the online order service (billing): ordering is not available, nothing is paid.
''' </summary>
Public Class RegNowAff
    Public Shared Sub OrderOnline()
        MsgBox("Ordering online is not available.", MsgBoxStyle.Information, My.Application.Info.ProductName)
    End Sub
End Class
