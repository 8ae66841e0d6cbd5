Partial Public NotInheritable Class UserSecurityManager
    ''' <summary>
    ''' Parses the TPRQST record once through the shared constructor.
    ''' </summary>
    Public Class USERSEC_TPRQST
        Private Const holdID As String = "TPRQST"
        Private Shared holdBuffer As String = Nothing
        Private Shared holdAccess As Boolean = False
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
            ' A blank reply leaves DistrictAccess at 0.
            If String.IsNullOrEmpty(Trim(str)) Then Return
            Try
                If Mid(str, 1, 1) = "Y" Then
                    holdAccess = True
                End If
                Try
                    ' Position 2 is a single digit from 0 to 9. A space or non-digit fails
                    ' conversion and leaves 0, without affecting the outer parse.
                    holdDistrict = CInt(Mid(str, 2, 1))
                Catch ex As Exception
                End Try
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
        ''' Ranges from 0 to 9; 0 also covers a blank or non-numeric position 2.
        ''' </summary>
        Public Shared ReadOnly Property DistrictAccess() As Integer
            Get
                Return holdDistrict
            End Get
        End Property
    End Class
End Class
