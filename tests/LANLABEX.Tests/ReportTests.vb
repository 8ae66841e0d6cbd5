Imports System.Threading
Imports LANLABEX
Imports TELTANORSystem.TELTANORNetBase

''' <summary>
''' Each test calls Start first so that the one shared running program and its copied data folder
''' exist. Forms and controls are read and driven through OnUi because they belong to the program's
''' UI thread.
''' </summary>
Public Class ReportTests

    ''' <summary>
    ''' Reads the first line of jobseq.txt in the test data folder as the last job number issued.
    ''' The next submission is expected to get this number plus one, so a stored 41 means job
    ''' 000042. CInt throws if the file is empty or the line is not numeric.
    ''' </summary>
    Private Shared Function LastJobNumber() As Integer
        Return CInt(File.ReadAllLines(Path.Combine(DataFolder, "jobseq.txt"))(0))
    End Function

    ''' <summary>
    ''' Parses the string as the program's command line and stores the resulting key pairs in the
    ''' global dictionary, where the request code reads them. Every caller saves that dictionary
    ''' first and restores it in Finally.
    ''' </summary>
    Private Shared Sub UseCommandLine(ByVal commandLine As String)
        TELTANORCommandLineParser.ParseCmdLineString(commandLine)
        TELTANORGlobal.CmdLineDictionary = TELTANORCommandLineParser.GetCmdLineKeyPairs
    End Sub

    <Fact>
    Public Sub APg06NodeOpensOneReportFormThatSubmitsToTheJobSequencer()
        Start()
        DoubleClickNode("Payroll Transfer Listing")
        ' The second double-click on the same node must not open another form; the next line
        ' expects exactly one frmTP0100.
        DoubleClickNode("Payroll Transfer Listing")

        Dim reports() As frmTP0100 = OnUi(Function() Application.OpenForms.OfType(Of frmTP0100)().ToArray())
        Dim report As frmTP0100 = Assert.Single(reports)
        Assert.Equal("Payroll Transfer Listing", OnUi(Function() report.lblReportInfo.Text))

        ' The expected text is built before the click from the last number plus one, padded to six
        ' digits.
        Dim expected As String = "Report request processed successfully. Job No: " & (LastJobNumber() + 1).ToString("000000")
        OnUi(Sub() report.btnSubmit.PerformClick())
        Assert.Equal(expected, OnUi(Function() report.lblResult.Text))

        OnUi(Sub() report.Close())
        ' Closing the form must remove its entry from the launcher's dictionary of launched
        ' reports.
        Assert.Empty(ReportLauncher.CurrLaunchedReportsDictionary)
    End Sub

    <Fact>
    Public Sub TheJobSequencersRefusalsAndSilenceAreReportedAsFailures()
        Start()
        Dim noName As New ReportRequest With {.RepName = ""}
        ' An empty report name fails at launch, while a name with an empty group fails on the
        ' group check.
        Assert.Equal("Report request failed. (Error launching Job!)", OnUi(Function() ReportLauncher.RequestReport(EntryPoint.RFSocketProxy, noName).ToString))
        Dim noGroup As New ReportRequest With {.RepName = "TP0100", .Group = ""}
        Assert.Equal("Report request failed. (Job group missing)", OnUi(Function() ReportLauncher.RequestReport(EntryPoint.RFSocketProxy, noGroup).ToString))

        ' The job sequencer is down: the time-out ends the wait.
        Dim jobseq As String = Path.Combine(DataFolder, "jobseq.txt")
        Dim last() As String = File.ReadAllLines(jobseq)
        ' Deleting jobseq.txt leaves the job sequencer with no answer. The saved lines are written
        ' back in Finally so that later tests can still call LastJobNumber.
        File.Delete(jobseq)
        Try
            ' BeginInvoke is used instead of OnUi so that the test thread waits at most 10
            ' seconds, rather than blocking inside Invoke if the request never returns.
            Dim pending As IAsyncResult = EntryPoint.MainForm.BeginInvoke(New Func(Of String)(Function() ReportLauncher.RequestReport(EntryPoint.RFSocketProxy, New ReportRequest With {.RepName = "TP0100"}).ToString))
            Assert.True(pending.AsyncWaitHandle.WaitOne(10000))
            Assert.Equal("Unexpected error in processing report request", EntryPoint.MainForm.EndInvoke(pending))
        Finally
            File.WriteAllLines(jobseq, last)
        End Try
    End Sub

    <Fact>
    Public Sub EachRequestGetsOnlyItsOwnJobScript()
        Start()
        Dim request As New ReportRequest With {.RepName = "TP0100"}
        Dim dataType As String = EntryPoint.RFSocketProxy.ServerDataType
        Try
            ' ServerDataType is changed on the proxy shared by the whole run, so the old value is
            ' restored in Finally.
            EntryPoint.RFSocketProxy.ServerDataType = "QDBI"
            ' The first request's result is thrown away. LastJobNumber is read after it, so the
            ' expected script line (a space, the six-digit number and a newline) belongs only to
            ' the second request, with nothing left over from the first.
            OnUi(Function() ReportLauncher.RequestReport(EntryPoint.RFSocketProxy, request))
            Dim expected As String = " " & (LastJobNumber() + 1).ToString("000000") & Environment.NewLine
            Assert.Equal(expected, OnUi(Function() ReportLauncher.RequestReport(EntryPoint.RFSocketProxy, request).JobScriptInfo.ToString))
        Finally
            EntryPoint.RFSocketProxy.ServerDataType = dataType
        End Try
    End Sub

    <Fact>
    Public Sub AnExternalRequestRunsItsReportAloneUntilItIsClosed()
        Start()
        Dim saved As Dictionary(Of String, String) = TELTANORGlobal.CmdLineDictionary
        Try
            UseCommandLine("PORT=7001,SID=A")
            ' A command line with only PORT and SID is expected to give False.
            Assert.False(ExternalReportRequestManager.ProcessExternalReportRequest({"PORT=7001,SID=A"}))

            Dim args() As String = {"PORT=7001,input-file=tp0100,desc=Listing for the board"}
            UseCommandLine(args(0))
            Dim result As Boolean
            ' The call runs on its own STA thread, as a Windows Forms window needs. It is expected
            ' to return only after the report form is closed, which is why the test joins after
            ' Close.
            Dim runner As New Thread(Sub() result = ExternalReportRequestManager.ProcessExternalReportRequest(args))
            runner.SetApartmentState(ApartmentState.STA)
            runner.Start()
            Dim report As frmTP0100 = Nothing
            ' Polls up to 101 times, 100 ms apart, for the launched form to have a handle and a
            ' filled label. If the form never appears, report stays Nothing and the next line
            ' throws.
            For waited As Integer = 0 To 100
                report = CType(ReportLauncher.CurrLaunchedReportsDictionary.Values.FirstOrDefault(), frmTP0100)
                If report IsNot Nothing AndAlso report.IsHandleCreated AndAlso report.lblReportInfo.Text <> "" Then Exit For
                Thread.Sleep(100)
            Next
            ' The form lives on the runner thread, so it is read and closed through its own
            ' Invoke.
            Assert.Equal("Listing for the board", report.Invoke(Function() report.lblReportInfo.Text))
            report.Invoke(Sub() report.Close())
            Assert.True(runner.Join(10000))
            Assert.True(result)
        Finally
            TELTANORGlobal.CmdLineDictionary = saved
        End Try
    End Sub

    <Fact>
    Public Sub ParseTakesLowerCaseKeysAndTheReportNameFromTheCommandLine()
        Assert.Null(ReportRequest.Parse(Nothing))
        Assert.Null(ReportRequest.Parse({}))
        Dim saved As Dictionary(Of String, String) = TELTANORGlobal.CmdLineDictionary
        Try
            ' The argument mixes repeated keys, upper-case keys and a value containing "=". The
            ' asserts expect a RepName of the input file in upper case, the last source value,
            ' only "A" from "A=B" and the group "jobwar".
            Dim args() As String = {"input-file=tp0100,source=FIRST,INPUT-FILE=OTHER,DESC=Listing,modid=A=B,source=LAST"}
            UseCommandLine(args(0))
            Dim request As ReportRequest = ReportRequest.Parse(args)
            Assert.True(request.IsExternal)
            Assert.Equal("TP0100", request.RepName)
            Assert.Equal("tp0100", request.InputFile)
            Assert.Equal("LAST", request.Source)
            Assert.Equal("Listing", request.RepDescription)
            Assert.Equal("A", request.ModID)
            Assert.Equal("jobwar", request.Group)
            ' No request equals the Nothing that Parse gives for no arguments; Nothing equals Nothing.
            Assert.True(request <> ReportRequest.Parse(Nothing))
            Assert.True(ReportRequest.Parse(Nothing) = ReportRequest.Parse({}))
        Finally
            ' Restores the command-line dictionary that UseCommandLine replaced.
            TELTANORGlobal.CmdLineDictionary = saved
        End Try
    End Sub

End Class
