Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.TELTANORNetBase

''' <summary>
''' The TP0100 report (payroll transfer listing): shows the report's description and submits its
''' request to the job sequencer over the RF socket.
''' </summary>
Public Class frmTP0100

    ''' <summary>
    ''' Hands the caller, tree node and request to the base form, then builds the designer controls
    ''' before the status strip is added.
    ''' </summary>
    Public Sub New(ByVal sender As Object, ByVal refNode As LinkNode, ByVal reportReq As ReportRequest)
        MyBase.New(sender, refNode, reportReq)
        InitializeComponent()
        Dim ssManager As New TELTANORStatusStripManager(Me)
        ssManager.SetUpStatusStrips(True, True, True, True, True, True, True, True, True, TELTANOREnumerations.TELTANORStatusStripMode.TELTANORStatusAndProgress, TELTANOREnumerations.DATA_FORM_MODE.NOT_SET)
    End Sub

    Public Overrides Sub DisplayReportInfo(ByVal str As String)
        lblReportInfo.Text = str
    End Sub

    Public Overrides Sub SetFormMode()
        ' Submit is enabled only in DFM_ADD mode, so a form left at NOT_SET cannot send a request.
        btnSubmit.Enabled = (Mode = TELTANOREnumerations.DATA_FORM_MODE.DFM_ADD)
    End Sub

    Public Overrides Sub SetFormMode(ByVal mode As TELTANOREnumerations.DATA_FORM_MODE)
        ' Only stores the mode; btnSubmit follows Mode through the parameterless overload.
        Me.Mode = mode
    End Sub

    Public Overrides Function ValidateData() As Boolean
        Return ValidateData(CurrReportRequest)
    End Function

    ''' <summary>A request is valid when it names a report.</summary>
    Public Overrides Function ValidateData(ByVal data As Object) As Boolean
        Dim request As ReportRequest = TryCast(data, ReportRequest)
        ' Trim turns a null RepName into an empty string, so null, empty and all-blank names fail,
        ' as does data that is not a ReportRequest.
        Return request IsNot Nothing AndAlso Trim(request.RepName) <> ""
    End Function

    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSubmit.Click
        ' An invalid request shows this text and sends nothing; a valid one shows RequestReport's
        ' result as text instead, in the label and the status display alike.
        Dim answer As String = "Report request failed. (No report name)"
        If ValidateData() Then answer = ReportLauncher.RequestReport(EntryPoint.RFSocketProxy, CurrReportRequest).ToString
        lblResult.Text = answer
        SetFormDisplayStatus(Me, answer)
    End Sub

End Class
