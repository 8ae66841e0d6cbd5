Imports System.Reflection
Imports LANLABEX

''' <summary>
''' The GL server calls, each against the GL stand-in server with the replies written here:
''' replies/CMD-OPT.txt in the test data folder, one message a line (status, then text); no file
''' means the server times out.
''' </summary>
Public Class GlobalServerCallTests

    ''' <summary>
    ''' WriteAllLines replaces any earlier reply for the pair, one message a line. The server
    ''' answers each line with its first two characters as the status and the rest as the text, and
    ''' drops lines shorter than two characters. So "01" is status 01 with no text, and "02" plus a
    ''' record is one record message.
    ''' </summary>
    Private Shared Sub Reply(ByVal commandAndOption As String, ByVal ParamArray messages() As String)
        File.WriteAllLines(Path.Combine(DataFolder, "replies", commandAndOption & ".txt"), messages)
    End Sub

    ''' <summary>
    ''' Without the reply file the server gives no answer, so the socket raises
    ''' SCK_CB_ServerTimedOut instead of any messages. File.Delete does not throw when the file is
    ''' already gone, so a second NoReply is harmless.
    ''' </summary>
    Private Shared Sub NoReply(ByVal commandAndOption As String)
        File.Delete(Path.Combine(DataFolder, "replies", commandAndOption & ".txt"))
    End Sub

    ''' <summary>The wait is over and no handler of GlobalServerCalls is left on the GL socket callback.</summary>
    Private Shared Function Detached() As Boolean
        ' These names are the backing fields behind MySocketCallBack's NotifyReceiveComplete,
        ' NotifyProcessCommand and NotifyServerTimeout events. If an event is renamed, GetField
        ' gives Nothing and the GetValue call throws.
        For Each name As String In {"NotifyReceiveCompleteEvent", "NotifyProcessCommandEvent", "NotifyServerTimeoutEvent"}
            ' The field is Nothing when no handler at all is attached, which counts as detached.
            Dim handlers As [Delegate] = CType(GetType(MySocketCallBack).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(EntryPoint.GLSCB), [Delegate])
            ' Any delegate whose method is declared in GlobalServerCalls means a call left its
            ' handler on the shared GL callback. The next call would then also hear this reply.
            If handlers IsNot Nothing AndAlso handlers.GetInvocationList().Any(Function(d) d.Method.DeclaringType Is GetType(GlobalServerCalls)) Then Return False
        Next
        ' Handlers gone is not enough: the processing flag must also have been reset.
        Return Not EntryPoint.IsProcessing
    End Function

    <Fact>
    Public Sub ProgramOptionRecordsComeFrom0904()
        Start()
        ' The shipped 09-04 reply is saved and put back in the Finally because other callers read
        ' it too. For example, the progress check in MainWindowTests counts the messages it sends.
        Dim sample() As String = File.ReadAllLines(Path.Combine(DataFolder, "replies", "09-04.txt"))
        Try
            Dim args As New GlobalServerCalls.ProgamOptionData With {.District = "5", .Program = "ABC"}
            ' The request is the district zero-filled to two, three blanks, then the program: "5"
            ' and "ABC" give "05   ABC".
            Assert.Equal("05   ABC", args.ToString)
            ' An eight-character key (district 05, program ABC padded) is followed by 40
            ' characters. The Data each record exposes is those 40, here "X1" padded.
            Dim record As String = "05ABC   " & "X1".PadRight(40)
            ' The reply opens with status 01 and ends with 03. Each status 02 message adds one
            ' record in arrival order, so X1 then Y2.
            Reply("09-04", "01", "02" & record, "02" & record.Replace("X1", "Y2"), "03")
            ' False means no DB error. Only a status 04 message makes this call return True.
            Assert.False(OnUi(Function() GlobalServerCalls.GetProgamOptionRecord(args)))
            Assert.Equal({"X1", "Y2"}, args.Records.Select(Function(r) r.Data.Trim).ToArray())

            ' No records found; an error with none.
            Reply("09-04", "01", "03")
            ' With status 03 alone, Records stays Nothing and DBError is empty rather than
            ' Nothing.
            Assert.False(OnUi(Function() GlobalServerCalls.GetProgamOptionRecord(args)))
            Assert.Null(args.Records)
            Assert.Equal("", args.DBError)
            Reply("09-04", "01", "04FILE DOWN")
            Assert.True(OnUi(Function() GlobalServerCalls.GetProgamOptionRecord(args)))
            Assert.Equal("FILE DOWN", args.DBError)

            ' A record that arrived before the status 04 does not stop the call reporting the
            ' error.
            Reply("09-04", "01", "02" & record, "04FILE LOCKED")
            Assert.True(OnUi(Function() GlobalServerCalls.GetProgamOptionRecord(args)))
            Assert.Equal("FILE LOCKED", args.DBError)

            NoReply("09-04")
            ' A time-out is not reported as a DB error: the call returns False with Records still
            ' Nothing. This holds even though args was reused after calls that got answers.
            Assert.False(OnUi(Function() GlobalServerCalls.GetProgamOptionRecord(args)))
            Assert.Null(args.Records)
            ' This also checks the time-out path, which leaves through the timeout handler rather
            ' than the receive-complete one.
            Assert.True(Detached())
        Finally
            File.WriteAllLines(Path.Combine(DataFolder, "replies", "09-04.txt"), sample)
        End Try
    End Sub

    <Fact>
    Public Sub GLHeadersAndTheirWarrantsComeFrom2706()
        Start()
        Dim args As New GlobalServerCalls.GLHeaderRecordData With {.District = "5", .Year = "25", .TypeOfSearch = GlobalServerCalls.GLHeaderRecordData.SearchType.MultiFund,
            .TransFromDate = #7/1/2024#, .Description = " pay ", .ApprovalStatus = GlobalServerCalls.GLHeaderRecordData.ApprovalStatuses.Both,
            .WarrantLow = "123", .TransferHigh = "45", .SearchDetail = True}
        ' Each field is separated by "|" and unset fields stay empty. District 5 becomes 05,
        ' MultiFund becomes 02000, and the date becomes 20240701 (yyyyMMdd). " pay " is trimmed,
        ' Both becomes 1, WarrantLow 123 is zero-filled to eight (00000123), TransferHigh 45 to
        ' six (000045), and SearchDetail becomes Y.
        Assert.Equal("05|25|02000|20240701||pay||1|00000123|||000045||||Y", args.ToString)

        ' The record is district 05, year 25, type PY, reference 000045, a 30-character
        ' description, then an eight-character warrant. That warrant ends up in WarrantNumbers.
        Reply("27-06", "01", "020525PY000045" & "Payroll transfer".PadRight(30) & "00001234", "03")
        Assert.False(OnUi(Function() GlobalServerCalls.GetGLHeaderRecords(args)))
        Assert.Equal({"000045", "Payroll transfer"}, {args.Records(0).RefNo, args.Records(0).Description})
        Assert.Equal({"00001234"}, args.WarrantNumbers)

        Reply("27-06", "01", "03")
        Assert.False(OnUi(Function() GlobalServerCalls.GetGLHeaderRecords(args)))
        ' Status 03 with no 02 before it leaves Records as Nothing.
        Assert.Null(args.Records)
        Reply("27-06", "01", "04GL FILE DOWN")
        Assert.True(OnUi(Function() GlobalServerCalls.GetGLHeaderRecords(args)))
        Assert.Equal("GL FILE DOWN", args.DBError)

        NoReply("27-06")
        Assert.False(OnUi(Function() GlobalServerCalls.GetGLHeaderRecords(args)))
        ' After a time-out WarrantNumbers is Nothing as well as Records.
        Assert.Null(args.WarrantNumbers)
        Assert.True(Detached())
    End Sub

    <Fact>
    Public Sub NotesFlagsComeFrom0601()
        Start()
        Dim args As New GlobalServerCalls.CheckForNotesData With {.District = "5", .Year = "25", .Type1 = "TF", .RefNo1 = "45", .Type3 = "JE"}
        Dim request As String = args.ToString
        ' The request has a fixed length of 264 whatever is filled in.
        Assert.Equal(264, request.Length)
        ' The first 14 characters are district 05, year 25, type TF padded to four, and reference
        ' 45 zero-filled to six. The type slots start at 5, 29 and 53, 24 apart, and the unset
        ' second type is four blanks.
        Assert.Equal({"0525TF  000045", "    ", "JE  "}, {request.Substring(0, 14), Mid(request, 29, 4), Mid(request, 53, 4)})

        ' The text "YNY" holds one Y or N per type in slot order. Type2HasNotes is False because
        ' of its N, not because the slot is empty.
        Reply("06-01", "01", "02YNY", "03")
        Assert.False(OnUi(Function() GlobalServerCalls.CheckForNotes(args)))
        Assert.Equal({True, False, True}, {args.Type1HasNotes, args.Type2HasNotes, args.Type3HasNotes})

        Reply("06-01", "01", "05NOTES FILE DOWN")
        ' Here status 05 counts as an error. The call returns True and all three flags read False,
        ' although the previous reply set two of them.
        Assert.True(OnUi(Function() GlobalServerCalls.CheckForNotes(args)))
        Assert.Equal({False, False, False}, {args.Type1HasNotes, args.Type2HasNotes, args.Type3HasNotes})

        NoReply("06-01")
        Assert.False(OnUi(Function() GlobalServerCalls.CheckForNotes(args)))
        Assert.True(Detached())
    End Sub

    <Fact>
    Public Sub PseudoCodesResolveThrough1803()
        Start()
        ' This is a single message with status 00 and no 01/03 framing. The 24 leading characters
        ' (0525, PAYROLL padded to twelve, eight blanks) precede the resolved account class, which
        ' is returned as is.
        Reply("18-03", "00" & "0525PAYROLL     " & Space(8) & "01-0000-2100")
        Assert.Equal("01-0000-2100", OnUi(Function() GlobalServerCalls.GetResolvedAcctClassFromPseudoCode("5", "25", "PAYROLL")))

        Reply("18-03", "04NOT FOUND")
        ' Both a status 04 and a time-out give Nothing, so a caller cannot tell them apart from
        ' the result.
        Assert.Null(OnUi(Function() GlobalServerCalls.GetResolvedAcctClassFromPseudoCode("5", "25", "PAYROLL")))

        NoReply("18-03")
        Assert.Null(OnUi(Function() GlobalServerCalls.GetResolvedAcctClassFromPseudoCode("5", "25", "PAYROLL")))
        Assert.True(Detached())
    End Sub

    <Fact>
    Public Sub TheCSSFOptionRecordComesFrom1003Once()
        Start()
        Reply("10-03", "01", "02" & "CSSF OPTIONS".PadRight(20), "03")
        ' The 20-character record comes back in Value.Data.
        Dim first As GlobalServerCalls.CSSFOptionRecord = OnUi(Function() GlobalServerCalls.GetCSSFOptionRecord(EntryPoint.GLSocketProxy))
        Assert.Equal("CSSF OPTIONS", first.Value.Data.Trim)
        ' Later calls keep the first answer without asking the server.
        NoReply("10-03")
        Assert.Same(first, OnUi(Function() GlobalServerCalls.GetCSSFOptionRecord(EntryPoint.GLSocketProxy)))
        Assert.True(Detached())
    End Sub

    <Fact>
    Public Sub WarrantsComeFrom1002()
        Start()
        Dim args As New GlobalServerCalls.WarrantLookupData With {.District = "5", .Year = "2025", .SSN = "123456789", .FromDate = "07/01/2024"}
        ' The district is zero-filled to three here, "005", not two as in the other requests. The
        ' year stays four digits, and 40 blanks close the request.
        Assert.Equal("005" & "2025" & "123456789" & "07/01/2024" & Space(40), args.ToString)

        ' The fields are warrant 8, date paid 10, a second date 10, status 1, amount right-aligned
        ' in 14, and comment 30. The second date is not among the columns checked.
        Dim warrant As String = "00001234" & "08/15/2024" & "08/31/2024" & "P" & "1250.00".PadLeft(14) & "August payroll".PadRight(30)
        Reply("10-02", "01", "02" & warrant, "03")
        Assert.False(OnUi(Function() GlobalServerCalls.CheckForWarrants(args)))
        Dim row As DataRow = args.Warrant_DataSet.Tables("Table1").Rows.Cast(Of DataRow)().Single()
        ' The amount and comment come back trimmed. gDatePaidSort is the paid date rewritten as
        ' yyyyMMdd, so 08/15/2024 gives 20240815.
        Assert.Equal({"00001234", "08/15/2024", "P", "1250.00", "August payroll", "20240815"},
                     {"gWarrant", "gDatePaid", "gStatus", "gAmount", "gComment", "gDatePaidSort"}.Select(Function(column) CStr(row(column))).ToArray())

        Reply("10-02", "01", "04SSN NOT FOUND")
        ' A fresh, empty WarrantLookupData is enough to reach the error path, because the reply
        ' does not depend on the request.
        Assert.True(OnUi(Function() GlobalServerCalls.CheckForWarrants(New GlobalServerCalls.WarrantLookupData)))

        NoReply("10-02")
        Assert.False(OnUi(Function() GlobalServerCalls.CheckForWarrants(New GlobalServerCalls.WarrantLookupData)))
        Assert.True(Detached())
    End Sub

    <Fact>
    Public Sub TransfersAreDeletedThrough0402()
        Start()
        Dim args As New GlobalServerCalls.DeleteTransferData With {.District = "5", .Year = "25", .Type = "TF", .RefNo = "45",
                                                                 .UpdateMode = GlobalServerCalls.DeleteTransferData.UpdateType.Updating}
        ' The two-digit year "25" goes out as "2025" and the reference is zero-filled to six.
        ' UpdateMode Updating becomes "Y", followed by 20 blanks.
        Assert.Equal("005" & "2025" & "TF" & "000045" & "Y" & Space(20), args.ToString)

        Reply("04-02", "01", "02", "03")
        ' Unlike the lookups, True here means the delete went through. A status 02 with no text is
        ' the success reply.
        Assert.True(OnUi(Function() GlobalServerCalls.DeleteTransfer(args)))
        Assert.Equal("", args.DBError)

        Reply("04-02", "01", "05TRANSFER APPROVED")
        Assert.False(OnUi(Function() GlobalServerCalls.DeleteTransfer(args)))
        ' The status 05 text becomes DBError and the call returns False.
        Assert.Equal("TRANSFER APPROVED", args.DBError)

        ' A time-out is no DB error.
        NoReply("04-02")
        Assert.True(OnUi(Function() GlobalServerCalls.DeleteTransfer(args)))
        Assert.True(Detached())
    End Sub

End Class
