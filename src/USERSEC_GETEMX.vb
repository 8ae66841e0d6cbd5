Partial Public NotInheritable Class UserSecurityManager
    ''' <summary>
    ''' Callers get the raw GETEMX reply and one character of it; nothing is parsed into fields.
    ''' </summary>
    Public Class USERSEC_GETEMX
        Private Const holdID As String = "GETEMX"
        Private Shared holdBuffer As String = Nothing
        Private Shared holdDistrict As Integer = 0

        ' a private constructor to prevent creation of an 'instance' of the class..
        Private Sub New()
        End Sub

        ' force the Shared Constructor to execute...
        Shared Sub New()
            ' get the string from the server
            holdBuffer = TELTANORSystem.TELTANORNetBase.TELTANORClass.ProcessRequestForUSERSEC(holdID, 1, 70).PadRight(60, " ")
            ' fill the properties
            FromString(holdBuffer)
        End Sub

        ' populate the data from a String Received by the Server...
        Private Shared Sub FromString(ByVal str As String)
            If String.IsNullOrEmpty(Trim(str)) Then Return
            Try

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

        Public Shared ReadOnly Property UsersecID As String
            Get
                Return holdID
            End Get
        End Property

        ''' <summary>
        ''' Position 11 of the padded reply. The reply is padded to 60 characters, so this is always
        ''' one character and is a space when the server sent fewer than 11.
        ''' </summary>
        Public Shared ReadOnly Property Byte11() As String
            Get
                Return Mid(holdBuffer, 11, 1)
            End Get
        End Property
    End Class
End Class
