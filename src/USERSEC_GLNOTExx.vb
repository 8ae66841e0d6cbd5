Partial Public NotInheritable Class UserSecurityManager
    ''' <summary>
    ''' Note access mode per fund. It uses the same PGUPDT fund codes as USERSEC_PG02xx, with ids
    ''' "GLNOTE" followed by the fund code.
    ''' </summary>
    Public Class USERSEC_GLNOTExx
        Private Const holdID As String = "GLNOTE"
        Private Shared holdSingleFundCode As String = "  "
        Private Shared holdCrossFundCode As String = "  "

        Private Shared singleBuffer As String = Nothing
        Private Shared singleMode As Note_Mode = Note_Mode.Disabled
        Private Shared crossBuffer As String = Nothing
        Private Shared crossMode As Note_Mode = Note_Mode.Disabled
        Private Shared holdAccess As Boolean = True

        ' a private constructor to prevent creation of an 'instance' of the class...
        Private Sub New()
        End Sub

        ' force the Shared Constructor to execute...
        Shared Sub New()
            ' get the fund that is setup in PGUPDT
            Dim args As New GlobalServerCalls.ProgamOptionData
            args.District = "00"
            args.Program = "PGUPDT"
            GlobalServerCalls.GetProgamOptionRecord(args)

            ' If there is no option record, the codes stay two spaces and the requests go out as
            ' "GLNOTE  ".
            Try
                holdSingleFundCode = Mid(args.Records(0).Data, 1, 2)
                holdCrossFundCode = Mid(args.Records(0).Data, 3, 2)
            Catch ex As Exception
            End Try

            ' get the string from the server for single fund
            singleBuffer = TELTANORSystem.TELTANORNetBase.TELTANORClass.ProcessRequestForUSERSEC(holdID & holdSingleFundCode, 1, 70).PadRight(60, " ")

            ' fill the properties for single fund
            SingleFromString(singleBuffer)

            ' get the string from the server for cross fund
            crossBuffer = TELTANORSystem.TELTANORNetBase.TELTANORClass.ProcessRequestForUSERSEC(holdID & holdCrossFundCode, 1, 70).PadRight(60, " ")

            ' fill the properties for cross fund
            CrossFromString(crossBuffer)
        End Sub

        ' populate the data for the single fund from a String Received by the Server...
        Private Shared Sub SingleFromString(ByVal str As String)
            ' A blank reply leaves the mode Disabled. A non-blank reply cannot be shorter than one
            ' character, so Substring(0, 1) cannot go out of range here.
            If String.IsNullOrEmpty(Trim(str)) Then Return

            ' First character: "1" is view only, "2" or "3" is enabled, and anything else is
            ' disabled.
            If str.Substring(0, 1) = "1" Then
                singleMode = Note_Mode.ViewOnly
            ElseIf str.Substring(0, 1) = "2" Or str.Substring(0, 1) = "3" Then
                singleMode = Note_Mode.Enabled
            Else
                singleMode = Note_Mode.Disabled
            End If
        End Sub

        ' populate the data for the cross fund from a String Received by the Server...
        Private Shared Sub CrossFromString(ByVal str As String)
            If String.IsNullOrEmpty(Trim(str)) Then Return

            ' Same mapping as the single fund; keep the two in step.
            If str.Substring(0, 1) = "1" Then
                crossMode = Note_Mode.ViewOnly
            ElseIf str.Substring(0, 1) = "2" Or str.Substring(0, 1) = "3" Then
                crossMode = Note_Mode.Enabled
            Else
                crossMode = Note_Mode.Disabled
            End If
        End Sub

        ''' <summary>
        ''' Disabled is the first member and has value 0, so it is the default for an unset mode.
        ''' </summary>
        Public Enum Note_Mode
            Disabled
            ViewOnly
            Enabled
        End Enum

        Public Shared ReadOnly Property SingleFundCode() As String
            Get
                Return holdSingleFundCode
            End Get
        End Property

        Public Shared ReadOnly Property CrossFundCode() As String
            Get
                Return holdCrossFundCode
            End Get
        End Property

        ''' <summary>
        ''' For example, fund code "05" gives "GLNOTE05".
        ''' </summary>
        Public Shared ReadOnly Property SingleFundUsersecID As String
            Get
                Return holdID & holdSingleFundCode
            End Get
        End Property

        Public Shared ReadOnly Property CrossFundUsersecID As String
            Get
                Return holdID & holdCrossFundCode
            End Get
        End Property

        Public Shared ReadOnly Property SingleFundBuffer() As String
            Get
                Return singleBuffer
            End Get
        End Property

        Public Shared ReadOnly Property CrossFundBuffer() As String
            Get
                Return crossBuffer
            End Get
        End Property

        Public Shared ReadOnly Property SingleNoteMode() As Note_Mode
            Get
                Return singleMode
            End Get
        End Property

        Public Shared ReadOnly Property CrossNoteMode() As Note_Mode
            Get
                Return crossMode
            End Get
        End Property
    End Class
End Class
