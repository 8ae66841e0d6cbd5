' Loads the PG02 settings for two funds, single and cross, once in the shared constructor and
' exposes them as read-only shared properties. The constructor first reads the PGUPDT program
' option record for district "00" to learn both two-character fund codes. It then requests "PG02"
' plus each code and passes each padded response to its own parser. SingleFromString and
' CrossFromString apply the same character layout to separate sets of fields, so a layout change
' must be made in both. Every flag starts False and can only be switched on, so a blank response
' leaves all defaults.
Partial Public NotInheritable Class UserSecurityManager
    Public Class USERSEC_PG02xx
        Private Const holdID As String = "PG02"
        ''' <summary>
        ''' Stays as two spaces unless the option record supplies a code; in that case the request
        ''' key becomes "PG02" followed by two spaces.
        ''' </summary>
        Private Shared holdSingleFundCode As String = "  "
        Private Shared holdCrossFundCode As String = "  "

        Private Shared singleBuffer As String = Nothing
        Private Shared singleDistrict As Boolean = False
        Private Shared singleFundAlloc As Boolean = False
        Private Shared holdSingleCanTrans As Boolean = False
        Private Shared singleInspectTrans As Boolean = False
        Private Shared singleChangeTrans As Boolean = False
        Private Shared singleDeleteTrans As Boolean = False
        Private Shared singleAutoApproval As Boolean = False
        Private Shared singleDistOption As Boolean = False
        Private Shared singleBalOption As Boolean = False
        Private Shared singleAutoNum As Boolean = False
        Private Shared singleMiscFlag As Integer = 0
        ''' <summary>
        ''' Later replaced by three characters copied verbatim from positions 13-15, padding spaces
        ''' included.
        ''' </summary>
        Private Shared singleMiscLabel As String = "   "
        Private Shared singleMergeTrans As Boolean = False
        Private Shared singleAutoValidate As Boolean = False

        Private Shared crossBuffer As String = Nothing
        Private Shared crossDistrict As Boolean = False
        Private Shared crossFundAlloc As Boolean = False
        Private Shared holdcrossCanTrans As Boolean = False
        Private Shared crossInspectTrans As Boolean = False
        Private Shared crossChangeTrans As Boolean = False
        Private Shared crossDeleteTrans As Boolean = False
        Private Shared crossAutoApproval As Boolean = False
        Private Shared crossDistOption As Boolean = False
        Private Shared crossBalOption As Boolean = False
        Private Shared crossAutoNum As Boolean = False
        Private Shared crossMiscFlag As Integer = 0
        Private Shared crossMiscLabel As String = "   "
        Private Shared crossMergeTrans As Boolean = False
        Private Shared crossAutoValidate As Boolean = False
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
            ' The fund codes must be known before the requests below, because each request key
            ' embeds one.
            GlobalServerCalls.GetProgamOptionRecord(args)

            Try
                ' Characters 1-2 of the first record's data hold the single-fund code and 3-4 the
                ' cross-fund code. If reading the record throws, the exception is swallowed and
                ' the codes keep their two-space defaults.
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
            ' Position 1 is not read. Padding to 60 guarantees that positions 2-17 exist, so each
            ' Mid below returns a full-length value.
            If String.IsNullOrEmpty(Trim(str)) Then Return

            Try
                ' Example: "X10YNNYY0YE3ABCYN" gives multi-district on, fund allocation off,
                ' transactions allowed, inspect and change off, delete and auto-approval on,
                ' distribution option off, must-balance on, auto-numbering on, misc flag 3, label
                ' "ABC", merge on and auto-validate off.
                If Mid(str, 2, 1) = "1" Then
                    singleDistrict = True
                End If
                If Mid(str, 3, 1) = "1" Then
                    singleFundAlloc = True
                End If
                If Mid(str, 4, 1) = "Y" Then
                    holdSingleCanTrans = True
                End If
                If Mid(str, 5, 1) = "Y" Then
                    singleInspectTrans = True
                End If
                If Mid(str, 6, 1) = "Y" Then
                    singleChangeTrans = True
                End If
                If Mid(str, 7, 1) = "Y" Then
                    singleDeleteTrans = True
                End If
                If Mid(str, 8, 1) = "Y" Then
                    singleAutoApproval = True
                End If
                If Mid(str, 9, 1) = "1" Then
                    singleDistOption = True
                End If
                If Mid(str, 10, 1) = "Y" Then
                    singleBalOption = True
                End If
                ' Auto-numbering is keyed on the letter "E", not "Y".
                If Mid(str, 11, 1) = "E" Then
                    singleAutoNum = True
                End If
                ' The inner Try keeps a non-digit at position 12, such as a space, from aborting
                ' the parse of positions 13-17. The flag then stays at 0.
                Try
                    singleMiscFlag = CInt(Mid(str, 12, 1))
                Catch ex As Exception
                End Try
                singleMiscLabel = Mid(str, 13, 3)
                If Mid(str, 16, 1) = "Y" Then
                    singleMergeTrans = True
                End If
                If Mid(str, 17, 1) = "Y" Then
                    singleAutoValidate = True
                End If
            Catch ex As Exception
            End Try
        End Sub

        ' populate the data for the cross fund from a String Received by the Server...
        Private Shared Sub CrossFromString(ByVal str As String)
            ' Same layout and rules as SingleFromString, applied to the cross-fund response and
            ' its fields.
            If String.IsNullOrEmpty(Trim(str)) Then Return

            Try
                If Mid(str, 2, 1) = "1" Then
                    crossDistrict = True
                End If
                If Mid(str, 3, 1) = "1" Then
                    crossFundAlloc = True
                End If
                If Mid(str, 4, 1) = "Y" Then
                    holdcrossCanTrans = True
                End If
                If Mid(str, 5, 1) = "Y" Then
                    crossInspectTrans = True
                End If
                If Mid(str, 6, 1) = "Y" Then
                    crossChangeTrans = True
                End If
                If Mid(str, 7, 1) = "Y" Then
                    crossDeleteTrans = True
                End If
                If Mid(str, 8, 1) = "Y" Then
                    crossAutoApproval = True
                End If
                If Mid(str, 9, 1) = "1" Then
                    crossDistOption = True
                End If
                If Mid(str, 10, 1) = "Y" Then
                    crossBalOption = True
                End If
                If Mid(str, 11, 1) = "E" Then
                    crossAutoNum = True
                End If
                Try
                    ' A failed conversion leaves crossMiscFlag at 0, and parsing continues with
                    ' the label.
                    crossMiscFlag = CInt(Mid(str, 12, 1))
                Catch ex As Exception
                End Try
                crossMiscLabel = Mid(str, 13, 3)
                If Mid(str, 16, 1) = "Y" Then
                    crossMergeTrans = True
                End If
                If Mid(str, 17, 1) = "Y" Then
                    crossAutoValidate = True
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The code read from the option record, or two spaces if that read failed.
        ''' </summary>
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
        ''' True only when position 2 of the single-fund response was "1".
        ''' </summary>
        Public Shared ReadOnly Property singleAllowMultiDistrict() As Boolean
            Get
                Return singleDistrict
            End Get
        End Property

        ''' <summary>
        ''' True only for a "Y" at position 4 of the single-fund response.
        ''' </summary>
        Public Shared ReadOnly Property SingleCanTrans() As Boolean
            Get
                Return holdSingleCanTrans
            End Get
        End Property

        ''' <summary>
        ''' Cross-fund counterpart of SingleCanTrans, from position 4.
        ''' </summary>
        Public Shared ReadOnly Property CrossCanTrans() As Boolean
            Get
                Return holdcrossCanTrans
            End Get
        End Property

        ''' <summary>
        ''' Cross-fund counterpart of singleAllowMultiDistrict, from position 2.
        ''' </summary>
        Public Shared ReadOnly Property crossAllowMultiDistrict() As Boolean
            Get
                Return crossDistrict
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the same key the shared constructor sent for the single-fund request.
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

        ''' <summary>
        ''' The response exactly as parsed, padded to 60 characters.
        ''' </summary>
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

        ''' <summary>
        ''' True only when position 11 of the single-fund response was "E".
        ''' </summary>
        Public Shared ReadOnly Property SingleFundAutoNumbered() As Boolean
            Get
                Return singleAutoNum
            End Get
        End Property

        Public Shared ReadOnly Property CrossFundAutoNumbered() As Boolean
            Get
                Return crossAutoNum
            End Get
        End Property

        ''' <summary>
        ''' Set from a "Y" at position 10.
        ''' </summary>
        Public Shared ReadOnly Property SingleMustBalance() As Boolean
            Get
                Return singleBalOption
            End Get
        End Property

        Public Shared ReadOnly Property CrossMustBalance() As Boolean
            Get
                Return crossBalOption
            End Get
        End Property

        ''' <summary>
        ''' Set from a "Y" at position 17.
        ''' </summary>
        Public Shared ReadOnly Property SingleValidate() As Boolean
            Get
                Return singleAutoValidate
            End Get
        End Property

        Public Shared ReadOnly Property CrossValidate() As Boolean
            Get
                Return crossAutoValidate
            End Get
        End Property

        ''' <summary>
        ''' Set from a "Y" at position 8.
        ''' </summary>
        Public Shared ReadOnly Property SingleAutoApprove() As Boolean
            Get
                Return singleAutoApproval
            End Get
        End Property

        Public Shared ReadOnly Property CrossAutoApprove() As Boolean
            Get
                Return crossAutoApproval
            End Get
        End Property

        ''' <summary>
        ''' Set from a "Y" at position 7.
        ''' </summary>
        Public Shared ReadOnly Property SingleCanDeleteTrans() As Boolean
            Get
                Return singleDeleteTrans
            End Get
        End Property

        Public Shared ReadOnly Property CrossCanDeleteTrans() As Boolean
            Get
                Return crossDeleteTrans
            End Get
        End Property

        ''' <summary>
        ''' Set from a "Y" at position 16.
        ''' </summary>
        Public Shared ReadOnly Property SingleCanMergeTransactions() As Boolean
            Get
                Return singleMergeTrans
            End Get
        End Property

        Public Shared ReadOnly Property CrossCanMergeTransactions() As Boolean
            Get
                Return crossMergeTrans
            End Get
        End Property
    End Class
End Class
