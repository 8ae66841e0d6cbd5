' Sends a report request over the shared EntryPoint socket, waits for the replies while pumping
' Windows messages, and returns a ReportRequestResponse holding the outcome, the job number and
' the collected job-script text. RequestReport waits until EntryPoint.IsProcessing is clear, sets
' it, attaches ProcessRequestReport and HandleTimeout to EntryPoint.RFSCB, and sends the request.
' ProcessRequestReport records errors or the job number in the shared result and splits each
' packet's payload into fixed-width lines in holdJobScript. The wait ends when either handler
' clears IsProcessing. LaunchReport and GetReportForm separately create one VirtualReportForm per
' report request and track it until the form closes.
Imports System.Windows.Forms
Imports TELTANORSystem
Imports TELTANORSystem.TELTANORNetBase


''' <summary>
''' Every member is Shared, so all callers share one pending request and one job script buffer.
''' Each request returns its own result object.
''' </summary>
Public Class ReportLauncher

    ''' <summary>
    ''' Starts with two empty slots at each request and grows as reply packets arrive. Slots that
    ''' are never filled stay Nothing.
    ''' </summary>
    Public Shared holdJobScript(1) As String
    ''' <summary>
    ''' Maps each open request to its form. LaunchReport adds an entry, and the form's FormClosed
    ''' handler removes it.
    ''' </summary>
    Private Shared holdLaunchedReportsDictionary As New Dictionary(Of ReportRequest, VirtualReportForm)
    Private Shared holdCurrCmd As String = "02"
    Private Shared holdCurrOpt As String = "01"
    Private Shared holdCurrStatus As String = "00"

    ''' <summary>
    ''' Points at the result of the request in flight, which ProcessRequestReport writes into.
    ''' RequestReport keeps its own reference, so it returns that object even if a later request
    ''' replaces this field.
    ''' </summary>
    Private Shared holdRequestReportResult As ReportLauncher.ReportRequestResponse
    ''' <summary>
    ''' Counts the holdJobScript slots already used in this request. The next packet's lines are
    ''' written starting at this index.
    ''' </summary>
    Private Shared intJobScriptEntries As Int32
    Public Shared Function RequestReport(ByRef SearchSocket As TELTANORSocketProxy,
                                         ByVal Spec As IReportRequestParms) As ReportLauncher.ReportRequestResponse

        'launch report for passed report request
        Dim ts As String
        ts = Spec.ToString()
        ' Because the buffer, result and handlers are all Shared, only one request may run at a
        ' time. This loop waits for the current one, and DoEvents keeps the message loop running
        ' meanwhile.
        While EntryPoint.IsProcessing
            Application.DoEvents()
        End While
        ' The flag is claimed before the shared buffers are reset, so a request that starts during
        ' a DoEvents call waits instead of clearing this one's data.
        EntryPoint.IsProcessing = True
        holdRequestReportResult = New ReportRequestResponse()
        Dim thisRequestResult As ReportRequestResponse = holdRequestReportResult
        ' Each request starts with two Nothing slots and an index of zero, so no lines from an
        ' earlier request survive.
        ReDim holdJobScript(1)
        intJobScriptEntries = 0
        EntryPoint.RFSCB.Caching = MySocketCallBack.CACHING_MODE.NO_CACHING
        EntryPoint.RFSCB.ResetRecords()
        ' The handlers stay attached only for the duration of this request and are removed after
        ' the wait.
        AddHandler EntryPoint.RFSCB.NotifyProcessCommand, AddressOf ProcessRequestReport
        AddHandler EntryPoint.RFSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Dim taskInfo As New ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("QCC", "QJS", "GENERAL")
        ' Sends command "03", option "01", status "00" and flag "Y", with Spec's ToString text as
        ' the payload.
        EntryPoint.RFSocketProxy.SendCommand(taskInfo, New ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(taskInfo,
                                                                                                           "03",
                                                                                                           "01",
                                                                                                           "00",
                                                                                                           "Y",
                                                                                                           ts))

        ' Ends only when ProcessRequestReport sets IsProcessing to False, on an error status, a
        ' job reply or an exception, or HandleTimeout does on a time-out.
        While EntryPoint.IsProcessing
            Application.DoEvents()
        End While

        ' After a time-out, HandleTimeout has already removed both handlers. Removing a handler
        ' that is not attached has no effect.
        Try
            RemoveHandler EntryPoint.RFSCB.NotifyProcessCommand, AddressOf ProcessRequestReport
            RemoveHandler EntryPoint.RFSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception

        End Try
        Try
            ' Appends every slot in order. Unfilled Nothing slots append nothing, so the result is
            ' the lines joined in arrival order.
            If Not IsNothing(ReportLauncher.holdJobScript) Then
                thisRequestResult.JobScriptInfo = New System.Text.StringBuilder
                Dim i As Integer
                For i = 0 To UBound(ReportLauncher.holdJobScript)
                    thisRequestResult.JobScriptInfo.Append(ReportLauncher.holdJobScript(i))
                Next
            End If

        Catch ex As Exception

        End Try


        Return thisRequestResult
    End Function
    ''' <summary>
    ''' Runs for every reply packet while attached. It first checks the command and status, then
    ''' always cuts the payload into script lines, even for error and job-number packets.
    ''' </summary>
    Private Shared Sub ProcessRequestReport(ByVal sender As Object,
                                            ByRef MH As TELTANORSocketProxy.MessageHeaderNET,
                                            ByVal strInfo As String,
                                            ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        Dim messageSizeInfo As Integer = 72

        If EntryPoint.RFSocketProxy.ServerDataType = "QDBI" Then
            messageSizeInfo = 128
        End If

        Try
            Select Case MH.strCmd
                Case "01" 'REQUEST REPORT
                    Select Case MH.strOption
                        Case "01" 'request report
                            ' For command "01", option "01": statuses "00" and "01" leave the wait
                            ' running, while "02" and "03" fail the request with the server's text
                            ' as the error message.
                            Select Case MH.strStatus
                                Case "01"

                                Case "00"

                                Case "02", "03" 'Unrecoverable / recoverable server side error
                                    With holdRequestReportResult
                                        .IsOK = False
                                        .ErrMsg = strInfo
                                    End With
                                    EntryPoint.IsProcessing = False

                            End Select
                    End Select
                Case "03"  'HOLD PACKET FROM JOB SEQUENCER PROCESS
                    Select Case MH.strOption
                        Case "00" 'job generated in reply to this request
                            ' If the first four characters are blank, no job was created.
                            ' Otherwise the whole trimmed payload becomes the job number: for
                            ' example, "  123" has "  12" as its first four characters, which is
                            ' not blank, so JobNumber is "123".
                            If Mid(strInfo, 1, 4).Trim() = "" Then
                                With holdRequestReportResult
                                    .IsOK = False
                                    .ErrMsg = "Error launching Job!"
                                End With
                                EntryPoint.IsProcessing = False
                            Else
                                With holdRequestReportResult
                                    .IsOK = True
                                    .JobNumber = Trim(strInfo)
                                    .ErrMsg = Nothing
                                End With

                                EntryPoint.IsProcessing = False
                            End If

                    End Select
            End Select
            ' A sender that is not a TELTANORSocketProxy throws here. The Catch below then ends
            ' the wait.
            Dim sourceSocket As TELTANORSocketProxy = CType(sender, TELTANORSocketProxy)

            ' MPE replies are cut into 72-character lines. Other data types use 128-character
            ' lines, including a shorter final line.
            If (sourceSocket.ServerDataType = "MPE") Then
                '.......................PICKLIST REQUESTS START HERE

                Dim strTempScriptInfo As String
                Dim maxJobScriptCounter As Double
                Dim currJobScriptCounter As Double


                ' The quotient is a Double, and the For loop runs only for whole values, so only
                ' complete 72-character lines are read. For example, 150 characters give 2.08 and
                ' two lines. CInt rounds to the nearest value, with halves going to even.
                maxJobScriptCounter = strInfo.Length / 72
                ' ReDim Preserve keeps lines from earlier packets. The upper bound leaves at least
                ' one spare slot, which stays Nothing unless a later packet fills it.
                ReDim Preserve holdJobScript(CInt(maxJobScriptCounter) + intJobScriptEntries)

                For currJobScriptCounter = 1 To maxJobScriptCounter

                    strTempScriptInfo = getJobScriptLine(Mid(strInfo, 1 + ((CInt(currJobScriptCounter) - 1) * 72), 72))
                    holdJobScript(CInt(currJobScriptCounter - 1) + intJobScriptEntries) = strTempScriptInfo
                Next
                intJobScriptEntries = intJobScriptEntries + CInt(maxJobScriptCounter)

            Else
                Dim strTempScriptInfo As String
                Dim maxJobScriptCounter As Double
                Dim currJobScriptCounter As Double
                Dim leftOverScriptUnits As Double
                ' When there is a remainder, adding 1 lets the loop reach the partial line. For
                ' example, 300 characters give 2.34 + 1 = 3.34, so the loop reads 128, 128 and
                ' then 44 characters. With 320 characters, 3.5 rounds to 4, so the index advances
                ' past one empty slot.
                maxJobScriptCounter = strInfo.Length / 128
                leftOverScriptUnits = strInfo.Length Mod 128
                If leftOverScriptUnits <> 0 Then
                    maxJobScriptCounter = maxJobScriptCounter + 1
                End If

                ReDim Preserve holdJobScript(CInt(maxJobScriptCounter) + intJobScriptEntries)

                For currJobScriptCounter = 1 To maxJobScriptCounter

                    strTempScriptInfo = getJobScriptLine(Mid(strInfo, 1 + ((CInt(currJobScriptCounter) - 1) * 128), 128))
                    holdJobScript(CInt(currJobScriptCounter - 1) + intJobScriptEntries) = strTempScriptInfo
                Next
                intJobScriptEntries = intJobScriptEntries + CInt(maxJobScriptCounter)
            End If


        Catch ex As Exception
            ' Any exception, including the cast above, ends the wait, and the result keeps
            ' whatever values were last set.
            EntryPoint.IsProcessing = False
        End Try
    End Sub

    ''' <summary>
    ''' An input of exactly "PACT" becomes " !PACT" with no line break. Any other input is trimmed,
    ''' given a leading space and ends with a newline: "ABC   " becomes " ABC" followed by a
    ''' newline. The test uses the untrimmed text, so a padded "PACT" takes the second branch.
    ''' </summary>
    Private Shared Function getJobScriptLine(ByVal s1 As String) As String
        getJobScriptLine = ""
        If s1 = "PACT" Then
            getJobScriptLine += " " & "!" & s1.Trim
        Else
            getJobScriptLine += " " & s1.Trim & Environment.NewLine
        End If

    End Function


    ''' <summary>
    ''' Shows the form for the request's report: one form a report, so an open one is brought
    ''' forward. Returns the form, or Nothing when the report has none.
    ''' </summary>
    Public Shared Function LaunchReport(ByVal sender As Object,
                                        ByVal refNode As LinkNode,
                                        ByVal RReq As ReportRequest) As VirtualReportForm
        ' Requests are matched with their own = (same report name), not by the dictionary's hash.
        For Each launched As KeyValuePair(Of ReportRequest, VirtualReportForm) In CurrLaunchedReportsDictionary
            If launched.Key = RReq Then
                ' Restoring the window state first makes a minimized form visible before it is
                ' activated.
                launched.Value.WindowState = FormWindowState.Normal
                launched.Value.Activate()
                Return launched.Value
            End If
        Next

        Dim reportForm As VirtualReportForm = GetReportForm(sender, refNode, RReq)
        If reportForm Is Nothing Then Return Nothing
        CurrLaunchedReportsDictionary.Add(RReq, reportForm)
        ' The closure captures RReq, so closing the form removes exactly the key it was added
        ' under, letting the report be launched again.
        AddHandler reportForm.FormClosed, Sub() CurrLaunchedReportsDictionary.Remove(RReq)
        reportForm.ShowForm(sender)
        Return reportForm
    End Function


    Public Shared Function GetReportForm(ByVal sender As Object,
                                   ByVal refNode As LinkNode,
                                   ByVal RReq As ReportRequest) As VirtualReportForm



        ' Only "TP0100", matched in any letter case, produces a form. Every other name returns
        ' Nothing, so LaunchReport neither registers nor shows anything for it.
        If RReq Is Nothing Then Return Nothing
        Dim reportForm As VirtualReportForm = Nothing

        Select Case RReq.RepName.ToUpper
            Case "TP0100"
                reportForm = New frmTP0100(sender, refNode, RReq)
            Case Else

        End Select

        Return reportForm
    End Function


    ''' <summary>
    ''' Detaches both reply handlers so late packets are ignored, then releases the wait. Each
    ''' removal has its own Try so one failure does not skip the other.
    ''' </summary>
    Private Shared Sub HandleTimeout(ByVal sender As Object)
        Try
            RemoveHandler EntryPoint.RFSCB.NotifyProcessCommand, AddressOf ProcessRequestReport
        Catch ex As Exception

        End Try
        Try
            RemoveHandler EntryPoint.RFSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception

        End Try
        EntryPoint.IsProcessing = False
    End Sub

    ''' <summary>
    ''' A new instance reports failure, with no job number and an empty JobScriptInfo builder.
    ''' RequestReport replaces that builder with the collected script text.
    ''' </summary>
    Public Class ReportRequestResponse
        Private holdIsOK As Boolean = False
        Private holdJobNumber As String = Nothing
        Private holdPickListNumber As String = Nothing
        Private holdJobScriptLines As New System.Text.StringBuilder
        Private holdErrMsg As String = Nothing
        Public Sub New()
            Me.New(False, Nothing)
        End Sub
        Public Sub New(ByVal ok As Boolean, ByVal jobNo As String)
            Me.New(ok, jobNo, Nothing)
        End Sub
        ''' <summary>
        ''' The shorter constructors chain here, filling the missing values with False and Nothing.
        ''' </summary>
        Public Sub New(ByVal ok As Boolean, ByVal jobNo As String, ByVal errMsg As String)
            IsOK = ok
            Try
                JobNumber = jobNo
            Catch ex As Exception

            End Try

            Me.ErrMsg = errMsg
        End Sub
        Public Property ErrMsg() As String
            Get
                Return holdErrMsg
            End Get
            Set(ByVal value As String)
                holdErrMsg = value
            End Set
        End Property
        Public Property IsOK() As Boolean
            Get
                Return holdIsOK
            End Get
            Set(ByVal value As Boolean)
                holdIsOK = value
            End Set
        End Property
        Public Property JobNumber() As String
            Get
                Return holdJobNumber
            End Get
            Set(ByVal value As String)
                holdJobNumber = value
            End Set
        End Property
        Public Property JobScriptInfo() As System.Text.StringBuilder
            Get
                Return holdJobScriptLines
            End Get
            Set(ByVal value As System.Text.StringBuilder)
                holdJobScriptLines = value
            End Set
        End Property
        Public Property PickListNumber() As String
            Get
                Return holdPickListNumber
            End Get
            Set(ByVal value As String)
                holdPickListNumber = value
            End Set
        End Property
        ''' <summary>
        ''' Returns one of three messages: success with the job number, failure with ErrMsg, or a
        ''' generic message when the request failed and ErrMsg is empty or Nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim tsText As String = Nothing

            If IsOK Then
                tsText = "Report request processed successfully. Job No: " & JobNumber
            Else
                If String.IsNullOrEmpty(ErrMsg) Then
                    tsText = "Unexpected error in processing report request"
                Else
                    tsText = "Report request failed. (" & ErrMsg & ")"
                End If
            End If

            Return tsText
        End Function
        ''' <summary>
        ''' Follows the same three cases as ToString, but the success text also includes
        ''' PickListNumber.
        ''' </summary>
        Public Function ToPickListStatusString() As String
            Dim tsText As String = Nothing

            If IsOK Then
                tsText = "Picklist generation request processed successfully. Job No: " & JobNumber & " Picklist No: " & PickListNumber
            Else
                If String.IsNullOrEmpty(ErrMsg) Then
                    tsText = "Unexpected error in processing request"
                Else
                    tsText = "Picklist generation request failed. (" & ErrMsg & ")"
                End If
            End If

            Return tsText
        End Function
    End Class
    Public Shared Property CurrCmd() As String
        Get
            Return holdCurrCmd
        End Get
        Private Set(ByVal value As String)
            holdCurrCmd = value
        End Set
    End Property
    ''' <summary>
    ''' The private setter means outside code cannot replace the dictionary, though LaunchReport
    ''' changes its contents through this getter.
    ''' </summary>
    Public Shared Property CurrLaunchedReportsDictionary() As Dictionary(Of ReportRequest, VirtualReportForm)
        Get
            Return holdLaunchedReportsDictionary
        End Get
        Private Set(ByVal value As Dictionary(Of ReportRequest, VirtualReportForm))
            holdLaunchedReportsDictionary = value
        End Set
    End Property
    Public Shared Property CurrOpt() As String
        Get
            Return holdCurrOpt
        End Get
        Private Set(ByVal value As String)
            holdCurrOpt = value
        End Set
    End Property
    Public Shared Property CurrStatus() As String
        Get
            Return holdCurrStatus
        End Get
        Private Set(ByVal value As String)
            holdCurrStatus = value
        End Set
    End Property
End Class
