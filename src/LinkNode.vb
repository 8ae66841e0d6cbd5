<Serializable()> _
Public Class LinkNode
    Inherits TreeNode
    ''' <summary>
    ''' Shared by every retrieval, which is why RetrieveAll allows only one request at a time.
    ''' </summary>
    Private Shared searchResults() As LinkNode

    'Not persisted as such the following values are not part of the Serialization/DeSerialization process.

    'Fields
    Private holdRecordType As String
    Private holdMasterFileID As String
    Private holdDescription As String
    Private holdVersion As String
    Private holdCategory1 As String
    Private holdCategory2 As String
    Private holdCategory3 As String
    Private holdCategoryRFU As String
    Private holdModuleTaskFlag As String
    Private holdModuleTaskName As String
    Private holdAccessFlag As String
    Private holdTransferCode As String
    Private holdAdditionalRFU As String

    'Constants
    Friend Shared ReadOnly BUFFER_LENGTH As Integer = 100


    'Properties
    Public Property RecordType() As String
        Get
            Return holdRecordType
        End Get

        Set(ByVal Value As String)
            ' PadRight only widens. A value longer than the field width is kept whole.
            holdRecordType = Value.PadRight(1)
        End Set
    End Property


    Public Property MasterFileID() As String
        Get
            Return holdMasterFileID
        End Get

        Set(ByVal Value As String)
            holdMasterFileID = Value.PadRight(4)
        End Set
    End Property


    Public Overloads Property Description() As String
        Get
            Return holdDescription
        End Get

        Set(ByVal Value As String)
            ' The stored description keeps its padding to 50 characters, but Text and Name get the
            ' trimmed value. For example, "Payroll" plus 43 spaces displays as "Payroll".
            holdDescription = Value.PadRight(50)
            MyBase.Text = holdDescription.Trim
            MyBase.Name = holdDescription.Trim
        End Set
    End Property


    Public Property Version() As String
        Get
            Return holdVersion
        End Get

        Set(ByVal Value As String)
            holdVersion = Value.PadRight(2)
        End Set
    End Property


    Public Property Category1() As String
        Get
            Return holdCategory1
        End Get

        Set(ByVal Value As String)
            holdCategory1 = Value.PadRight(4)
        End Set
    End Property


    Public Property Category2() As String
        Get
            Return holdCategory2
        End Get

        Set(ByVal Value As String)
            holdCategory2 = Value.PadRight(4)
        End Set
    End Property


    Public Property Category3() As String
        Get
            Return holdCategory3
        End Get

        Set(ByVal Value As String)
            holdCategory3 = Value.PadRight(4)
        End Set
    End Property


    Public Property CategoryRFU() As String
        Get
            Return holdCategoryRFU
        End Get

        Set(ByVal Value As String)
            holdCategoryRFU = Value.PadRight(4)
        End Set
    End Property


    Public Property ModuleTaskFlag() As String
        Get
            Return holdModuleTaskFlag
        End Get

        Set(ByVal Value As String)
            holdModuleTaskFlag = Value.PadRight(1)
        End Set
    End Property


    Public Property ModuleTaskName() As String
        Get
            Return holdModuleTaskName
        End Get

        Set(ByVal Value As String)
            holdModuleTaskName = Value.PadRight(10)
        End Set
    End Property


    Public Property AccessFlag() As String
        Get
            Return holdAccessFlag
        End Get

        Set(ByVal Value As String)
            holdAccessFlag = Value.PadRight(1)
        End Set
    End Property


    Public ReadOnly Property Omit() As Boolean
        Get
            ' Only an exact "O" counts as omitted.
            If holdAccessFlag = "O" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property


    Public Property TransferCode() As String
        Get
            Return holdTransferCode
        End Get

        Set(ByVal Value As String)
            holdTransferCode = Value.PadRight(4)
        End Set
    End Property


    Public Property AdditionalRFU() As String
        Get
            Return holdAdditionalRFU
        End Get

        Set(ByVal Value As String)
            holdAdditionalRFU = Value.PadRight(7)
        End Set
    End Property


    'Methods
    Public Shared Function ShouldLinkNodeBeDisplayed(ByVal theLN As LinkNode) As Boolean
        ' A node is shown only when it has a master file ID and its access flag is not "O".
        If Trim(theLN.MasterFileID).Length > 0 Then
            If Not theLN.AccessFlag = "O" Then
                Return True
            End If
        End If

        Return False
    End Function


    Public Shared Function FromString(ByVal buffer As String) As LinkNode
        ' Each record must be exactly 100 characters (BUFFER_LENGTH). The field widths below add
        ' up to that: 1+4+50+2+4+4+4+8+1+10+1+4+7 = 100.
        If Not buffer.Length = LinkNode.BUFFER_LENGTH Then
            Throw New InvalidCastException(String.Format("The buffer length should be exactly {0}", LinkNode.BUFFER_LENGTH))

        Else
            Dim result As New LinkNode

            With result
                ' Most fields go straight into their backing fields, so they are not padded.
                ' Description and Version go through their setters, which also sets the node's
                ' Text and Name.
                .holdRecordType = buffer.Substring(0, 1)
                .holdMasterFileID = buffer.Substring(1, 4)
                .Description = buffer.Substring(5, 50)
                .Version = buffer.Substring(55, 2)
                .holdCategory1 = buffer.Substring(57, 4)
                .holdCategory2 = buffer.Substring(61, 4)
                .holdCategory3 = buffer.Substring(65, 4)
                ' The reserved category field spans 8 characters here (69 to 76).
                .holdCategoryRFU = buffer.Substring(69, 8)
                .holdModuleTaskFlag = buffer.Substring(77, 1)
                .holdModuleTaskName = buffer.Substring(78, 10)
                .holdAccessFlag = buffer.Substring(88, 1)
                ' The merge-rights checks must come after the access flag is read above.
                ' Otherwise the flag read from the buffer would overwrite the "X".
                If result.holdMasterFileID = "PG03" Then
                    If UserSecurityManager.USERSEC_PG02xx.SingleCanMergeTransactions = False Then
                        result.holdAccessFlag = "X"
                    End If
                End If
                If result.holdMasterFileID = "PG04" Then
                    If UserSecurityManager.USERSEC_PG02xx.CrossCanMergeTransactions = False Then
                        result.holdAccessFlag = "X"
                    End If
                End If
                .holdTransferCode = buffer.Substring(89, 4)
                .holdAdditionalRFU = buffer.Substring(93, 7)
            End With

            Return result

        End If
    End Function


    Protected Friend Shared Function RetrieveAll(ByRef SearchSocket As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy) As LinkNode()
        'Local Variables
        Dim theMessage As String = " "

        ' Waits for any earlier retrieval to finish, because the results array and the flag are
        ' shared. DoEvents keeps the form responsive while waiting.
        While IsProcessing
            Application.DoEvents()
        End While
        IsProcessing = True

        'Tell the socket layer to queue its output...
        GLSCB.Caching = MySocketCallBack.CACHING_MODE.CACHE_RECORDS

        'Clear out the incoming buffer.
        GLSCB.ResetRecords()

        'Do not display status messages.
        GLSCB.SuppressStatus = True

        'Subscribe to the global socket...
        AddHandler GLSCB.NotifyReceiveComplete, AddressOf ProcessLinkNodeRetrieval
        AddHandler GLSCB.NotifyServerTimeout, AddressOf HandleTimeout

        'Set the results array reference to nothing.
        searchResults = Nothing

        'Set the taskinfo for the socket...
        SearchSocket.TaskInfo = New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerTaskInfo("GL01", "PAYXFR", "GENERAL")
        'Send the command to the server...
        With SearchSocket
            ' Command "02" with option "01" is the only pair ProcessLinkNodeRetrieval accepts.
            ' Other replies on the global socket are ignored.
            .SendCommand(New TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures.ServerCommandInfo(SearchSocket.TaskInfo, _
                                                                                                  "02", _
                                                                                                  "01", _
                                                                                                  "00", _
                                                                                                  "N", _
                                                                                                  theMessage))
        End With

        ' Wait for it to complete
        While IsProcessing
            Application.DoEvents()
        End While

        ' The handlers are removed here and also in HandleTimeout, whichever path ends the wait.
        Try
            'Unsubscribe from the global socket...
            RemoveHandler GLSCB.NotifyReceiveComplete, AddressOf ProcessLinkNodeRetrieval
        Catch ex As Exception

        End Try
        Try
            RemoveHandler GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception

        End Try

        'And we're off...
        Return searchResults
    End Function


    Private Shared Sub ProcessLinkNodeRetrieval(ByVal sender As Object, _
                                              ByRef MH As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.MessageHeaderNET, _
                                              ByVal strInfo As String, _
                                              ByVal ServerReqStatus As TELTANORSystem.TELTANORNetBase.TELTANORSocketProxy.ServerRequestStatus)

        'Only select this for PayXfr...
        If MH.strCmd <> "02" Then Exit Sub
        If MH.strOption <> "01" Then Exit Sub

        Dim currentRecords() As String
        Dim Results() As String
        Dim currentIndex As Integer

        currentRecords = GLSCB.Records

        ' An empty first record means the server sent nothing. searchResults then stays Nothing,
        ' so RetrieveAll returns Nothing rather than an empty array.
        If currentRecords(LBound(currentRecords)) Is Nothing Then
            'There were no results from the server. Set the flag to false and exit the sub.
            IsProcessing = False
        Else

            'Split the array into separate LinkNode entities...
            Results = modGlobal.SplitRecords(currentRecords, BUFFER_LENGTH)

            'Process DoEvents so that the UI will continue to refresh.
            Application.DoEvents()

            'We know that there at least one result exists in the Results array.  Set a one-element array for the search results array reference.
            ReDim searchResults(0)

            'Now loop through the records, 
            For currentIndex = LBound(Results) To (UBound(Results))
                'Expand the results array by 1 element.
                ReDim Preserve searchResults(currentIndex)
                'And starting at the last element of the array (currentIndex), set it to the next item in the buffer.
                searchResults(currentIndex) = FromString(Results(currentIndex))
            Next

            'Set the flag to indicate that we are finished.
            IsProcessing = False

        End If

    End Sub


    Private Shared Sub HandleTimeout(ByVal sender As Object)
        Try
            'Unsubscribe from the global socket...
            RemoveHandler GLSCB.NotifyReceiveComplete, AddressOf ProcessLinkNodeRetrieval
        Catch ex As Exception

        End Try
        Try
            RemoveHandler GLSCB.NotifyServerTimeout, AddressOf HandleTimeout
        Catch ex As Exception

        End Try

        ' Ending the wait here leaves searchResults as Nothing, so the caller gets Nothing after a
        ' timeout.
        IsProcessing = False
        SetFormDisplayStatus(MainForm, "Server timed out")

    End Sub

    Public Overrides Function Clone() As Object
        ' The cast requires the base clone to produce a LinkNode. Each field is then copied
        ' through its setter and padded again.
        Dim theNewLinkNode As LinkNode = CType(MyBase.Clone, LinkNode)

        With theNewLinkNode
            .Text = Text
            .RecordType = RecordType
            .MasterFileID = MasterFileID
            ' Setting Description resets Text and Name from the trimmed description, so the Text
            ' copied above is replaced here.
            .Description = Description
            .Version = Version
            .Category1 = Category1
            .Category2 = Category2
            .Category3 = Category3
            .CategoryRFU = CategoryRFU
            .ModuleTaskFlag = ModuleTaskFlag
            .ModuleTaskName = ModuleTaskName
            .AccessFlag = AccessFlag
            .TransferCode = TransferCode
            .AdditionalRFU = AdditionalRFU
            .ToolTipText = ToolTipText
        End With

        Return theNewLinkNode
    End Function


    Public Overrides Function ToString() As String
        ' This returns the padded 50-character description, not the trimmed Text.
        Return Description
    End Function


End Class
