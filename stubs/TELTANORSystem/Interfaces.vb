' STAND-IN: not the maker's TELTANORSystem library. The callback interfaces a client hands to it.
Namespace TELTANORNetBase

    Public Enum ApplicationType
        AppOnetier
    End Enum

    Public Interface ISocketCallback
        Sub SCK_CB_ErrorInfo(sender As Object, ByRef lngErrorNum As Integer, strErrorInformation As String)
        Sub SCK_CB_ProcessCommand(sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, strInfo As String, ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        Sub SCK_CB_ServerTimedOut(sender As Object)
    End Interface

    Public Interface IServerStatus
        Sub NotifyClient(sender As Object, Msg As String)
        Sub NotifyCloseProgress(sender As Object)
        Sub NotifyStartProgress(sender As Object)
        Sub NotifyProgress(sender As Object, percentage As Integer, Msg As String)
    End Interface

    Public Interface IServerTimerCallBack
        Sub Tick()
    End Interface

    Public Interface IXDSCallBack
        Sub XDS_CB_BadSessionID(ByVal sender As Object)
        Sub XDS_CB_DoneGettingMF(ByVal sender As Object)
        Sub XDS_CB_DoneGettingSettings(ByVal sender As Object, ByVal settingsEntry() As QSSXDSProxy.SettingsEntryNET)
        Sub XDS_CB_DoneUpdatingSettings(ByVal sender As Object)
        Sub XDS_CB_MFStatus(ByVal sender As Object, ByVal currFileName As String)
        Sub XDS_CB_RequestSettingsStatus(ByVal sender As Object)
    End Interface

    ''' <summary>What the control centre calls to end an application.</summary>
    Public Interface ITerminator
        Sub TerminateApplication(sender As Object, reason As String)
    End Interface

End Namespace
