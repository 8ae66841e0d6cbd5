' Loads the PGUPDT settings once, in the shared constructor. It requests the PGUPDT response, pads
' it to 60 characters and parses it with FromString. Each value is then exposed through a
' read-only shared property. Unlike the other settings classes, FromString assigns every Boolean
' on both branches, so each flag reflects its own character rather than only being switched one
' way from its default.
Partial Public NotInheritable Class UserSecurityManager
    Public Class USERSEC_PGUPDT
        Private Const holdID As String = "PGUPDT"
        Private Shared holdBuffer As String = Nothing
        Private Shared holdAccess As Boolean = True
        Private Shared holdCanProcess As Boolean = False
        Private Shared holdForceRemap As Boolean = False
        Private Shared holdDescFormat As Integer = 0
        Private Shared holdDescPlacement As Integer = 0
        Private Shared holdCode As String = "  "
        Private Shared holdIncludeCredits As Boolean = True
        Private Shared holdDisableNew As Boolean = False
        Private Shared holdDescPreset As Integer = 0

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
            ' A blank response returns before any assignment and keeps the field defaults: access
            ' on, credits included, and the rest off or zero.
            If String.IsNullOrEmpty(Trim(str)) Then Return
            Try
                ' Access and included credits are on unless their character is "N". Processing,
                ' forced remap and disabling new transfers are on only for "Y".
                If Mid(str, 1, 1) = "N" Then
                    holdAccess = False
                Else
                    holdAccess = True
                End If
                If Mid(str, 2, 1) = "Y" Then
                    holdCanProcess = True
                Else
                    holdCanProcess = False
                End If
                If Mid(str, 3, 1) = "Y" Then
                    holdForceRemap = True
                Else
                    holdForceRemap = False
                End If

                ' Each digit field has its own Try, so a non-digit such as a space leaves that
                ' value at 0 and parsing carries on with the next position.
                Try
                    holdDescFormat = CInt(Mid(str, 4, 1))
                Catch ex As Exception
                End Try
                Try
                    holdDescPlacement = CInt(Mid(str, 5, 1))
                Catch ex As Exception
                End Try

                ' Two characters copied verbatim, spaces included.
                holdCode = Mid(str, 6, 2)
                If Mid(str, 8, 1) = "N" Then
                    holdIncludeCredits = False
                Else
                    holdIncludeCredits = True
                End If
                If Mid(str, 9, 1) = "Y" Then
                    holdDisableNew = True
                Else
                    holdDisableNew = False
                End If

                ' Example: "YNY12AB N3" gives access on, processing off, remap on, format 1,
                ' placement 2, code "AB", credits included (position 8 is a space), new transfers
                ' not disabled, and preset 3.
                Try
                    holdDescPreset = CInt(Mid(str, 10, 1))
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

        Public Shared ReadOnly Property HaveAccess() As Boolean
            Get
                Return holdAccess
            End Get
        End Property

        Public Shared ReadOnly Property CanProcessBenefits() As Boolean
            Get
                Return holdCanProcess
            End Get
        End Property

        Public Shared ReadOnly Property ForceRemapOfBenefits() As Boolean
            Get
                Return holdForceRemap
            End Get
        End Property

        ''' <summary>
        ''' 0 when position 4 was not a digit; otherwise the converted value of that character.
        ''' </summary>
        Public Shared ReadOnly Property DescriptionFormat() As Integer
            Get
                Return holdDescFormat
            End Get
        End Property

        Public Shared ReadOnly Property DescriptionPlacement() As Integer
            Get
                Return holdDescPlacement
            End Get
        End Property

        Public Shared ReadOnly Property Code() As String
            Get
                Return holdCode
            End Get
        End Property

        ''' <summary>
        ''' False only for an "N" at position 8.
        ''' </summary>
        Public Shared ReadOnly Property IncludeBenefitCredits() As Boolean
            Get
                Return holdIncludeCredits
            End Get
        End Property

        ''' <summary>
        ''' True only for a "Y" at position 9.
        ''' </summary>
        Public Shared ReadOnly Property DisableNewTransfers() As Boolean
            Get
                Return holdDisableNew
            End Get
        End Property

        Public Shared ReadOnly Property DescriptionPreset() As Integer
            Get
                Return holdDescPreset
            End Get
        End Property
    End Class
End Class
