Imports LANLABEX
Imports TELTANORSystem.TELTANORNetBase

''' <summary>
''' Covers three rules: parsing menu records into nodes, collecting records through the socket
''' callback, and reading user security records by character position. Each test runs against the
''' program started by Start.
''' </summary>
Public Class RuleTests

    ''' <summary>A 100-character menu record of a file node.</summary>
    Private Shared Function MenuRecord(ByVal masterFileID As String, ByVal access As String) As String
        ' The field widths are 1+4+50+2+4+8+8+1+10+1+4+7, which makes 100 characters. The record
        ' keeps that length only if access is one character.
        Return "F" & masterFileID.PadRight(4) & "Node".PadRight(50) & "01" & "TRNS" & Space(8) & Space(8) & "M" & "TASK".PadRight(10) & access & "T001" & Space(7)
    End Function

    <Fact>
    Public Sub FromStringReadsTheFieldsAndLocksTheMergesTheUserMayNotDo()
        Start()
        ' A one-character record throws InvalidCastException rather than giving a node.
        Assert.Throws(Of InvalidCastException)(Function() LinkNode.FromString("F"))
        Dim node As LinkNode = LinkNode.FromString(MenuRecord("PG01", "W"))
        ' Text comes back without its padding, while ModuleTaskName keeps its ten-character
        ' padding.
        Assert.Equal({"Node", "PG01", "TRNS", "    ", "M", "TASK      ", "W", "T001"},
                     {node.Text, node.MasterFileID, node.Category1, node.Category2, node.ModuleTaskFlag, node.ModuleTaskName, node.AccessFlag, node.TransferCode})
        ' Access "O" marks the node to be omitted.
        Assert.True(LinkNode.FromString(MenuRecord("PG01", "O")).Omit)
        ' The single fund (PG0205) may not merge, the cross fund (PG0210) may.
        Assert.Equal("X", LinkNode.FromString(MenuRecord("PG03", "W")).AccessFlag)
        ' The same "W" flag becomes "X" for PG03 but stays "W" for PG04, so the lock depends on
        ' the master file ID.
        Assert.Equal("W", LinkNode.FromString(MenuRecord("PG04", "W")).AccessFlag)
    End Sub

    ''' <summary>
    ''' These lists are set in the caching test before the handlers are attached. They collect what
    ''' each event delivers.
    ''' </summary>
    Private completed, passed As List(Of String)

    Private Sub Completed_(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        ' Stores the header status and the records in EntryPoint.GLSCB joined by "+", so "03:A+B"
        ' means status 03 carried records A and B.
        completed.Add(MH.strStatus & ":" & String.Join("+", EntryPoint.GLSCB.Records))
    End Sub

    Private Sub Passed_(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        passed.Add(MH.strStatus)
    End Sub

    Private Shared Sub Send(ByVal callBack As MySocketCallBack, ByVal status As String, ByVal text As String)
        ' Feeds one message straight into the callback as a completed server request, with the
        ' status in the header and the text as data.
        callBack.SCK_CB_ProcessCommand(Nothing, New TELTANORSocketProxy.MessageHeaderNET With {.strStatus = status}, text, TELTANORSocketProxy.ServerRequestStatus.Complete)
    End Sub

    <Fact>
    Public Sub CachingCollectsTheRecordsOfOneReplyAndPassesTheEndOn()
        Start()
        completed = New List(Of String)
        passed = New List(Of String)
        Dim caching As New MySocketCallBack(MySocketCallBack.CACHING_MODE.CACHE_RECORDS, True)
        AddHandler caching.NotifyReceiveComplete, AddressOf Completed_
        AddHandler caching.NotifyProcessCommand, AddressOf Passed_
        ' Clears any records left from earlier use, so that only this test's messages are
        ' collected.
        caching.ResetRecords()
        ' The trace runs as follows. Status 01 opens a reply, each 02 adds its text (A, then B),
        ' 05 is dropped, and 03 ends the reply with "03:A+B". Then 01 opens another reply, and 04
        ' ends it with no records as "04:". In caching mode none of these messages reaches
        ' NotifyProcessCommand.
        For Each message As String() In {({"01", ""}), ({"02", "A"}), ({"02", "B"}), ({"05", "ignored"}), ({"03", ""}), ({"01", ""}), ({"04", ""})}
            Send(caching, message(0), message(1))
        Next
        Assert.Equal({"03:A+B", "04:"}, completed.ToArray())
        Assert.Empty(passed)
        ' The cache's buffers are split into records; an empty slot gives none.
        Assert.Equal({"ABC", "DEF"}, SplitRecords({Nothing, "ABCDEF"}, 3))

        ' Without caching, every status, 05 included, is passed to NotifyProcessCommand in the
        ' order it arrived.
        Dim passing As New MySocketCallBack()
        AddHandler passing.NotifyProcessCommand, AddressOf Passed_
        For Each status As String In {"01", "02", "05"}
            Send(passing, status, "")
        Next
        Assert.Equal({"01", "02", "05"}, passed.ToArray())
    End Sub

    <Fact>
    Public Sub UserSecurityRecordsAreReadByPosition()
        Start()
        ' PGUPDT program option data "0510": PG0205 "Y11YYYYN1YE2ABCNY", PG0210 "Y11NYYYN1YE2ABCYY".
        Assert.Equal("PG0205", UserSecurityManager.USERSEC_PG02xx.SingleFundUsersecID)
        ' The two PG02 records differ only at the 4th and 16th characters. That fits CanTrans
        ' being True for single and False for cross, and CanMergeTransactions being False for
        ' single and True for cross.
        Assert.Equal({True, False, True, True, False, True, False, True},
                     {UserSecurityManager.USERSEC_PG02xx.SingleCanTrans, UserSecurityManager.USERSEC_PG02xx.CrossCanTrans,
                      UserSecurityManager.USERSEC_PG02xx.SingleFundAutoNumbered, UserSecurityManager.USERSEC_PG02xx.SingleMustBalance,
                      UserSecurityManager.USERSEC_PG02xx.SingleAutoApprove, UserSecurityManager.USERSEC_PG02xx.SingleValidate,
                      UserSecurityManager.USERSEC_PG02xx.SingleCanMergeTransactions, UserSecurityManager.USERSEC_PG02xx.CrossCanMergeTransactions})
        ' GLNOTE05 "2", GLNOTE10 "1".
        Assert.Equal(UserSecurityManager.USERSEC_GLNOTExx.Note_Mode.Enabled, UserSecurityManager.USERSEC_GLNOTExx.SingleNoteMode)
        ' The note modes come from single-character codes, with "2" read as Enabled and "1" as
        ' ViewOnly.
        Assert.Equal(UserSecurityManager.USERSEC_GLNOTExx.Note_Mode.ViewOnly, UserSecurityManager.USERSEC_GLNOTExx.CrossNoteMode)
        ' CHGDIS0 "YNNNY"; the user's own district 05 is always granted.
        Assert.Equal({True, False, True, False}, {1, 2, 5, 0}.Select(Function(d) UserSecurityManager.USERSEC_CHGDIS.HasAccess(d)).ToArray())
        ' PGUPDT "YYN12AAYN3".
        Assert.Equal({"True", "True", "False", "1", "2", "AA", "True", "False", "3"},
                     {UserSecurityManager.USERSEC_PGUPDT.HaveAccess.ToString, UserSecurityManager.USERSEC_PGUPDT.CanProcessBenefits.ToString,
                      UserSecurityManager.USERSEC_PGUPDT.ForceRemapOfBenefits.ToString, UserSecurityManager.USERSEC_PGUPDT.DescriptionFormat.ToString,
                      UserSecurityManager.USERSEC_PGUPDT.DescriptionPlacement.ToString, UserSecurityManager.USERSEC_PGUPDT.Code,
                      UserSecurityManager.USERSEC_PGUPDT.IncludeBenefitCredits.ToString, UserSecurityManager.USERSEC_PGUPDT.DisableNewTransfers.ToString,
                      UserSecurityManager.USERSEC_PGUPDT.DescriptionPreset.ToString})
        ' ATUPDT "Y1YYYYNYY" under ATUPDTTM "Y".
        Assert.Equal({True, True, False, True},
                     {UserSecurityManager.USERSEC_ATUPDT.HasMultiDistAccess, UserSecurityManager.USERSEC_ATUPDT.CanApproveJournal,
                      UserSecurityManager.USERSEC_ATUPDT.CanApproveTransVouchers, UserSecurityManager.USERSEC_ATUPDT.CanApprovePayrollSingleFund})
        ' TPRQST district access is expected to equal the user's own district, 05.
        Assert.Equal(5, UserSecurityManager.USERSEC_TPRQST.DistrictAccess)
        ' Byte11 returns the 11th character of the GETEMX record as a string.
        Assert.Equal("Y", UserSecurityManager.USERSEC_GETEMX.Byte11)
    End Sub

End Class
