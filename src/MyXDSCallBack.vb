' Turns the IXDSCallBack interface callbacks into ordinary .NET events, so consumers can subscribe
' with AddHandler or WithEvents instead of implementing the interface. Each interface method
' raises its matching event with the same arguments, unchanged. The sender is whatever object
' invokes the callback, and raising an event that has no subscribers does nothing.
Option Strict On
Option Explicit On
Imports TELTANORSystem
Public Class MyXDSCallBack
    Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack

    Public Event BadSessionID(ByVal sender As Object)
    Public Event DoneGettingMF(ByVal sender As Object)
    ''' <summary>
    ''' Handlers receive the same array reference the caller passed, so a change made by one handler
    ''' is visible to later handlers and to the caller.
    ''' </summary>
    Public Event DoneGettingSettings(ByVal sender As Object, ByVal settingsEntry() As TELTANORSystem.TELTANORNetBase.QSSXDSProxy.SettingsEntryNET)
    Public Event DoneUpdatingSettings(ByVal sender As Object)
    Public Event MFStatus(ByVal sender As Object, ByVal currFileName As String)
    Public Event RequestSettingsStatus(ByVal sender As Object)

    ''' <summary>
    ''' RaiseEvent runs every subscribed handler synchronously on the thread that invoked the
    ''' callback, before this method returns.
    ''' </summary>
    Public Sub XDS_CB_BadSessionID(ByVal sender As Object) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_BadSessionID
        RaiseEvent BadSessionID(sender)
    End Sub

    Public Sub XDS_CB_DoneGettingMF(ByVal sender As Object) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_DoneGettingMF
        RaiseEvent DoneGettingMF(sender)
    End Sub

    Public Sub XDS_CB_DoneGettingSettings(ByVal sender As Object, ByVal settingsEntry() As TELTANORSystem.TELTANORNetBase.QSSXDSProxy.SettingsEntryNET) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_DoneGettingSettings
        RaiseEvent DoneGettingSettings(sender, settingsEntry)
    End Sub

    Public Sub XDS_CB_DoneUpdatingSettings(ByVal sender As Object) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_DoneUpdatingSettings
        RaiseEvent DoneUpdatingSettings(sender)
    End Sub

    Public Sub XDS_CB_MFStatus(ByVal sender As Object, ByVal currFileName As String) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_MFStatus
        RaiseEvent MFStatus(sender, currFileName)
    End Sub

    Public Sub XDS_CB_RequestSettingsStatus(ByVal sender As Object) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_RequestSettingsStatus
        RaiseEvent RequestSettingsStatus(sender)
    End Sub

End Class
