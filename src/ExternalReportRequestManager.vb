''' <summary>
''' Runs a report asked for on the command line (input-file=REPORT), without the main window.
''' </summary>
Public NotInheritable Class ExternalReportRequestManager

    ''' <summary>
    ''' Returns False when the command line asks for no report. Otherwise the report form runs until
    ''' it is closed, and True tells main not to open the main window.
    ''' </summary>
    Public Shared Function ProcessExternalReportRequest(ByVal args As String()) As Boolean
        Dim request As ReportRequest = ReportRequest.Parse(args)
        If request Is Nothing OrElse String.IsNullOrEmpty(request.RepName) Then Return False

        ' The report runs instead of the main window, so the wait form goes as frmMain_Shown closes it.
        frmWait.Close()
        Dim reportForm As VirtualReportForm = ReportLauncher.LaunchReport(Nothing, Nothing, request)
        If reportForm IsNot Nothing Then Application.Run(reportForm)
        Return True
    End Function

End Class
