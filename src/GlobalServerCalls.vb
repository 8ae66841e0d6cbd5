''' <summary>
''' Sends general-ledger requests to a server and blocks the caller until the reply is handled,
''' turning each reply into records, flags, text or DataSet rows for the calling screen. Each public
''' call builds a request string from one of the nested data classes, waits for
''' EntryPoint.IsProcessing to clear, sets it, attaches a response handler and HandleTimeout to
''' EntryPoint.GLSCB, sends the command, then pumps Windows messages until a handler or
''' HandleTimeout clears the flag. Handlers skip messages whose command and option differ from their
''' own and write into shared fields, which the caller then copies back or returns. The shared flag
''' lets one request be outstanding at a time.
''' </summary>
Public NotInheritable Class GlobalServerCalls

#Region "Get GL Program Option & GLHDR Records"
#Region "GlobalVariables"
    ''' <summary>
    ''' Set to EntryPoint.GLSocketProxy at the start of most requests; its TaskInfo and CommandInfo
    ''' are overwritten each time, so it carries the settings of the last request sent through it.
    ''' </summary>
    Private Shared mySocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy 'Socket to Server
    ''' <summary>
    ''' Reset to -1 before each request so the first increment in a handler yields index 0; it then
    ''' serves as the write index into the result arrays.
    ''' </summary>
    Private Shared numOfRecsReturned As Integer     'number of records that come back from the server
    Private Shared holdProgOptionRecs() As TELTANORSystem.Databases.GLDSYS.PROGRAM_OPTION ' array where program option records are put as they are received
    Private Shared holdGLHeaderRecs() As TELTANORSystem.Databases.GLDSYS.D_GL_HEADER     'array where records will be collected as they are received
    ''' <summary>
    ''' Kept parallel to holdGLHeaderRecs, so index i holds the warrant number cut from the tail of
    ''' record i.
    ''' </summary>
    Private Shared holdGLWarrs() As String          'array where warrant numbers for the records are put
    ''' <summary>
    ''' Shared by every request here: each public call clears it first, a handler fills it from the
    ''' reply text, and the caller copies it into its data object.
    ''' </summary>
    Private Shared holdDBError As String = ""       'variable to hold any error message
    ''' <summary>
    ''' Returned unchanged by most public calls, so True there means failure; DeleteTransfer returns
    ''' its negation instead.
    ''' </summary>
    Private Shared hadDBError As Boolean = False    'DB error occurred
    ''' <summary>
    ''' Raised only by ProcessCheckForNotes and copied into the caller's CheckForNotesData once the
    ''' wait ends.
    ''' </summary>
    Private Shared holdNotes1 As Boolean = False    'holds whether there are notes are Transfer Description #1
    Private Shared holdNotes2 As Boolean = False    'holds whether there are notes are Transfer Description #2
    Private Shared holdNotes3 As Boolean = False    'holds whether there are notes are Transfer Description #3
#End Region
#Region "Classes & Enumerators"
    ''' <summary>
    ''' Request and result holder for GetProgamOptionRecord: District and Program form the request
    ''' through ToString, and Records and DBError are filled in after the reply.
    ''' </summary>
    Public Class ProgamOptionData
        Private returnRecords() As TELTANORSystem.Databases.GLDSYS.PROGRAM_OPTION = Nothing 'records to return to the host
        Private holdError As String = ""        'Variable to hold any error that occurs
        Private holdDist As String = ""         'variable to hold district
        Private holdProgram As String = ""      'variable to hold the program to retrieve options for

        Public Property District() As String
            Get
                Return holdDist
            End Get
            Set(ByVal Value As String)
                holdDist = Value
            End Set
        End Property
        Public Property Program() As String
            Get
                Return holdProgram
            End Get
            Set(ByVal Value As String)
                holdProgram = Value
            End Set
        End Property

        Public Property Records() As TELTANORSystem.Databases.GLDSYS.PROGRAM_OPTION()
            Get
                Return returnRecords
            End Get
            Set(ByVal Value() As TELTANORSystem.Databases.GLDSYS.PROGRAM_OPTION)
                returnRecords = Value
            End Set
        End Property
        Public Property DBError() As String
            Get
                Return holdError
            End Get
            Set(ByVal Value As String)
                holdError = Value
            End Set
        End Property
        ''' <summary>
        ''' Builds the request as a 2-character zero-padded district followed by a 6-character
        ''' space-padded program, so district "5" and program "GL" give "05    GL". PadLeft never
        ''' shortens, so longer values widen the string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder
            sb.Append(holdDist.PadLeft(2, "0"c))
            sb.Append(holdProgram.PadLeft(6, " "c))
            Return sb.ToString
        End Function
    End Class
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Search criteria and results for GetGLHeaderRecords; ToString packs the criteria into a
    ''' pipe-delimited request, and Records, WarrantNumbers and DBError are set from the reply.
    ''' </summary>
    Public Class GLHeaderRecordData
        Private returnRecords() As TELTANORSystem.Databases.GLDSYS.D_GL_HEADER = Nothing  'records to return to the host
        Private returnWarrants() As String = Nothing                                 'list of warrants in the records
        Private holdError As String = ""        'Variable to hold any error that occurs
        Private holdDist As String = ""         'variable to hold district
        Private holdYear As String = ""         'variable to hold year
        ''' <summary>
        ''' Starts at SingleFund, the zero value of the enum.
        ''' </summary>
        Private holdSearch As SearchType        'variable to hold search type
        ''' <summary>
        ''' Left at this value, a date that formats as 00000000 is sent as an empty field by
        ''' ToString.
        ''' </summary>
        Private holdTranFrom As Date = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2.ZERO_DATE    'Beginning date in the range of transaction date for the search from
        Private holdTranTo As Date = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2.ZERO_DATE     'Beginning date in the range of transaction date for the search to
        Private holdDesc As String = ""         'what to look for in the transaction descriptions
        Private holdAuditID As String = ""      'what to look for in the audit id
        ''' <summary>
        ''' Defaults to Approved, which ToString sends as "2".
        ''' </summary>
        Private holdApprovalStatus As ApprovalStatuses = GlobalServerCalls.GLHeaderRecordData.ApprovalStatuses.Approved  'approval status for search
        Private holdWarrLow As String = ""      'beginning of warrant range
        Private holdWarrHigh As String = ""     'end of warrant range
        Private holdTranLow As String = ""      'beginning of the transfer range
        Private holdTranHigh As String = ""     'end of the transfer range
        Private holdApprovFrom As Date = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2.ZERO_DATE  'beginning of the approval date range for the search from
        Private holdApprovTo As Date = TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2.ZERO_DATE    'beginning of the approval date range for the search to
        Private holdApprovID As String = ""     'what to look for in the approval id
        Private holdSearchDetail As Boolean = False 'whether or not to retrieve detail records

        ''' <summary>
        ''' ToString does not send these integer values; it maps Both to "1", Approved to "2" and
        ''' Unapproved to "3".
        ''' </summary>
        Public Enum ApprovalStatuses As Integer
            Approved
            Unapproved
            Both
        End Enum
        ''' <summary>
        ''' ToString sends SingleFund as "20000" and any other value as "02000".
        ''' </summary>
        Public Enum SearchType As Integer
            SingleFund
            MultiFund
        End Enum
        Public Property District() As String
            Get
                Return holdDist
            End Get
            Set(ByVal Value As String)
                holdDist = Value
            End Set
        End Property
        Public Property Year() As String
            Get
                Return holdYear
            End Get
            Set(ByVal Value As String)
                holdYear = Value
            End Set
        End Property
        Public Property TypeOfSearch() As SearchType
            Get
                Return holdSearch
            End Get
            Set(ByVal Value As SearchType)
                holdSearch = Value
            End Set
        End Property
        Public Property TransFromDate() As Date
            Get
                Return holdTranFrom
            End Get
            Set(ByVal Value As Date)
                holdTranFrom = Value
            End Set
        End Property
        Public Property TransToDate() As Date
            Get
                Return holdTranTo
            End Get
            Set(ByVal Value As Date)
                holdTranTo = Value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return holdDesc
            End Get
            Set(ByVal Value As String)
                holdDesc = Value
            End Set
        End Property
        Public Property AuditID() As String
            Get
                Return holdAuditID
            End Get
            Set(ByVal Value As String)
                holdAuditID = Value
            End Set
        End Property
        Public Property ApprovalStatus() As ApprovalStatuses
            Get
                Return holdApprovalStatus
            End Get
            Set(ByVal Value As ApprovalStatuses)
                holdApprovalStatus = Value
            End Set
        End Property
        Public Property WarrantLow() As String
            Get
                Return holdWarrLow
            End Get
            Set(ByVal Value As String)
                ' A blank or all-space value clears the bound; otherwise it is zero-padded to 8,
                ' so "123" is stored as "00000123". Trim is called on Value, so Nothing cannot be
                ' assigned here.
                If Value.Trim = "" Then
                    holdWarrLow = ""
                Else
                    holdWarrLow = Value.PadLeft(8, "0"c)
                End If
            End Set
        End Property
        Public Property WarrantHigh() As String
            Get
                Return holdWarrHigh
            End Get
            Set(ByVal Value As String)
                ' Same rule as WarrantLow: blank clears the bound, other input is left-padded with
                ' zeros to 8 characters and longer input is kept whole.
                If Value.Trim = "" Then
                    holdWarrHigh = ""
                Else
                    holdWarrHigh = Value.PadLeft(8, "0"c)
                End If
            End Set
        End Property
        Public Property TransferLow() As String
            Get
                Return holdTranLow
            End Get
            Set(ByVal Value As String)
                ' Transfer bounds pad to 6 rather than 8, so "42" becomes "000042"; blank input
                ' clears the bound.
                If Value.Trim = "" Then
                    holdTranLow = ""
                Else
                    holdTranLow = Value.PadLeft(6, "0"c)
                End If
            End Set
        End Property
        Public Property TransferHigh() As String
            Get
                Return holdTranHigh
            End Get
            Set(ByVal Value As String)
                ' Same 6-character zero padding as TransferLow, with blank input clearing the
                ' bound.
                If Value.Trim = "" Then
                    holdTranHigh = ""
                Else
                    holdTranHigh = Value.PadLeft(6, "0"c)
                End If
            End Set
        End Property
        Public Property ApprovalFromDate() As Date
            Get
                Return holdApprovFrom
            End Get
            Set(ByVal Value As Date)
                holdApprovFrom = Value
            End Set
        End Property
        Public Property ApprovalToDate() As Date
            Get
                Return holdApprovTo
            End Get
            Set(ByVal Value As Date)
                holdApprovTo = Value
            End Set
        End Property
        Public Property ApprovalID() As String
            Get
                Return holdApprovID
            End Get
            Set(ByVal Value As String)
                holdApprovID = Value
            End Set
        End Property
        Public Property SearchDetail() As Boolean
            Get
                Return holdSearchDetail
            End Get
            Set(ByVal Value As Boolean)
                holdSearchDetail = Value
            End Set
        End Property

        Public Property Records() As TELTANORSystem.Databases.GLDSYS.D_GL_HEADER()
            Get
                Return returnRecords
            End Get
            Set(ByVal Value() As TELTANORSystem.Databases.GLDSYS.D_GL_HEADER)
                returnRecords = Value
            End Set
        End Property
        Public Property WarrantNumbers() As String()
            Get
                Return returnWarrants
            End Get
            Set(ByVal Value() As String)
                returnWarrants = Value
            End Set
        End Property
        Public Property DBError() As String
            Get
                Return holdError
            End Get
            Set(ByVal Value As String)
                holdError = Value
            End Set
        End Property
        ''' <summary>
        ''' Produces 16 fields joined by 15 pipes with no trailing pipe: district, year, search
        ''' type, transaction from and to, description, audit ID, approval status, warrant low and
        ''' high, transfer low and high, approval from and to, approval ID and the detail flag. With
        ''' district "7", a single-fund search, Approved status, no dates or text and no detail, the
        ''' result is "07|" then the year then "|20000|||||2||||||||N".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder
            ' The district is zero-padded to 2, but the year is sent exactly as stored, with no
            ' padding.
            sb.Append(holdDist.PadLeft(2, "0"c))
            sb.Append("|")
            sb.Append(holdYear)
            sb.Append("|")
            If TypeOfSearch = SearchType.SingleFund Then
                sb.Append("20000")
            Else
                sb.Append("02000")
            End If
            sb.Append("|")
            ' getCCYYMMDDStringFromDate runs twice here; a date that formats as 00000000 is left
            ' out, leaving nothing between its two pipes.
            If getCCYYMMDDStringFromDate(holdTranFrom) <> "00000000" Then
                sb.Append(getCCYYMMDDStringFromDate(holdTranFrom))
            End If
            sb.Append("|")
            If getCCYYMMDDStringFromDate(holdTranTo) <> "00000000" Then
                sb.Append(getCCYYMMDDStringFromDate(holdTranTo))
            End If
            sb.Append("|")
            ' Text criteria are trimmed, so a description of only spaces is sent as an empty
            ' field.
            sb.Append(holdDesc.Trim)
            sb.Append("|")
            sb.Append(holdAuditID.Trim)
            sb.Append("|")
            ' Three separate checks map the status; one matches for each defined enum value, while
            ' a value outside the enum leaves this field empty.
            If holdApprovalStatus = ApprovalStatuses.Both Then
                sb.Append("1")
            End If
            If holdApprovalStatus = ApprovalStatuses.Approved Then
                sb.Append("2")
            End If
            If holdApprovalStatus = ApprovalStatuses.Unapproved Then
                sb.Append("3")
            End If
            sb.Append("|")
            sb.Append(holdWarrLow.Trim)
            sb.Append("|")
            sb.Append(holdWarrHigh.Trim)
            sb.Append("|")
            sb.Append(holdTranLow.Trim)
            sb.Append("|")
            sb.Append(holdTranHigh.Trim)
            sb.Append("|")
            If getCCYYMMDDStringFromDate(holdApprovFrom) <> "00000000" Then
                sb.Append(getCCYYMMDDStringFromDate(holdApprovFrom))
            End If
            sb.Append("|")
            If getCCYYMMDDStringFromDate(holdApprovTo) <> "00000000" Then
                sb.Append(getCCYYMMDDStringFromDate(holdApprovTo))
            End If
            sb.Append("|")
            sb.Append(holdApprovID.Trim)
            sb.Append("|")
            ' Detail retrieval is sent as Y, anything else as N, so this field is never empty.
            If holdSearchDetail Then
                sb.Append("Y")
            Else
                sb.Append("N")
            End If
            Return sb.ToString
        End Function
    End Class
    ''' <summary>
    ''' Holds up to three type and reference pairs for CheckForNotes; the three HasNotes properties
    ''' are written back from the reply and are not part of the request string.
    ''' </summary>
    Public Class CheckForNotesData
        Private holdDist As String = ""
        Private holdYear As String = ""
        Private holdType1 As String = ""
        Private holdRefNo1 As String = ""
        Private holdType2 As String = ""
        Private holdRefNo2 As String = ""
        Private holdType3 As String = ""
        Private holdRefNo3 As String = ""
        Private holdHasNotes1 As Boolean = False
        Private holdHasNotes2 As Boolean = False
        Private holdHasNotes3 As Boolean = False

        Public Property District() As String
            Get
                Return holdDist
            End Get
            Set(ByVal Value As String)
                holdDist = Value
            End Set
        End Property
        Public Property Year() As String
            Get
                Return holdYear
            End Get
            Set(ByVal Value As String)
                holdYear = Value
            End Set
        End Property
        Public Property Type1() As String
            Get
                Return holdType1
            End Get
            Set(ByVal Value As String)
                holdType1 = Value
            End Set
        End Property
        Public Property RefNo1() As String
            Get
                Return holdRefNo1
            End Get
            Set(ByVal Value As String)
                holdRefNo1 = Value
            End Set
        End Property
        Public Property Type2() As String
            Get
                Return holdType2
            End Get
            Set(ByVal Value As String)
                holdType2 = Value
            End Set
        End Property
        Public Property RefNo2() As String
            Get
                Return holdRefNo2
            End Get
            Set(ByVal Value As String)
                holdRefNo2 = Value
            End Set
        End Property
        Public Property Type3() As String
            Get
                Return holdType3
            End Get
            Set(ByVal Value As String)
                holdType3 = Value
            End Set
        End Property
        Public Property RefNo3() As String
            Get
                Return holdRefNo3
            End Get
            Set(ByVal Value As String)
                holdRefNo3 = Value
            End Set
        End Property
        Public Property Type1HasNotes() As Boolean
            Get
                Return holdHasNotes1
            End Get
            Set(ByVal Value As Boolean)
                holdHasNotes1 = Value
            End Set
        End Property
        Public Property Type2HasNotes() As Boolean
            Get
                Return holdHasNotes2
            End Get
            Set(ByVal Value As Boolean)
                holdHasNotes2 = Value
            End Set
        End Property
        Public Property Type3HasNotes() As Boolean
            Get
                Return holdHasNotes3
            End Get
            Set(ByVal Value As Boolean)
                holdHasNotes3 = Value
            End Set
        End Property
        ''' <summary>
        ''' Lays the request into a 264-character space-filled buffer: district at 1-2, year at 3-4,
        ''' then three 24-character slots starting at 5, 29 and 53, each a 4-character type and a
        ''' 20-character reference area. The Mid statement writes no more than the given length and
        ''' no more than the replacement's length, so reference "42" becomes "000042" in positions
        ''' 9-14 with 15-28 left as spaces, and a type longer than 4 is cut to 4.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim holdData As String = ""
            ' An exception, such as from a property set to Nothing, is swallowed and the partly
            ' filled buffer is returned.
            Try
                holdData = holdData.PadRight(264, " "c)
                Mid(holdData, 1, 2) = holdDist.PadLeft(2, "0"c)
                Mid(holdData, 3, 2) = holdYear.PadLeft(2, "0"c)
                Mid(holdData, 5, 4) = holdType1.PadRight(4, " "c)
                ' A blank reference leaves its 20 positions as spaces rather than writing a
                ' zero-filled number.
                If holdRefNo1.Trim <> "" Then
                    Mid(holdData, 9, 20) = holdRefNo1.PadLeft(6, "0"c)
                End If
                Mid(holdData, 29, 4) = holdType2.PadRight(4, " "c)
                If holdRefNo2.Trim <> "" Then
                    Mid(holdData, 33, 20) = holdRefNo2.PadLeft(6, "0"c)
                End If
                Mid(holdData, 53, 4) = holdType3.PadRight(4, " "c)
                If holdRefNo3.Trim <> "" Then
                    Mid(holdData, 57, 20) = holdRefNo3.PadLeft(6, "0"c)
                End If
            Catch ex As Exception
            End Try
            Return holdData
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Sends the program option request built from holdData and blocks until
    ''' ProcessGetProgOptionRecord or HandleTimeout clears EntryPoint.IsProcessing. On return
    ''' holdData.Records is Nothing when no records came back or the request timed out,
    ''' holdData.DBError holds the server text when an error was recorded, and the function returns
    ''' True only when a database error was recorded.
    ''' </summary>
    Friend Shared Function GetProgamOptionRecord(ByVal holdData As ProgamOptionData) As Boolean
        holdProgOptionRecs = Nothing                                                'desider may be reused, so make sure that any previous array of records is empty
        holdDBError = ""                                                             'make sure that any previous DB error is cleared
        hadDBError = False                                                          'reset the db error flag
        numOfRecsReturned = -1
        Dim holdInfoString As String
        holdInfoString = holdData.ToString
        ' Waits for any other outstanding request to release the flag; DoEvents keeps processing
        ' queued window messages in the meantime.
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While
        ' Claiming the flag before sending is what the later wait loop relies on: the handler
        ' setting it back to False is the signal that the reply has been handled.
        EntryPoint.IsProcessing = True
        ' With CACHE_RECORDS the handler reads the reply from GLSCB.Records when
        ' NotifyReceiveComplete fires; ResetRecords first clears anything an earlier request left
        ' in that cache.
        EntryPoint.GLSCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        EntryPoint.GLSCB.ResetRecords()
        EntryPoint.GLSCB.SuppressStatus = True
        ' Handlers are attached before SendCommand so a reply that arrives quickly still finds
        ' them; they are detached after the wait, or by HandleTimeout if the server times out.
        AddHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetProgOptionRecord
        AddHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        mySocket = EntryPoint.GLSocketProxy
        mySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("GLD", "GLD", "GENERAL")
        ' The request string is the last argument; ProcessGetProgOptionRecord accepts only replies
        ' carrying the same command and option codes "09" and "04".
        Dim holdCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(mySocket.TaskInfo, "09", "04", "00", "N", holdInfoString)
        With mySocket
            .CommandInfo = holdCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With

        'wait
        While EntryPoint.IsProcessing
            ' Only the handler or HandleTimeout ends this loop, by setting IsProcessing to False.
            System.Windows.Forms.Application.DoEvents()
        End While

        'unattach event handlers
        Try
            ' RemoveHandler on a delegate that is no longer attached, as after HandleTimeout, has
            ' no effect; each removal sits in its own Try so one exception does not skip the
            ' other.
            RemoveHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetProgOptionRecord
        Catch ex As Exception
        End Try

        Try
            RemoveHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        ' After a timeout these still hold the values reset at the start of the call, Nothing and
        ' an empty string, and the call returns False.
        holdData.Records = holdProgOptionRecs               'put array into structure for host
        holdData.DBError = holdDBError                      'put database error into structure for the host
        Return hadDBError
    End Function
    ''' <summary>
    ''' Handles NotifyReceiveComplete for the program option request. It skips other commands, turns
    ''' an empty cache into either no records or a database error, and otherwise splits the cached
    ''' data into records of MH.strRec_Size characters and decodes each one when the status is "03".
    ''' Any other status records strInfo as the error. It ends by clearing IsProcessing so
    ''' GetProgamOptionRecord leaves its wait loop.
    ''' </summary>
    Private Shared Sub ProcessGetProgOptionRecord(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        ' GLSCB is shared by every request here, so replies for any other command and option pair
        ' are left to their own handlers and do not end this wait.
        If Not (MH.strCmd = "09" And MH.strOption = "04") Then
            Exit Sub
        End If
        Dim strRecords() As String = EntryPoint.GLSCB.Records         ' this array contains the unaltered and complete listing (unsplit) of the records returned
        Dim strFinalRecords() As String                                                                     ' this array will contain the final listing (split) of the records returned

        ' An empty cache means no records were returned. Records stays Nothing, any status but
        ' "03" is a DB error with strInfo as the message, and the wait is released.
        If strRecords(LBound(strRecords)) Is Nothing Then
            'no records
            If MH.strStatus <> "03" Then
                hadDBError = True
                holdDBError = strInfo
            End If
            EntryPoint.IsProcessing = False
            Exit Sub
        End If

        ' SplitRecords cuts the cached blocks into pieces of the record size that came with the
        ' reply.
        strFinalRecords = SplitRecords(strRecords, CInt(MH.strRec_Size))
        Try

            Select Case MH.strStatus
                Case "03"
                    ' Each piece is cut to the size PROGRAM_OPTION reports for the server's data
                    ' type before decoding, so characters beyond that size are ignored; Mid
                    ' returns the whole piece when it is shorter.
                    Dim recordSize As Integer = TELTANORSystem.Databases.GLDSYS.PROGRAM_OPTION.GetSize(EntryPoint.GLSocketProxy.ServerDataType)
                    ' Sized to the number of pieces; since numOfRecsReturned starts at -1, the
                    ' first record lands at index 0 and the counter ends at the last index.
                    ReDim holdProgOptionRecs(UBound(strFinalRecords))
                    For i As Integer = 0 To UBound(strFinalRecords)        'the entire group of records has been collected
                        numOfRecsReturned += 1
                        Dim loadrecord As New TELTANORSystem.Databases.GLDSYS.PROGRAM_OPTION
                        loadrecord = loadrecord.FromString(Mid(strFinalRecords(i), 1, recordSize), EntryPoint.GLSocketProxy.ServerDataType)
                        holdProgOptionRecs(numOfRecsReturned) = loadrecord
                    Next
                ' Statuses "04", "05" and any other value all record strInfo as the database error
                ' and keep no records, so holdProgOptionRecs stays Nothing.
                Case "04"
                    'db error
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
                Case "05"
                    'db error
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
                Case Else
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
            End Select
        Catch ex As Exception
        End Try
        ' Placed after the Try so the wait is released even when decoding throws.
        EntryPoint.IsProcessing = False
    End Sub
    ''' <summary>
    ''' Same request pattern as GetProgamOptionRecord, using the pipe-delimited GLHeaderRecordData
    ''' criteria as the request. It returns True on a database error and fills Records and
    ''' WarrantNumbers as parallel arrays, both Nothing when nothing came back or the request timed
    ''' out. holdData is passed ByRef, but only its properties are set.
    ''' </summary>
    Friend Shared Function GetGLHeaderRecords(ByRef holdData As GLHeaderRecordData) As Boolean         'gets records from GL Header File
        holdGLHeaderRecs = Nothing                                                'desider may be reused, so make sure that any previous array of records is empty
        holdGLWarrs = Nothing
        holdDBError = ""                                                             'make sure that any previous DB error is cleared
        hadDBError = False                                                          'reset the db error flag
        numOfRecsReturned = -1
        Dim holdInfoString As String
        holdInfoString = holdData.ToString
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While
        EntryPoint.IsProcessing = True
        EntryPoint.GLSCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS
        EntryPoint.GLSCB.ResetRecords()
        EntryPoint.GLSCB.SuppressStatus = True
        AddHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetGLHeaderRecords
        AddHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        mySocket = EntryPoint.GLSocketProxy
        mySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("GLD", "GLD", "GENERAL")
        ' ProcessGetGLHeaderRecords accepts only replies carrying command "27" and option "06".
        Dim holdCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(mySocket.TaskInfo, "27", "06", "00", "N", holdInfoString)
        With mySocket
            .CommandInfo = holdCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With

        'wait
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

        'unattach event handlers
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetGLHeaderRecords
        Catch ex As Exception
        End Try

        Try
            RemoveHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        ' Records and WarrantNumbers share indexes, so entry i of each describes the same reply
        ' record.
        holdData.Records = holdGLHeaderRecs                 'put array into structure for host
        holdData.WarrantNumbers = holdGLWarrs
        holdData.DBError = holdDBError                      'put database error into structure for the host
        Return hadDBError
    End Function
    ''' <summary>
    ''' Mirrors ProcessGetProgOptionRecord for the header request, and also keeps each record's
    ''' warrant number, cut from its last eight characters.
    ''' </summary>
    Private Shared Sub ProcessGetGLHeaderRecords(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        If Not (MH.strCmd = "27" And MH.strOption = "06") Then
            Exit Sub
        End If
        Dim strRecords() As String = EntryPoint.GLSCB.Records         ' this array contains the unaltered and complete listing (unsplit) of the records returned
        Dim strFinalRecords() As String                                                                     ' this array will contain the final listing (split) of the records returned

        ' With an empty cache both result arrays stay Nothing; a status other than "03" also
        ' records strInfo as the error.
        If strRecords(LBound(strRecords)) Is Nothing Then
            'no records
            If MH.strStatus <> "03" Then
                hadDBError = True
                holdDBError = strInfo
            End If
            EntryPoint.IsProcessing = False
            Exit Sub
        End If

        strFinalRecords = SplitRecords(strRecords, CInt(MH.strRec_Size))
        Try

            Select Case MH.strStatus
                Case "03"
                    ' The decoded header uses the size D_GL_HEADER reports for the server's data
                    ' type, while the warrant is read relative to the reply's own record size, so
                    ' the two can cover different parts of the piece.
                    Dim recordSize As Integer = TELTANORSystem.Databases.GLDSYS.D_GL_HEADER.GetSize(EntryPoint.GLSocketProxy.ServerDataType)
                    ReDim holdGLHeaderRecs(UBound(strFinalRecords))
                    ' Sized like holdGLHeaderRecs so both arrays stay index for index.
                    ReDim holdGLWarrs(UBound(strFinalRecords))
                    For i As Integer = 0 To UBound(strFinalRecords)        'the entire group of records has been collected
                        numOfRecsReturned += 1
                        Dim loadrecord As New TELTANORSystem.Databases.GLDSYS.D_GL_HEADER
                        loadrecord = loadrecord.FromString(Mid(strFinalRecords(i), 1, recordSize), EntryPoint.GLSocketProxy.ServerDataType)
                        holdGLHeaderRecs(numOfRecsReturned) = loadrecord
                        ' Takes 8 characters ending at the last position of the record: with a
                        ' record size of 300 this reads characters 293 through 300.
                        holdGLWarrs(numOfRecsReturned) = Mid(strFinalRecords(i), CInt(MH.strRec_Size) - 7, 8)
                    Next
                Case "04"
                    'db error
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
                Case "05"
                    'db error
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
                Case Else
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
            End Select
        Catch ex As Exception
        End Try
        ' Runs after the Try, so a decoding exception still releases the wait.
        EntryPoint.IsProcessing = False
    End Sub
    ''' <summary>
    ''' Asks the server whether each of up to three transfer references has notes and copies the
    ''' answers into holdData's HasNotes properties. Unlike the record lookups it uses NO_CACHING
    ''' and NotifyProcessCommand, so ProcessCheckForNotes sees each message as it arrives; the wait
    ''' ends on a status other than "01" or "02", or on timeout. Returns True when a database error
    ''' was recorded; the error text stays in holdDBError and is not copied to holdData.
    ''' </summary>
    Friend Shared Function CheckForNotes(ByRef holdData As CheckForNotesData) As Boolean    'check to see if Transfer Descriptions have any notes to be seen
        holdNotes1 = False     'holds whether there are notes are Transfer Description #1
        holdNotes2 = False     'holds whether there are notes are Transfer Description #2
        holdNotes3 = False     'holds whether there are notes are Transfer Description #3
        holdDBError = ""                                                             'make sure that any previous DB error is cleared
        hadDBError = False                                                          'reset the db error flag
        numOfRecsReturned = -1
        Dim holdInfoString As String
        holdInfoString = holdData.ToString
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While
        EntryPoint.IsProcessing = True 'set it to true
        EntryPoint.GLSCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        EntryPoint.GLSCB.ResetRecords()
        ' Status display is left on here, while the cached record lookups set SuppressStatus to
        ' True.
        EntryPoint.GLSCB.SuppressStatus = False
        AddHandler EntryPoint.GLSCB.NotifyProcessCommand, AddressOf ProcessCheckForNotes
        AddHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        mySocket = EntryPoint.GLSocketProxy
        mySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("GLD", "GLPXCM", "GENERAL")
        ' ProcessCheckForNotes accepts only replies carrying command "06" and option "01".
        Dim holdCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(mySocket.TaskInfo, "06", "01", "00", "N", holdInfoString)
        With mySocket
            .CommandInfo = holdCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With
        'wait
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

        'unattach event handlers
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyProcessCommand, AddressOf ProcessCheckForNotes
        Catch ex As Exception
        End Try

        Try
            RemoveHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        ' Each flag is False unless a "02" reply carried Y in that reference's position; after a
        ' timeout all three stay False.
        holdData.Type1HasNotes = holdNotes1
        holdData.Type2HasNotes = holdNotes2
        holdData.Type3HasNotes = holdNotes3
        Return hadDBError
    End Function
    ''' <summary>
    ''' Handles each message for the notes request. Status "01" and "02" keep the wait going; a "02"
    ''' message carries one character per reference in positions 1 to 3 of strInfo, so "YNY" marks
    ''' references 1 and 3 as having notes. Status "03" ends the wait normally, and any other status
    ''' ends it with strInfo recorded as the error.
    ''' </summary>
    Private Shared Sub ProcessCheckForNotes(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        If Not (MH.strCmd = "06" And MH.strOption = "01") Then
            Exit Sub
        End If
        Try
            Select Case MH.strStatus
                Case "01"  ' Voucher record exists.
                    EntryPoint.IsProcessing = True
                Case "02"  ' Successful lookup
                    ' Flags are only ever raised here, so across several "02" messages a reference
                    ' counts as having notes if any of them says Y.
                    If Mid(strInfo, 1, 1) = "Y" Then
                        holdNotes1 = True
                    End If
                    If Mid(strInfo, 2, 1) = "Y" Then
                        holdNotes2 = True
                    End If
                    If Mid(strInfo, 3, 1) = "Y" Then
                        holdNotes3 = True
                    End If
                Case "03"
                    'end of records
                    'set IsProcessing to false and exit
                    EntryPoint.IsProcessing = False
                Case "04"
                    'db error
                    EntryPoint.IsProcessing = False
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
                Case "05"
                    'db error
                    EntryPoint.IsProcessing = False
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
                Case Else
                    EntryPoint.IsProcessing = False
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
            End Select
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Get Resolved Account Class Name from Pseudo Code"
    ''' <summary>
    ''' Shared slot that ProcessGetResolvedAcctClassFromPseudoCode writes and
    ''' GetResolvedAcctClassFromPseudoCode returns.
    ''' </summary>
    Private Shared _getResolvedAcctClassFromPseudoCodeResult As String
    ''' <summary>
    ''' Looks up the account class name for a pseudo code and returns it trimmed, or Nothing when
    ''' the server sends another status, the reply is shorter than 28 characters, or the request
    ''' times out; no error text is kept. The request is the district fixed at 2 characters with
    ''' zero fill, the last two digits of the four-character year from getFullYear (Substring(2, 2)
    ''' of CCYY gives YY), and the pseudo code fixed at 12 characters with space fill.
    ''' </summary>
    Public Shared Function GetResolvedAcctClassFromPseudoCode(ByVal dist As String, ByVal Fullfy As String, ByVal pseudoCode As String) As String
        Dim infoString As String
        'Assemble your request
        infoString = TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(dist, 2, "0"c, False) & getFullYear(Fullfy).Substring(2, 2) & TELTANORSystem.TELTANORNetBase.CoreRoutines.GetFixedLengthString(pseudoCode, 12, " "c, True)

        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

        EntryPoint.IsProcessing = True

        EntryPoint.GLSCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS

        EntryPoint.GLSCB.ResetRecords()
        ' Status display stays on for this lookup, unlike the other cached lookups.
        EntryPoint.GLSCB.SuppressStatus = False

        'Attach to your response handler
        AddHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetResolvedAcctClassFromPseudoCode
        AddHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout

        ' Cleared before sending so the returned value reflects only this request's reply.
        _getResolvedAcctClassFromPseudoCodeResult = Nothing

        Dim taskInfo As TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("GLD", "GLD", "GENERAL")
        ' Sends through EntryPoint.GLSocketProxy directly with a local task, leaving mySocket and
        ' the proxy's TaskInfo and CommandInfo untouched.
        With EntryPoint.GLSocketProxy
            .SendCommand(taskInfo, New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(taskInfo, "18", "03", "00", "N", infoString))
        End With

        'waiting
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

        'remove handlers when done
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetResolvedAcctClassFromPseudoCode

        Catch ex As Exception
        End Try
        Try

            RemoveHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        'return result

        Return _getResolvedAcctClassFromPseudoCodeResult
    End Function
    ' Handles the server response.
    Private Shared Sub ProcessGetResolvedAcctClassFromPseudoCode(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        ' make sure this is the actual response you are waiting for
        If Not (MH.strCmd = "18" And MH.strOption = "03") Then
            ' Replies for other commands are left to their own handlers and do not end this wait.
            Exit Sub
        End If

        ' free the wait condition based on the response
        If MH.strStatus = "00" Then
            ' Only status "00" with at least 28 characters yields a result; the name starts at
            ' index 27 for the QDBI data type and at index 24 otherwise, so the leading part of
            ' the reply is three characters longer in the QDBI layout.
            If Not String.IsNullOrEmpty(strInfo) AndAlso strInfo.Length >= 28 Then
                If EntryPoint.GLSocketProxy.ServerDataType = "QDBI" Then
                    _getResolvedAcctClassFromPseudoCodeResult = Trim(strInfo.Substring(27))
                Else
                    _getResolvedAcctClassFromPseudoCodeResult = Trim(strInfo.Substring(24))
                End If
            End If
        Else
            'no lookup  
        End If
        ' Any reply to this command, even one with no usable result, releases the wait.
        EntryPoint.IsProcessing = False

    End Sub
#End Region
#Region "Get CSSF Option Record"
    ''' <summary>
    ''' Wraps one CSSF_OPTION value decoded from a reply string using the proxy's current server
    ''' data type.
    ''' </summary>
    Public Class CSSFOptionRecord
        Private _value As TELTANORSystem.Databases.GLDSYS.CSSF_OPTION

        Public Sub New()
            ' Starts from a record built from a Nothing string; the string constructor then
            ' replaces it through FromString.
            _value = New TELTANORSystem.Databases.GLDSYS.CSSF_OPTION(CType(Nothing, String))
        End Sub
        Public Sub New(ByVal theString As String)
            Me.New()
            FromString(theString)
        End Sub
        Public Shared ReadOnly Property SIZE() As Integer
            Get
                ' Evaluated on each read, so it follows EntryPoint.GLSocketProxy.ServerDataType at
                ' that moment.
                Return TELTANORSystem.Databases.GLDSYS.CSSF_OPTION.GetSize(EntryPoint.GLSocketProxy.ServerDataType)
            End Get
        End Property
        Public Sub FromString(ByVal theString As String)
            ' Decodes with the same ServerDataType setting that SIZE uses, so the size used to
            ' split the reply and the decoding agree.
            _value = _value.FromString(theString, EntryPoint.GLSocketProxy.ServerDataType)
        End Sub
        Public ReadOnly Property Value() As TELTANORSystem.Databases.GLDSYS.CSSF_OPTION
            Get
                Return _value
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Holds the record from the first GetCSSFOptionRecord call for the rest of the process;
    ''' Nothing if that call got no record.
    ''' </summary>
    Private Shared _getCSSFOptionRecordResult As CSSFOptionRecord
    ''' <summary>
    ''' Fetches the CSSF option record once and reuses it: HasRetrieved is a Static local set before
    ''' the request, so each later call returns _getCSSFOptionRecordResult without contacting the
    ''' server, even when the first attempt ended with no record or a timeout. The request goes out
    ''' through SearchSocket, while the reply is read from EntryPoint.GLSCB.
    ''' </summary>
    Public Shared Function GetCSSFOptionRecord(ByRef SearchSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy) As CSSFOptionRecord
        Static HasRetrieved As Boolean = False

        If HasRetrieved Then
            Return _getCSSFOptionRecordResult
        End If

        ' Set before sending, so a nested call made while this one waits in DoEvents returns the
        ' current result, still Nothing at that point.
        HasRetrieved = True

        Dim infoString As String
        'Assemble your request
        infoString = ""

        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

        EntryPoint.IsProcessing = True

        EntryPoint.GLSCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS

        EntryPoint.GLSCB.ResetRecords()
        EntryPoint.GLSCB.SuppressStatus = True

        'Attach to your response handler
        AddHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetCSSFOptionRecord
        AddHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout

        _getCSSFOptionRecordResult = Nothing

        ' The request carries an empty info string; only the command and option codes select the
        ' record.
        Dim taskInfo As TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("GLD", "AP", "GENERAL")

        SearchSocket.SendCommand(taskInfo, New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(taskInfo, "10", "03", "00", "N", infoString))

        'waiting
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

        'remove handlers when done
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetCSSFOptionRecord
            RemoveHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try

        'return result

        Return _getCSSFOptionRecordResult
    End Function
    ' Handles the server response.
    Private Shared Sub ProcessGetCSSFOptionRecord(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        ' make sure this is the actual response you are waiting for
        If Not (MH.strCmd = "10" And MH.strOption = "03") Then
            Exit Sub
        End If
        ' Status "03" decodes the first split record, "04" leaves the result Nothing, and any
        ' other status changes nothing here. The Finally block clears IsProcessing on every path,
        ' including the early Return and any exception, so each reply to this command ends the
        ' wait.
        Try
            ' free the wait condition based on the response
            Select Case MH.strStatus
                Case "03"
                    Dim strRecords() As String = EntryPoint.GLSCB.Records
                    If strRecords(LBound(strRecords)) Is Nothing Then  'no records
                        EntryPoint.IsProcessing = False
                        Return
                    End If
                    ' Pieces are cut at CSSFOptionRecord.SIZE rather than at the size sent with
                    ' the reply, and only the first piece is kept.
                    Dim strFinalRecords() As String = SplitRecords(strRecords, CSSFOptionRecord.SIZE)                                                                      ' this array will contain the final listing (split) of the records returned
                    _getCSSFOptionRecordResult = New CSSFOptionRecord(strFinalRecords(0))
                    EntryPoint.IsProcessing = False
                Case "04"  ' No lookup.
                    EntryPoint.IsProcessing = False
                Case Else
            End Select
        Catch ex As Exception
        Finally
            EntryPoint.IsProcessing = False
        End Try
    End Sub
#End Region
#Region "Find Multiple Warrants"
#Region "GlobalVars"
    ''' <summary>
    ''' Points at the caller's WarrantLookupData during CheckForWarrants, so ProcessCheckForWarrants
    ''' adds rows directly into the caller's DataSet.
    ''' </summary>
    Private Shared holdWarrantData As WarrantLookupData    'Structure to hold the info passed into the routine
#End Region
    ''' <summary>
    ''' Carries warrant search criteria and collects the matching warrants as rows of a DataSet
    ''' table built in the constructor.
    ''' </summary>
    Public Class WarrantLookupData  'Warrants(3=Dist 4=Year),SSN(9),BegDate(10),EndDate(10)
        Private holdDist As String = ""
        Private holdYear As String = ""
        Private holdSSN As String = ""
        Private holdFromDate As String = ""
        Private holdToDate As String = ""
        ''' <summary>
        ''' The constructor's SetupDataSetForWarrantRecords replaces this instance with a new
        ''' DataSet.
        ''' </summary>
        Private _Warrant_DataSet As New DataSet     'Local variable definition (create the instance of the local collection (Pointer))

        Public Sub New()        'Sets up the Warrant Dataset
            SetupDataSetForWarrantRecords()
        End Sub
        ''' <summary>
        ''' Assigning a DataSet here replaces the one rows are added to; AddWarrantToDataset expects
        ''' it to hold a table named Table1 with the seven g columns.
        ''' </summary>
        Public Property Warrant_DataSet() As DataSet
            Get
                Return _Warrant_DataSet
            End Get
            Set(ByVal Value As DataSet)
                _Warrant_DataSet = Value
            End Set
        End Property
        Public Property District() As String
            Get
                Return holdDist
            End Get
            Set(ByVal Value As String)
                holdDist = Value
            End Set
        End Property
        Public Property Year() As String
            Get
                Return holdYear
            End Get
            Set(ByVal Value As String)
                holdYear = Value
            End Set
        End Property
        Public Property SSN() As String
            Get
                Return holdSSN
            End Get
            Set(ByVal Value As String)
                holdSSN = Value
            End Set
        End Property
        Public Property FromDate() As String
            Get
                Return holdFromDate
            End Get
            Set(ByVal Value As String)
                holdFromDate = Value
            End Set
        End Property
        Public Property ToDate() As String
            Get
                Return holdToDate
            End Get
            Set(ByVal Value As String)
                holdToDate = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds one table of seven string columns. The table is created without a name, and
        ''' adding it to the DataSet gives it the default name Table1, which AddWarrantToDataset
        ''' looks up. On an exception the DataSet is set to Nothing, after which
        ''' AddWarrantToDataset's lookups throw inside its Try and no rows are kept.
        ''' </summary>
        Private Sub SetupDataSetForWarrantRecords()     'Sets up the Dataset for the Warrant Look Up records 
            Dim tempDT As New DataTable
            Dim dtC As DataColumn
            Try
                _Warrant_DataSet = New DataSet

                dtC = New DataColumn
                dtC.ColumnName = "gWarrant"
                dtC.DataType = System.Type.GetType("System.String")
                tempDT.Columns.Add(dtC)

                dtC = New DataColumn
                dtC.ColumnName = "gDatePaid"
                dtC.DataType = System.Type.GetType("System.String")
                tempDT.Columns.Add(dtC)

                dtC = New DataColumn
                dtC.ColumnName = "gPeriodEnd"
                dtC.DataType = System.Type.GetType("System.String")
                tempDT.Columns.Add(dtC)

                dtC = New DataColumn
                dtC.ColumnName = "gStatus"
                dtC.DataType = System.Type.GetType("System.String")
                tempDT.Columns.Add(dtC)

                dtC = New DataColumn
                dtC.ColumnName = "gAmount"
                dtC.DataType = System.Type.GetType("System.String")
                tempDT.Columns.Add(dtC)

                dtC = New DataColumn
                dtC.ColumnName = "gComment"
                dtC.DataType = System.Type.GetType("System.String")
                tempDT.Columns.Add(dtC)

                dtC = New DataColumn
                dtC.ColumnName = "gDatePaidSort"
                dtC.DataType = System.Type.GetType("System.String")
                tempDT.Columns.Add(dtC)

                tempDT.AcceptChanges()
                _Warrant_DataSet.Tables.Add(tempDT)
            Catch ex As Exception
                _Warrant_DataSet = Nothing
            End Try
        End Sub
        ''' <summary>
        ''' Parses one fixed-width warrant record: warrant 1-8, paid date 9-18, period end 19-28,
        ''' status 29, amount 30-43 and comment 44-73, each trimmed. Mid returns whatever exists, so
        ''' a short record gives shorter or empty fields rather than an error; any exception drops
        ''' the row silently.
        ''' </summary>
        Public Sub AddWarrantToDataset(ByVal pData As String)
            Try
                Dim tempDR As DataRow
                tempDR = _Warrant_DataSet.Tables("Table1").NewRow  'Create an instance of DataRow from the Dataset

                tempDR("gWarrant") = Mid(pData, 1, 8).Trim
                tempDR("gDatePaid") = Mid(pData, 9, 10).Trim
                tempDR("gPeriodEnd") = Mid(pData, 19, 10).Trim
                tempDR("gStatus") = Mid(pData, 29, 1).Trim
                tempDR("gAmount") = Mid(pData, 30, 14).Trim
                tempDR("gComment") = Mid(pData, 44, 30).Trim
                ' Builds a sortable key from the paid date by taking characters 15-18, then 9-10,
                ' then 12-13; for a paid date laid out as MM/DD/CCYY this gives CCYYMMDD, which
                ' sorts correctly as text.
                tempDR("gDatePaidSort") = Mid(pData, 15, 4).Trim & Mid(pData, 9, 2).Trim & Mid(pData, 12, 2).Trim

                _Warrant_DataSet.Tables("Table1").Rows.Add(tempDR)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Fills a 66-character space buffer: district zero-padded to 3, year to 4, SSN to 9, then
        ''' the two 10-character dates, so district "5" starts the request with "005". The Mid
        ''' statement cuts each value to its field width, and a blank date leaves its positions as
        ''' spaces.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim holdData As String = ""
            Try
                holdData = holdData.PadRight(66, " "c)
                Mid(holdData, 1, 3) = holdDist.PadLeft(3, "0"c)
                Mid(holdData, 4, 4) = holdYear.PadRight(4, " "c)
                Mid(holdData, 8, 9) = holdSSN.PadRight(9, " "c)
                If holdFromDate.Trim <> "" Then
                    Mid(holdData, 17, 10) = holdFromDate.PadRight(10, " "c)
                End If
                If holdToDate.Trim <> "" Then
                    Mid(holdData, 27, 10) = holdToDate.PadRight(10, " "c)
                End If
            Catch ex As Exception
            End Try
            Return holdData
        End Function
    End Class
    ''' <summary>
    ''' Sends the warrant search and streams each matching record into holdData's DataSet through
    ''' ProcessCheckForWarrants. Rows already in the table stay, so a second call with the same
    ''' object appends to them. Returns True on a database error; the error text stays in
    ''' holdDBError and is not copied to holdData.
    ''' </summary>
    Friend Shared Function CheckForWarrants(ByRef holdData As WarrantLookupData) As Boolean 'Goes out to the server and returns the Collection of Warrants that the DESider passed in with a new add.
        holdWarrantData = holdData
        holdDBError = ""                                                             'make sure that any previous DB error is cleared
        hadDBError = False                                                          'reset the db error flag
        numOfRecsReturned = -1
        Dim holdInfoString As String
        holdInfoString = holdData.ToString
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While
        EntryPoint.IsProcessing = True 'set it to true
        EntryPoint.GLSCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        EntryPoint.GLSCB.ResetRecords()
        EntryPoint.GLSCB.SuppressStatus = False
        ' NotifyProcessCommand delivers each message as it arrives, which lets rows be added batch
        ' by batch before the end status.
        AddHandler EntryPoint.GLSCB.NotifyProcessCommand, AddressOf ProcessCheckForWarrants
        AddHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        mySocket = EntryPoint.GLSocketProxy
        ' DeleteTransfer uses the same task names; the command and option codes keep their replies
        ' apart.
        mySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("GLD", "PAYXFR", "GENERAL")
        Dim holdCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(mySocket.TaskInfo, "10", "02", "00", "N", holdInfoString)
        With mySocket
            .CommandInfo = holdCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With
        'wait
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

        'unattach event handlers
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyProcessCommand, AddressOf ProcessCheckForWarrants
        Catch ex As Exception
        End Try

        Try
            RemoveHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        Return hadDBError
    End Function
    ''' <summary>
    ''' Status "02" messages carry MH.strNum_Recs records of MH.strRec_Size characters packed back
    ''' to back in strInfo; with size 73 and three records they start at positions 1, 74 and 147.
    ''' "01" and "02" keep the wait going, "03" ends it normally, and any other status ends it with
    ''' strInfo as the error.
    ''' </summary>
    Private Shared Sub ProcessCheckForWarrants(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        If Not (MH.strCmd = "10" And MH.strOption = "02") Then
            Exit Sub
        End If
        ' Both counts are converted before the status is checked, so they must be numeric text
        ' even on replies other than "02".
        Dim holdSizeOf As Integer = CInt(MH.strRec_Size)
        Dim holdNumRecs As Integer = CInt(MH.strNum_Recs)
        Select Case MH.strStatus
            Case "01"  ' Voucher record exists.
                EntryPoint.IsProcessing = True
            Case "02"  ' Successful lookup
                EntryPoint.IsProcessing = True
                Dim locCount As Integer = 1
                Dim NumOfRecs As Integer = holdNumRecs
                For i As Integer = 1 To NumOfRecs
                    holdWarrantData.AddWarrantToDataset(Mid(strInfo, locCount, holdSizeOf))
                    hadDBError = False
                    locCount = locCount + holdSizeOf
                Next
            Case "03"
                'end of records
                'set IsProcessing to false and exit
                EntryPoint.IsProcessing = False
            Case "04"
                'db error
                hadDBError = True                                                                        'DB error occurred
                holdDBError = strInfo
                EntryPoint.IsProcessing = False
            Case Else
                hadDBError = True                                                                        'DB error occurred
                holdDBError = strInfo
                EntryPoint.IsProcessing = False
        End Select
    End Sub
#End Region
#Region "Delete Transfer"
    ''' <summary>
    ''' Sends the delete-transfer request built by DeleteTransferData.ToString, where UpdateMode
    ''' decides whether Y is placed in the request. Unlike the other calls here it returns True on
    ''' success and False when a database error was recorded, and it copies the error text into
    ''' holdData.DBError.
    ''' </summary>
    Friend Shared Function DeleteTransfer(ByRef holdData As DeleteTransferData) As Boolean
        holdDBError = ""                                                             'make sure that any previous DB error is cleared
        hadDBError = False                                                          'reset the db error flag
        Dim holdInfoString As String
        holdInfoString = holdData.ToString
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While
        EntryPoint.IsProcessing = True 'set it to true
        EntryPoint.GLSCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        EntryPoint.GLSCB.ResetRecords()
        EntryPoint.GLSCB.SuppressStatus = False
        AddHandler EntryPoint.GLSCB.NotifyProcessCommand, AddressOf ProcessDeleteTransfer
        AddHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        mySocket = EntryPoint.GLSocketProxy
        mySocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("GLD", "PAYXFR", "GENERAL")
        ' ProcessDeleteTransfer accepts only replies carrying command "04" and option "02".
        Dim holdCommandInfo As New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(mySocket.TaskInfo, "04", "02", "00", "N", holdInfoString)
        With mySocket
            .CommandInfo = holdCommandInfo
            .SendCommand(.TaskInfo, .CommandInfo)
        End With
        'wait
        While EntryPoint.IsProcessing
            System.Windows.Forms.Application.DoEvents()
        End While

        'unattach event handlers
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyProcessCommand, AddressOf ProcessDeleteTransfer
        Catch ex As Exception
        End Try

        Try
            RemoveHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        ' After a timeout this copies an empty string and the call returns True, because no error
        ' was recorded.
        holdData.DBError = holdDBError
        Return Not hadDBError
    End Function
    ''' <summary>
    ''' Status "01" and "02" keep the wait going; "03" ends it as success; "04", "05" and any other
    ''' status end it with strInfo recorded as the error.
    ''' </summary>
    Private Shared Sub ProcessDeleteTransfer(ByVal sender As Object, ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)
        If Not (MH.strCmd = "04" And MH.strOption = "02") Then
            Exit Sub
        End If
        Try
            Select Case MH.strStatus
                Case "01"  ' Voucher record exists.
                    EntryPoint.IsProcessing = True
                Case "02"  ' change record
                    EntryPoint.IsProcessing = True
                Case "03"
                    'end of records
                    'set IsProcessing to false and exit
                    EntryPoint.IsProcessing = False
                    hadDBError = False
                Case "04"
                    'db error
                    EntryPoint.IsProcessing = False
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
                Case "05"
                    'db error
                    EntryPoint.IsProcessing = False
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo

                Case Else
                    EntryPoint.IsProcessing = False
                    hadDBError = True                                                                        'DB error occurred
                    holdDBError = strInfo
            End Select
        Catch ex As Exception
        End Try
    End Sub
#Region "Classes & Enumerators"
    ''' <summary>
    ''' Request and error holder for DeleteTransfer; UpdateMode starts as Validating.
    ''' </summary>
    Public Class DeleteTransferData
        Private holdDist As String = ""
        Private holdYear As String = ""
        Private holdType As String = ""
        Private holdRefNo As String = ""
        Private holdUpdateType As UpdateType = GlobalServerCalls.DeleteTransferData.UpdateType.Validating
        ''' <summary>
        ''' Not initialized, so DBError is Nothing until DeleteTransfer sets it.
        ''' </summary>
        Private holdDBError As String
        Public Enum UpdateType As Integer
            Validating
            Updating
        End Enum
        Public Property District() As String
            Get
                Return holdDist
            End Get
            Set(ByVal Value As String)
                holdDist = Value
            End Set
        End Property
        Public Property Year() As String
            Get
                Return holdYear
            End Get
            Set(ByVal Value As String)
                holdYear = Value
            End Set
        End Property
        Public Property Type() As String
            Get
                Return holdType
            End Get
            Set(ByVal Value As String)
                holdType = Value
            End Set
        End Property
        Public Property RefNo() As String
            Get
                Return holdRefNo
            End Get
            Set(ByVal Value As String)
                holdRefNo = Value
            End Set
        End Property
        Public Property UpdateMode() As UpdateType
            Get
                Return holdUpdateType
            End Get
            Set(ByVal Value As UpdateType)
                holdUpdateType = Value
            End Set
        End Property
        Public Property DBError() As String
            Get
                Return holdDBError
            End Get
            Set(ByVal Value As String)
                holdDBError = Value
            End Set
        End Property
        ''' <summary>
        ''' Fills a 36-character space buffer: district zero-padded to 3 at 1-3, the four-character
        ''' year from getFullYear at 4-7, type at 8-9, reference zero-padded to 6 at 10-15, and Y at
        ''' 16 in Updating mode; Validating leaves a space there. District "5", type "AB" and
        ''' reference "42" in Updating mode give "005", then the year, then "AB000042Y", then
        ''' spaces.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim holdData As String = ""
            Try
                holdData = holdData.PadRight(36, " "c)
                Mid(holdData, 1, 3) = holdDist.PadLeft(3, "0"c)
                Mid(holdData, 4, 4) = getFullYear(holdYear)
                Mid(holdData, 8, 2) = holdType.PadRight(2, " "c)
                Mid(holdData, 10, 6) = holdRefNo.PadLeft(6, "0"c)
                If holdUpdateType = UpdateType.Updating Then
                    Mid(holdData, 16, 1) = "Y"
                End If
            Catch ex As Exception
            End Try
            Return holdData
        End Function
    End Class
#End Region
#End Region
    ''' <summary>
    ''' Timeout handler shared by every request here. It detaches all seven response handlers and
    ''' itself without knowing which request is waiting, since removing a handler that is not
    ''' attached does nothing, then clears IsProcessing so the waiting call leaves its loop with
    ''' whatever results were set before the timeout, and closes the progress display. Each step has
    ''' its own Try so one failure does not stop the rest.
    ''' </summary>
    Private Shared Sub HandleTimeout(ByVal sender As Object)
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetGLHeaderRecords
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetProgOptionRecord
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetResolvedAcctClassFromPseudoCode
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyReceiveComplete, AddressOf ProcessGetCSSFOptionRecord
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyProcessCommand, AddressOf ProcessCheckForNotes
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyProcessCommand, AddressOf ProcessDeleteTransfer
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyProcessCommand, AddressOf ProcessCheckForWarrants
        Catch ex As Exception
        End Try
        Try
            RemoveHandler EntryPoint.GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception
        End Try
        ' Cleared after the handlers are gone, so a late reply cannot change the shared results
        ' once the waiting call resumes.
        EntryPoint.IsProcessing = False
        Try
            TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CloseProgress()
        Catch ex As Exception
        End Try
    End Sub
End Class
