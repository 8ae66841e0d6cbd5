' STAND-IN: not the maker's TELTANORSystem library. The signed-in user, the server table, USERSEC
' records and the control centre (QCC), all read from the data folder.
Namespace TELTANORNetBase

    Public NotInheritable Class TELTANORClass

        Private Shared mainForm As Form

        Public Shared ReadOnly Property UserName As String
            Get
                Return StandInData.Config("UserName")
            End Get
        End Property

        Public Shared Function UserDiNo() As String
            Return StandInData.Config("UserDiNo")
        End Function

        Public Shared Function UserYear() As String
            Return StandInData.Config("UserYear")
        End Function

        ''' <summary>The default server, from config.txt.</summary>
        Public Shared ReadOnly Property Server As String
            Get
                Return StandInData.Config("Server", "localhost")
            End Get
        End Property

        Public Shared Function GetServerIPFromModuleName(ByVal app As String, ByVal moduleName As String, ByVal defaultServer As String) As String
            Return StandInData.Config("Server." & app & "." & moduleName, defaultServer)
        End Function

        Public Shared Function GetServerPortFromModuleName(ByVal app As String, ByVal moduleName As String, ByVal defaultPort As String) As String
            Return StandInData.Config("Port." & app & "." & moduleName, defaultPort)
        End Function

        ''' <summary>Characters start to start + length - 1 of the user's record for the id, or "".</summary>
        Public Shared Function ProcessRequestForUSERSEC(ByVal id As String, ByVal start As Integer, ByVal length As Integer) As String
            Return Mid(If(StandInData.Lookup("usersec.txt", id), ""), start, length)
        End Function

        ''' <summary>The control centre keeps the main form it is given.</summary>
        Public Shared Sub RegisterMainForm(ByVal form As Form)
            mainForm = form
        End Sub

        ''' <summary>Tells the control centre the application is leaving: it forgets what it kept.</summary>
        Public Shared Sub TELTANORCloseQCC()
            mainForm = Nothing
            TELTANORGlobal.Terminator = Nothing
            StandInQCC.Registered = False
        End Sub

    End Class

    ''' <summary>The control centre: it keeps what is registered with it.</summary>
    Friend Module StandInQCC
        Friend Registered As Boolean
    End Module

End Namespace
