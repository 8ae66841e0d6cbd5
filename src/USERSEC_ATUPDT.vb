' Loads the ATUPDT approval settings once, in the shared constructor, and exposes them as
' read-only shared flags. The constructor fetches the ATUPDT response and lets FromString turn its
' fixed character positions into flags. It then fetches ATUPDTTM. Unless that response begins with
' "Y", it switches off the journal, cash deposit, cash transfer, budget transfer and transfer
' voucher approvals, whatever ATUPDT said. The private constructor leaves the shared members as
' the only way in, and the first access to any of them triggers both server requests.
Partial Public NotInheritable Class UserSecurityManager
    Public Class USERSEC_ATUPDT
        Private Const holdID As String = "ATUPDT"
        Private Shared holdBuffer As String = Nothing
        Private Const holdID2 As String = "ATUPDTTM"
        Private Shared holdBuffer2 As String = Nothing
        Private Shared holdAccess As Boolean = True
        Private Shared holdMultiDist As Boolean = False
        Private Shared holdJournalApp As Boolean = True
        Private Shared holdCashDepApp As Boolean = True
        Private Shared holdCashTransTF As Boolean = True
        Private Shared holdBudgetTrans As Boolean = True
        Private Shared holdCashTransTV As Boolean = False
        Private Shared holdPayrollSingle As Boolean = False
        Private Shared holdPayrollCross As Boolean = False

        ' a private constructor to prevent creation of an 'instance' of the class...
        Private Sub New()
        End Sub

        ' force the Shared Constructor to execute...
        Shared Sub New()
            ' get the string from the server
            holdBuffer = TELTANORSystem.TELTANORNetBase.TELTANORClass.ProcessRequestForUSERSEC(holdID, 1, 70).PadRight(60, " ")
            ' fill the properties
            FromString(holdBuffer)

            ' This check must follow FromString. If it ran earlier, a "Y" at position 7 of ATUPDT
            ' would turn holdCashTransTV back on after it had been cleared. The multi-district and
            ' payroll flags are not touched here.
            holdBuffer2 = TELTANORSystem.TELTANORNetBase.TELTANORClass.ProcessRequestForUSERSEC(holdID2, 1, 70).PadRight(60, " ")
            If Mid(holdBuffer2, 1, 1) <> "Y" Then
                holdJournalApp = False
                holdCashDepApp = False
                holdCashTransTF = False
                holdBudgetTrans = False
                holdCashTransTV = False
            End If
        End Sub

        ' populate the data from a String Received by the Server...
        Private Shared Sub FromString(ByVal str As String)
            ' A blank response leaves every flag at its field default.
            If String.IsNullOrEmpty(Trim(str)) Then Return
            Try
                ' Mid is 1-based and the buffer is padded to 60, so positions 1-9 always exist.
                ' Flags that default to True are cleared only by "N". Flags that default to False
                ' are set only by "Y", or by "1" at position 2. Any other character keeps the
                ' default. Example: "Y1NYYNYYN" turns on multi-district, cash deposit, cash
                ' transfer, transfer vouchers and single-fund payroll, and leaves journal, budget
                ' and cross-fund payroll off.
                If Mid(str, 1, 1) = "N" Then
                    holdAccess = False
                End If
                If Mid(str, 2, 1) = "1" Then
                    holdMultiDist = True
                End If
                If Mid(str, 3, 1) = "N" Then
                    holdJournalApp = False
                End If
                If Mid(str, 4, 1) = "N" Then
                    holdCashDepApp = False
                End If
                If Mid(str, 5, 1) = "N" Then
                    holdCashTransTF = False
                End If
                If Mid(str, 6, 1) = "N" Then
                    holdBudgetTrans = False
                End If
                If Mid(str, 7, 1) = "Y" Then
                    holdCashTransTV = True
                End If
                If Mid(str, 8, 1) = "Y" Then
                    holdPayrollSingle = True
                End If
                If Mid(str, 9, 1) = "Y" Then
                    holdPayrollCross = True
                End If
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

        Public Shared ReadOnly Property HasMultiDistAccess() As Boolean
            Get
                Return holdMultiDist
            End Get
        End Property

        Public Shared ReadOnly Property CanApproveJournal() As Boolean
            Get
                Return holdJournalApp
            End Get
        End Property

        Public Shared ReadOnly Property CanApproveCashDep() As Boolean
            Get
                Return holdCashDepApp
            End Get
        End Property

        Public Shared ReadOnly Property CanApproveCashTrans() As Boolean
            Get
                Return holdCashTransTF
            End Get
        End Property

        Public Shared ReadOnly Property CanApproveBudgetTrans() As Boolean
            Get
                Return holdBudgetTrans
            End Get
        End Property

        Public Shared ReadOnly Property CanApproveTransVouchers() As Boolean
            Get
                Return holdCashTransTV
            End Get
        End Property

        Public Shared ReadOnly Property CanApprovePayrollSingleFund() As Boolean
            Get
                Return holdPayrollSingle
            End Get
        End Property

        Public Shared ReadOnly Property CanApprovePayrollCrossFund() As Boolean
            Get
                Return holdPayrollCross
            End Get
        End Property

        ''' <summary>
        ''' Returns only the ATUPDT key; the ATUPDTTM key has no accessor here.
        ''' </summary>
        Public Shared ReadOnly Property UsersecID As String
            Get
                Return holdID
            End Get
        End Property
    End Class
End Class
