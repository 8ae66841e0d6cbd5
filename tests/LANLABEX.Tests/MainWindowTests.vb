Imports System.Reflection
Imports LANLABEX

''' <summary>
''' Each case drives frmMain through OnUi and reads back what the user would see: the message panel,
''' the title, toolbar and menu state, and the settings file.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' This suffix follows the opened node's name in the window title.
    ''' </summary>
    Private Const District As String = " - 05 - SAMPLE UNIFIED SCHOOL DISTRICT"

    Private Shared Function Panel() As String
        ' Label1 is the panel where opening a node writes its message.
        Return OnUi(Function() EntryPoint.MainForm.Label1.Text)
    End Function

    Private Shared Function Enabled() As String
        ' These are the names of the enabled toolbar buttons in toolbar order, joined by commas,
        ' or "" when none is enabled. tsbPrintScreen is left out, so the lists compare the same
        ' whether or not it is enabled.
        Return OnUi(Function() String.Join(",", EntryPoint.MainForm.tsMain.Items.OfType(Of ToolStripButton)().
                                                  Where(Function(b) b.Enabled AndAlso b.Name <> "tsbPrintScreen").Select(Function(b) b.Name)))
    End Function

    Private Shared Function Settings() As String
        ' The raw settings file. Entries appear as "SECTION|key|value".
        Return File.ReadAllText(Path.Combine(DataFolder, "settings.txt"))
    End Function

    <Fact>
    Public Sub OpeningANodeShowsWhatItsIdCallsFor()
        Start()
        DoubleClickNode("Restricted Single Fund Transfers")
        Assert.Equal("You do not have access to Restricted Single Fund Transfers", Panel())
        Assert.Equal("Restricted Single Fund Transfers" & District, OnUi(Function() EntryPoint.MainForm.Text))

        PressKeyOnNode("Benefit Transfers", Keys.Enter)
        Assert.Equal("Benefit Transfers IS COMING SOON", Panel())

        DoubleClickNode("Transfer Notes")
        ' Opening Transfer Notes leaves the panel from Benefit Transfers unchanged while the title
        ' follows the new node.
        Assert.Equal("Benefit Transfers IS COMING SOON", Panel())
        Assert.Equal("Transfer Notes" & District, OnUi(Function() EntryPoint.MainForm.Text))

        ' The single fund may not merge, so its merge node is locked.
        DoubleClickNode("Single Fund Merge")
        Assert.Equal("You do not have access to Single Fund Merge", Panel())
    End Sub

    <Fact>
    Public Sub TheToolbarFollowsTheOpenedNode()
        Start()
        DoubleClickNode("Single Fund Transfers")
        Assert.Equal("tsbView,tsbAdd,tsbClearSelection,tsbGridOutput", Enabled())
        ' The Add menu item follows the tsbAdd toolbar button.
        Assert.True(OnUi(Function() EntryPoint.MainForm.tsmAdd.Enabled))
        ' Read only, and the cross fund may not transfer anyway.
        DoubleClickNode("Cross Fund Transfers")
        Assert.Equal("tsbView,tsbClearSelection,tsbGridOutput", Enabled())
        DoubleClickNode("Cross Fund Merge")
        Assert.Equal("tsbAdd,tsbClearSelection", Enabled())
        DoubleClickNode("Single Fund Merge")
        Assert.Equal("", Enabled())
        DoubleClickNode("Single Fund Transfers")
        DoubleClickNode("Benefit Transfers")
        ' Going from a node with buttons straight to Benefit Transfers leaves nothing enabled, so
        ' no state carries over from the previous node.
        Assert.Equal("", Enabled())
        Assert.False(OnUi(Function() EntryPoint.MainForm.tsmView.Enabled))
    End Sub

    <Fact>
    Public Sub SingleClickOpeningAndClearingSettingsAreKeptOnExit()
        Start()
        ' The click toggles the setting. The Finally clicks again because closing writes it into
        ' settings.txt, and the other cases open nodes by double click.
        OnUi(Sub() EntryPoint.MainForm.tsmSingleClick.PerformClick())
        Try
            Assert.Equal(Cursors.Hand, OnUi(Function() EntryPoint.MainForm.treeAP.Cursor))
            Assert.True(OnUi(Function() EntryPoint.MainForm.treeAP.HotTracking))
            ClickNode("Restricted Single Fund Transfers")
            Assert.Equal("You do not have access to Restricted Single Fund Transfers", Panel())

            ' Closing is what writes the settings. The check then finds the single-click flag and
            ' the form width in the file.
            RaiseFormClosing()
            Assert.Contains("GENERAL|frmMainSingleClick|True", Settings())
            Assert.Contains("frmMain|Width|", Settings())

            Dim question As String = AnswerMessageBox("Yes", Sub() EntryPoint.MainForm.tsmClearSettings.PerformClick())
            Assert.Contains("delete all your custom settings", question)
            RaiseFormClosing()
            ' After confirming Yes, the next closing leaves the file empty rather than writing the
            ' current settings back.
            Assert.Equal("", Settings())

            AnswerMessageBox("No", Sub() EntryPoint.MainForm.tsmClearSettings.PerformClick())
            RaiseFormClosing()
            ' Answering No leaves the settings to be written at closing as before.
            Assert.Contains("GENERAL|frmMainSingleClick|True", Settings())
        Finally
            OnUi(Sub() EntryPoint.MainForm.tsmSingleClick.PerformClick())
        End Try
        Assert.Equal(Cursors.Default, OnUi(Function() EntryPoint.MainForm.treeAP.Cursor))
    End Sub

    <Fact>
    Public Sub UserSecurityListsTheRecordsTheClassesHold()
        Start()
        Dim shown As String = AnswerMessageBox("OK", Sub() EntryPoint.MainForm.mnuUserSecurity.PerformClick())
        ' Each record is listed as "ID: value". CHGDIS1 shows that an empty value is still listed.
        For Each record As String In {"PG0205: Y11YYYYN1YE2ABCNY", "PG0210: Y11NYYYN1YE2ABCYY", "GLNOTE05: 2", "GLNOTE10: 1",
                                      "CHGDIS1: ", "ATUPDT: Y1YYYYNYY", "GETEMX: NNNNNNNNNNY", "PGUPDT: YYN12AAYN3", "TPRQST: N5"}
            Assert.Contains(record, shown)
        Next
    End Sub

    <Fact>
    Public Sub StatusAboutAndPrintScreenShowTheirDialogs()
        Start()
        Dim status As String = WhileShowing(Sub() EntryPoint.MainForm.tsmShowStatus.PerformClick(),
                                            Sub(dialog)
                                                ' Status lines read "HH:mm:ss [level] message". With
                                                ' a one-digit level, the first 13 characters are the
                                                ' time, a blank, "[1]" and a blank, so "12:00:00 [1]
                                                ' Starting up application.." leaves just the
                                                ' message.
                                                Assert.Contains("Starting up application..", dialog.Controls.OfType(Of ListBox)().First().Items.Cast(Of String)().Select(Function(line) line.Substring(13)))
                                                dialog.Close()
                                            End Sub)
        Assert.StartsWith("Payroll Transfers Client-Server Status", status)
        Assert.Contains("Version", AnswerMessageBox("OK", Sub() EntryPoint.MainForm.tsmAbout.PerformClick()))
        Dim printed As String = AnswerMessageBox("OK", Sub() EntryPoint.MainForm.tsbPrintScreen.PerformClick())
        ' The saved picture's path is taken from the temp folder onward to the end of its line in
        ' the message.
        Dim picture As String = printed.Substring(printed.IndexOf(Path.GetTempPath())).Split(CChar(vbLf))(0).Trim()
        Assert.True(File.Exists(picture), printed)
    End Sub

    <Fact>
    Public Sub ServerProgressShowsAndHidesTheProgressPanelOnce()
        Start()
        Dim bar As ToolStripProgressBar = OnUi(Function() EntryPoint.MainForm.Controls.OfType(Of StatusStrip)().First().Items.OfType(Of ToolStripProgressBar)().First())
        Dim seen As New List(Of Boolean)
        ' Each progress report records whether the status-strip bar was visible at that moment.
        Dim watch As MyServerStatusCallBack.ProgressEventHandler = Sub(sender, percentage, msg) seen.Add(bar.Visible)
        AddHandler EntryPoint.GLSSCB.Progress, watch
        For request As Integer = 1 To 2
            OnUi(Sub() GlobalServerCalls.GetProgamOptionRecord(New GlobalServerCalls.ProgamOptionData With {.District = "00", .Program = "PGUPDT"}))
        Next
        RemoveHandler EntryPoint.GLSSCB.Progress, watch

        ' Six reports over two requests depend on the lines in the shipped replies/09-04.txt,
        ' which GlobalServerCallTests restores after changing it.
        Assert.Equal({True, True, True, True, True, True}, seen.ToArray())
        Assert.False(OnUi(Function() bar.Visible))
        ' Each cycle leaves exactly one StartProgress handler for the next.
        Dim starts As [Delegate] = CType(GetType(MyServerStatusCallBack).GetField("StartProgressEvent", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(EntryPoint.GLSSCB), [Delegate])
        Assert.Single(starts.GetInvocationList())
    End Sub

    <Fact>
    Public Sub ADisposedMainWindowReleasesItsControls()
        Start()
        Assert.True(OnUi(Function()
                             ' The form is created and disposed without ever being shown, and its
                             ' toolbar must be disposed along with it.
                             Dim other As New frmMain()
                             other.Dispose()
                             Return other.IsDisposed AndAlso other.tsMain.IsDisposed
                         End Function))
    End Sub

End Class
