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
        End Sub

    End Class

    ''' <summary>
    ''' The control centre: it keeps what is registered with it. When the file qcc-terminate.txt
    ''' appears in the data folder, it asks the registered terminator to end the application, with
    ''' the file's text as the reason.
    ''' </summary>
    Friend Module StandInQCC
        Private WithEvents watch As Timer

        Friend Sub StartWatching()
            watch = New Timer With {.Interval = 1000, .Enabled = True}
        End Sub

        Private Sub watch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles watch.Tick
            Dim file As String = StandInData.DataFile("qcc-terminate.txt")
            If TELTANORGlobal.Terminator Is Nothing OrElse Not System.IO.File.Exists(file) Then Return
            Dim reason As String = System.IO.File.ReadAllText(file)
            System.IO.File.Delete(file)
            TELTANORGlobal.Terminator.TerminateApplication(Nothing, reason)
        End Sub
    End Module

End Namespace
