' STAND-IN: not the maker's TELTANORSystem library. A socket to a finance server, with no network:
' each request is answered at once by the stand-in servers below, through the socket callback and
' the server status callback the socket was made with.
Imports TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures

Namespace TELTANORNetBase

    Public Class TELTANORSocketProxy

        Public Structure MessageHeaderNET
            Public strCmd As String
            Public strOption As String
            Public strStatus As String
            Public strRec_Size As String
            Public strNum_Recs As String
        End Structure

        Public Enum ServerRequestStatus
            Complete
        End Enum

        Private ReadOnly holdCallBack As ISocketCallback
        Private ReadOnly holdStatusCallBack As IServerStatus

        Public Property TaskInfo As ServerTaskInfo
        Public Property CommandInfo As ServerCommandInfo
        Public Property ServerDataType As String = StandInData.Config("ServerDataType", "MPE")

        ''' <summary>Bound to the callbacks it is made with; there is no connection to open.</summary>
        Friend Sub New(ByVal task As ServerTaskInfo, ByVal callBack As ISocketCallback, ByVal statusCallBack As IServerStatus)
            TaskInfo = task
            holdCallBack = callBack
            holdStatusCallBack = statusCallBack
        End Sub

        Public Shared Function GetAdditionalSocket(ByVal name As String, ByVal task As ServerTaskInfo, ByVal serverName As String, ByVal serverPort As String, ByVal callBack As ISocketCallback) As TELTANORSocketProxy
            Return New TELTANORSocketProxy(task, callBack, TELTANORGlobal.StatusCallBack)
        End Function

        Public Sub SendCommand(ByVal command As ServerCommandInfo)
            SendCommand(TaskInfo, command)
        End Sub

        ''' <summary>
        ''' Answers through the callback: one SCK_CB_ProcessCommand a message, framed by the status
        ''' callback's start, progress and close; SCK_CB_ServerTimedOut when no server answers.
        ''' </summary>
        Public Sub SendCommand(ByVal task As ServerTaskInfo, ByVal command As ServerCommandInfo)
            Dim messages As List(Of String()) = StandInServers.Answer(task, command)
            If messages Is Nothing Then
                If holdCallBack IsNot Nothing Then holdCallBack.SCK_CB_ServerTimedOut(Me)
                Return
            End If
            If holdStatusCallBack IsNot Nothing Then holdStatusCallBack.NotifyStartProgress(Me)
            Dim recordSize As Integer = 0
            For i As Integer = 0 To messages.Count - 1
                Dim text As String = messages(i)(3)
                ' A message without text keeps the record size of the one before it.
                If text.Length > 0 Then recordSize = text.Length
                Dim MH As New MessageHeaderNET
                MH.strCmd = messages(i)(0)
                MH.strOption = messages(i)(1)
                MH.strStatus = messages(i)(2)
                MH.strRec_Size = recordSize.ToString
                MH.strNum_Recs = If(text.Length > 0, "1", "0")
                If holdStatusCallBack IsNot Nothing Then holdStatusCallBack.NotifyProgress(Me, CInt((i + 1) * 100 / messages.Count), "Receiving message " & (i + 1).ToString)
                If holdCallBack IsNot Nothing Then holdCallBack.SCK_CB_ProcessCommand(Me, MH, text, ServerRequestStatus.Complete)
            Next
            If holdStatusCallBack IsNot Nothing Then holdStatusCallBack.NotifyCloseProgress(Me)
        End Sub

    End Class

    ''' <summary>
    ''' The stand-in servers. The job sequencer (task QCC/QJS) gives each 03/01 request the next job
    ''' number; every other request is answered from replies/CMD-OPT.txt in the data folder, one message
    ''' a line: a two-character status, then the text. No reply file: no answer (a time-out).
    ''' </summary>
    Friend Module StandInServers

        Friend Function Answer(ByVal task As ServerTaskInfo, ByVal command As ServerCommandInfo) As List(Of String())
            If task.Task_App = "QCC" AndAlso task.Task_Module = "QJS" Then Return JobSequencer(command)
            Dim lines() As String = StandInData.ReadLines(Path.Combine("replies", command.strCmd & "-" & command.strOption & ".txt"))
            If lines Is Nothing Then Return Nothing
            Dim messages As New List(Of String())
            For Each line As String In lines
                If line.Length < 2 Then Continue For
                messages.Add(New String() {command.strCmd, command.strOption, line.Substring(0, 2), line.Substring(2)})
            Next
            Return messages
        End Function

        ''' <summary>
        ''' The job sequencer: a request (Group 1-8, RepName 17-26) with no group is refused with
        ''' status 02 on 01/01; one with no report name gets a blank job number; any other gets the
        ''' number after the one in jobseq.txt. Job numbers are answered as command 03, option 00.
        ''' Without jobseq.txt the job sequencer is down: no answer.
        ''' </summary>
        Private Function JobSequencer(ByVal command As ServerCommandInfo) As List(Of String())
            If command.strCmd <> "03" OrElse command.strOption <> "01" Then Return Nothing
            Dim seq() As String = StandInData.ReadLines("jobseq.txt")
            If seq Is Nothing Then Return Nothing
            Dim request As String = If(command.strMessage, "")
            If Trim(Mid(request, 1, 8)) = "" Then Return New List(Of String()) From {New String() {"01", "01", "02", "Job group missing"}}
            Dim jobNumber As String = Space(6)
            If Trim(Mid(request, 17, 10)) <> "" Then
                Dim last As Integer = 0
                If seq.Length > 0 Then Integer.TryParse(seq(0), last)
                jobNumber = (last + 1).ToString("000000")
                System.IO.File.WriteAllText(StandInData.DataFile("jobseq.txt"), jobNumber & Environment.NewLine)
            End If
            Return New List(Of String()) From {New String() {"03", "00", "00", jobNumber}}
        End Function

    End Module

End Namespace
