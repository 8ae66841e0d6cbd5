' Turns each server timer Tick callback into a ServerTimerTick event that subscribers can handle.
Imports TELTANORSystem.TELTANORNetBase
Public Class MyServerTimerCallBack
    Implements IServerTimerCallBack
    Public Event ServerTimerTick()
    Public Sub Tick() Implements IServerTimerCallBack.Tick
        RaiseEvent ServerTimerTick()
    End Sub
End Class
