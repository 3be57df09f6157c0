Namespace ZALTETIX.Application
    ''' <summary>
    ''' A form that receives what the browser window loads (SMS keys) and where it navigates.
    ''' </summary>
    Public Interface KeyStoreCallBack
        Sub StoreKeys(ByVal keys As String)
        Sub URLChanged(ByVal url As String)
        Sub Detach()
    End Interface
End Namespace
