' Adapts the IServerStatus callbacks into .NET events. Each interface method raises its matching
' event with the arguments unchanged. Forms can then handle server notices, the start and close of
' a progress display, and percentage updates through event handlers instead of implementing the
' interface.
Imports TELTANORSystem.TELTANORNetBase


Public Class MyServerStatusCallBack
    Implements IServerStatus

    Public Event StartProgress(sender As Object)
    Public Event CloseProgress(sender As Object)
    Public Event Notify(sender As Object, msg As String)
    Public Event Progress(sender As Object, percentage As Integer, msg As String)


    Public Sub NotifyClient(sender As Object, Msg As String) Implements IServerStatus.NotifyClient
        RaiseEvent Notify(sender, Msg)
    End Sub
    Public Sub NotifyCloseProgress(sender As Object) Implements IServerStatus.NotifyCloseProgress
        RaiseEvent CloseProgress(sender)
    End Sub
    Public Sub NotifyStartProgress(sender As Object) Implements IServerStatus.NotifyStartProgress
        RaiseEvent StartProgress(sender)
    End Sub
    ''' <summary>
    ''' The percentage and message pass through unchecked, so any range rule is left to the handler.
    ''' </summary>
    Public Sub NotifyProgress(sender As Object, percentage As Integer, Msg As String) Implements IServerStatus.NotifyProgress
        RaiseEvent Progress(sender, percentage, Msg)
    End Sub
End Class
