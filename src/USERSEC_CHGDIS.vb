' Builds a 99-character district map once, in the shared constructor. Characters 1-50 come from
' the CHGDIS0 response and 51-99 from the CHGDIS1 response. The user's own district is then marked
' "Y". HasAccess(n) reads character n, so district 51 comes from the first character of the
' CHGDIS1 response.
Partial Public NotInheritable Class UserSecurityManager
    Public Class USERSEC_CHGDIS
        Private Const holdID0 As String = "CHGDIS0"
        Private Const holdID1 As String = "CHGDIS1"
        Private Shared holdBuffer As String = Nothing
        Private Shared holdAccess As String = ""

        ' a private constructor to prevent creation of an 'instance' of the class...
        Private Sub New()
        End Sub

        ' force the Shared Constructor to execute...
        Shared Sub New()
            ' get the string from the server
            holdAccess = holdAccess.PadRight(99, " ")

            holdBuffer = TELTANORSystem.TELTANORNetBase.TELTANORClass.ProcessRequestForUSERSEC(holdID0, 1, 70).PadRight(60, " ")
            Mid(holdAccess, 1, 50) = Mid(holdBuffer, 1, 50)

            ' holdBuffer is overwritten here, so Buffer exposes only the CHGDIS1 response.
            holdBuffer = TELTANORSystem.TELTANORNetBase.TELTANORClass.ProcessRequestForUSERSEC(holdID1, 1, 70).PadRight(60, " ")
            Mid(holdAccess, 51, 49) = Mid(holdBuffer, 1, 49)

            Try
                ' If UserDiNo does not convert or the replacement throws, the map stays as built.
                Mid(holdAccess, CInt(TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo), 1) = "Y"
            Catch ex As Exception

            End Try
        End Sub

        Public Shared Property Buffer() As String
            Get
                Return holdBuffer
            End Get
            Private Set(ByVal value As String)
                holdBuffer = value
            End Set
        End Property

        Public Shared ReadOnly Property HasAccess(ByVal District As Integer) As Boolean
            Get
                Try
                    ' A district outside 1-99 yields False. Mid throws for a start below 1, which
                    ' is caught below, and returns an empty string past the end.
                    If Mid(holdAccess, District, 1) = "Y" Then Return True
                    Return False
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property
    End Class
End Class
