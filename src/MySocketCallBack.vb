' Receives socket callbacks and turns them into events, optionally caching a record reply that
' arrives in several messages. In NO_CACHING mode every processed command passes straight through
' as NotifyProcessCommand. In CACHE_RECORDS mode the header status code drives a small sequence:
' "01" starts a result set, each "02" appends strInfo to HoldRecords, and "00", "03" or "04" raise
' NotifyReceiveComplete, after which the caller reads Records. Progress text goes to MainForm
' unless SuppressStatus is set.
Imports TELTANORSystem.TELTANORNetBase
Public Class MySocketCallBack
    Implements ISocketCallback

    Public Event NotifyProcessCommand(sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, strInfo As String, ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
    Public Event NotifyErrorInfo(sender As Object, ByRef lngErrorNum As Integer, strErrorInformation As String)
    Public Event NotifyReceiveComplete(sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, strInfo As String, ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
    Public Event NotifyServerTimeout(sender As Object)
    Protected Friend Enum CACHING_MODE
        CACHE_RECORDS
        NO_CACHING
    End Enum
    ''' <summary>
    ''' Set by a constructor or through Caching; the public parameterless constructor always picks
    ''' NO_CACHING.
    ''' </summary>
    Private holdCaching As CACHING_MODE
    ''' <summary>
    ''' Number of "02" records in the current result set, which is also the next free index in
    ''' HoldRecords.
    ''' </summary>
    Private recordsReceived As Integer = 0
    Private holdSuppressStatus As Boolean = False
    ReadOnly Property Records As String()
        Get
            Return HoldRecords
        End Get
    End Property
    Public Sub New()
        MyBase.New()
        holdCaching = CACHING_MODE.NO_CACHING
    End Sub
    Protected Friend Sub New(ByVal pCaching As CACHING_MODE)
        MyBase.New()
        holdCaching = pCaching
    End Sub
    Protected Friend Sub New(ByVal pCaching As CACHING_MODE, pSuppressStatus As Boolean)
        MyBase.New()
        holdCaching = pCaching
        holdSuppressStatus = pSuppressStatus
    End Sub
    Protected Friend Property Caching As CACHING_MODE
        Get
            Return holdCaching
        End Get
        Set(value As CACHING_MODE)
            holdCaching = value
        End Set
    End Property
    Protected Friend Property SuppressStatus As Boolean
        Get
            Return holdSuppressStatus
        End Get
        Set(value As Boolean)
            holdSuppressStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Leaves a one-element array rather than an empty one; recordsReceived is reset only by a "01"
    ''' message.
    ''' </summary>
    Public Sub ResetRecords()
        ReDim HoldRecords(0)
    End Sub
    Public Sub SCK_CB_ErrorInfo(sender As Object, ByRef lngErrorNum As Integer, strErrorInformation As String) Implements ISocketCallback.SCK_CB_ErrorInfo
        If SuppressStatus = False Then SetFormDisplayStatus(MainForm, "Error occurred. Notifying Delegate..")
        RaiseEvent NotifyErrorInfo(sender, lngErrorNum, strErrorInformation)
    End Sub
    Public Sub SCK_CB_ProcessCommand(sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, strInfo As String, ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus) Implements ISocketCallback.SCK_CB_ProcessCommand
        ' Without caching, the header status is not inspected at all.
        If holdCaching = CACHING_MODE.NO_CACHING Then
            RaiseEvent NotifyProcessCommand(sender, MH, strInfo, ServerReqStatus)
            Return
        End If
        ' Any status other than "00" to "04" is ignored without raising an event.
        Select Case MH.strStatus
            Case "00"
                RaiseEvent NotifyReceiveComplete(sender, MH, strInfo, ServerReqStatus)
            Case "01"
                ' Starts a result set by discarding earlier records, leaving one empty slot at
                ' index 0 that the first "02" fills.
                recordsReceived = 0
                ReDim HoldRecords(recordsReceived)
            Case "02"
                ' The array grows by one per record: for example, the third "02" makes the count
                ' 3, resizes HoldRecords to indices 0 to 2 and stores strInfo at index 2.
                recordsReceived += 1
                ReDim Preserve HoldRecords(recordsReceived - 1)
                HoldRecords(recordsReceived - 1) = strInfo
                If SuppressStatus = False Then SetFormDisplayStatus(MainForm, "Receiving records..")
            Case "03"
                If SuppressStatus = False Then SetFormDisplayStatus(MainForm, "Received all records. Notifying Delegate..")
                RaiseEvent NotifyReceiveComplete(sender, MH, strInfo, ServerReqStatus)
            Case "04"
                If SuppressStatus = False Then SetFormDisplayStatus(MainForm, "No records found. Informing Delegate..")
                RaiseEvent NotifyReceiveComplete(sender, MH, strInfo, ServerReqStatus)
        End Select
    End Sub
    Public Sub SCK_CB_ServerTimedOut(sender As Object) Implements ISocketCallback.SCK_CB_ServerTimedOut
        RaiseEvent NotifyServerTimeout(sender)
    End Sub

End Class
