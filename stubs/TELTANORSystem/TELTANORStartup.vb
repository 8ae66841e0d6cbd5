' STAND-IN: not the maker's TELTANORSystem library. Application start-up: the control centre, the
' primary socket and the user's settings.
Imports TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures

Namespace TELTANORNetBase

    Public Class TELTANORStartup

        Private holdClientSocket As TELTANORSocketProxy

        Public ReadOnly Property ClientSocket As TELTANORSocketProxy
            Get
                Return holdClientSocket
            End Get
        End Property

        Public Sub TELTANORStartUp(ByVal isLogin As Boolean, ByVal appType As ApplicationType, ByVal sessionID As Integer)
            TELTANORGlobal.AddStatus(1, "Started for user " & TELTANORClass.UserName)
        End Sub

        Public Sub SetupQCC()
            StandInQCC.StartWatching()
        End Sub

        ''' <summary>Opens the primary socket with the callbacks registered now.</summary>
        Public Sub SetupComms(ByVal task As ServerTaskInfo, ByVal app As String, ByVal moduleName As String)
            holdClientSocket = New TELTANORSocketProxy(task, TELTANORGlobal.SocketCallBack, TELTANORGlobal.StatusCallBack)
        End Sub

        Public Sub GetSettings(ByVal user As String, ByVal app As String, ByVal section As String, ByVal task As String, ByVal parms As Object, ByVal b1 As Boolean, ByVal b2 As Boolean)
            QSSXDSProxy.LoadSettings()
        End Sub

    End Class

End Namespace
