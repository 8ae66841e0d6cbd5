' Main window of the payroll transfers application. On load it fixes the global security flag,
' sets up the status strip, icons and saved settings, then builds a navigation tree of up to three
' levels from the link node records. Activating a tree node by double-click, by a single click in
' single-click mode, or with Enter stores it in holdSelectedNode and dispatches on its trimmed
' MasterFileID. That dispatch either swaps the controls in the right-hand panel, shows a message
' in Label1, or launches a report. EnableDisableFields recomputes toolbar and menu state from the
' held node whenever it changes. On closing, settings are saved before FormClosed ends the
' process.
Imports System.Runtime.InteropServices
Imports System.Text
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.TELTANORNetBase.CoreRoutines

Public Class frmMain
    Implements ITerminator

    ''' <summary>
    ''' Last node activated from the tree by double-click, single click or Enter, not by a plain
    ''' selection change; the toolbar and menu handlers read it through SelectedNode.
    ''' </summary>
    Private holdSelectedNode As LinkNode
    Private ssManager As TELTANORStatusStripManager
    Private tspStatus As ToolStripProgressBar
    ''' <summary>
    ''' When True, a single click on a node behaves like a double-click; LoadSettings reads it, the
    ''' menu toggles it, and SaveSettings persists the menu's checked state.
    ''' </summary>
    Private singleClickMode As Boolean = False
    ''' <summary>
    ''' Shared, so every instance sees the array that Load fills once from the socket proxy.
    ''' </summary>
    Private Shared linkNodes() As LinkNode = Nothing

    ''' <summary>
    ''' Year and district are read once, when the form object is constructed, and feed the caption
    ''' and district display.
    ''' </summary>
    Private currYear As String = TELTANORClass.UserYear()
    Private currDist As String = TELTANORClass.UserDiNo()
    ''' <summary>
    ''' Set on KeyDown so KeyUp reacts only to an Enter whose press also reached the tree, not to a
    ''' key pressed elsewhere and released after focus moved here.
    ''' </summary>
    Private enterKey As Boolean
    ''' <summary>
    ''' Set only by the Clear Settings confirmation; SaveSettings then wipes the stored settings on
    ''' closing instead of writing them.
    ''' </summary>
    Private ClearSettingsOnExit As Boolean = False

#Region " Public Properties "
    Public ReadOnly Property SelectedNode() As LinkNode
        Get
            Return holdSelectedNode
        End Get
    End Property

    Public ReadOnly Property CurrentYear() As String
        Get
            Return currYear
        End Get
    End Property

    Public ReadOnly Property CurrentDistrict() As String
        Get
            Return currDist
        End Get
    End Property
#End Region


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' enable Windows XP visual effects for the Command Button
        Application.EnableVisualStyles()
        ' Validation still runs, but focus may leave a control that fails validation.
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange

    End Sub

    ''' <summary>
    ''' Closes the wait form once the main window is visible; any exception from that close is
    ''' swallowed so it cannot stop startup.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            frmWait.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' FormClosing has already run by this point, so settings are saved before the close helper is
    ''' called and End stops the whole process.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            TELTANORClass.TELTANORCloseQCC()
        Catch ex As Exception

        End Try

        End

    End Sub
    ''' <summary>
    ''' Runs before FormClosed. Stopping the timer keeps it from firing while the form is being torn
    ''' down.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Save Settings
        SaveSettings()
        tmrStatus.Enabled = False
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load the security level for the form.
        QSSXDSProxy.SecurityRequestForModule("QFINANCE", "PAYXFR")
        QSSXDSProxy.SecurityRetrieveForModule("QFINANCE", "PAYXFR", False, True)
        ' Falls back to "R" when no flag is returned or global write access is off.
        ' EnableDisableFields compares against "R" to deny the PG03 and PG04 actions.
        GlobalSecurityFlag = QSSXDSProxy.SecurityRetrieveAccessFlag("QFINANCE", "PAYXFR", "", True)
        If String.IsNullOrEmpty(GlobalSecurityFlag) Then GlobalSecurityFlag = "R"
        If TELTANORGlobal.GlobalWriteAccess = False Then GlobalSecurityFlag = "R"
        ' Initialize the form.
        TELTANORGlobal.CloseProgress()
        ' Status strips come first so the status text set below has somewhere to appear.
        Call setUpStatusStrips()
        Call setupFormCaption()
        Call modGlobal.SetFormDisplayStatus(Me, "Application initialized")
        ' Lets the form repaint the new status text before the slower setup steps.
        Call Application.DoEvents()
        ' Icons must be loaded before SetupTree, which refers to image keys such as "FOLDERCLOSED"
        ' and "DOCLOCKED" that SetupIcons adds to imgList.
        Call Me.SetupIcons()
        Call LoadSettings()
        Call Me.Panel1.BringToFront()
        Dim singleFundUsersecID As String = UserSecurityManager.USERSEC_PG02xx.SingleFundUsersecID

        ' Fetches every link node record once; SetupTree decides which of them become visible
        ' nodes.
        linkNodes = LinkNode.RetrieveAll(GLSocketProxy)
        Call SetupTree(linkNodes, True)
        ' Applied after LoadSettings so the tree cursor matches the restored single-click mode.
        SetTreeCursor()
        RegisterEventDelegates()
        ' Nothing is selected yet, so every action starts disabled.
        EnableDisableFields(Nothing)

        Me.WindowState = FormWindowState.Normal

    End Sub

    Private Sub tsmClearSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmClearSettings.Click
        ' Ask to verify your intention to clear the settings
        ' -----------------------------------------------------
        Dim sb As New StringBuilder
        sb.AppendLine("This action will delete all your custom settings for this application.")
        sb.AppendLine("Are you sure you want to proceed?")
        ' Only records the choice; the deletion happens later, in SaveSettings during FormClosing.
        ' The second button (No) is the default, and any answer other than Yes leaves the flag
        ' False.
        ClearSettingsOnExit = MsgBox(sb.ToString(), vbQuestion + vbYesNo + vbDefaultButton2, "Confirm Settings Deletion") = vbYes
        ' -----------------------------------------------------

    End Sub

    Private Sub mnuUserSecurity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserSecurity.Click
        ' Each USERSEC id with the buffer its class holds. USERSEC_CHGDIS keeps only the CHGDIS1 reply.
        Dim sb As New StringBuilder
        sb.AppendLine(UserSecurityManager.USERSEC_PG02xx.SingleFundUsersecID & ": " & UserSecurityManager.USERSEC_PG02xx.SingleFundBuffer)
        sb.AppendLine(UserSecurityManager.USERSEC_PG02xx.CrossFundUsersecID & ": " & UserSecurityManager.USERSEC_PG02xx.CrossFundBuffer)
        sb.AppendLine(UserSecurityManager.USERSEC_GLNOTExx.SingleFundUsersecID & ": " & UserSecurityManager.USERSEC_GLNOTExx.SingleFundBuffer)
        sb.AppendLine(UserSecurityManager.USERSEC_GLNOTExx.CrossFundUsersecID & ": " & UserSecurityManager.USERSEC_GLNOTExx.CrossFundBuffer)
        sb.AppendLine("CHGDIS1: " & UserSecurityManager.USERSEC_CHGDIS.Buffer)
        sb.AppendLine(UserSecurityManager.USERSEC_ATUPDT.UsersecID & ": " & UserSecurityManager.USERSEC_ATUPDT.Buffer)
        sb.AppendLine(UserSecurityManager.USERSEC_GETEMX.UsersecID & ": " & UserSecurityManager.USERSEC_GETEMX.Buffer)
        sb.AppendLine(UserSecurityManager.USERSEC_PGUPDT.UsersecID & ": " & UserSecurityManager.USERSEC_PGUPDT.Buffer)
        sb.AppendLine(UserSecurityManager.USERSEC_TPRQST.UsersecID & ": " & UserSecurityManager.USERSEC_TPRQST.Buffer)
        MsgBox(sb.ToString(), MsgBoxStyle.Information, "User Security")
    End Sub
    Private Sub tsmAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmAbout.Click
        Call ShowAbout()
    End Sub

    ''' <summary>
    ''' One handler serves both the toolbar button and the menu item, so both refresh the enabled
    ''' state the same way.
    ''' </summary>
    Private Sub tsbAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmAdd.Click, tsbAdd.Click
        EnableDisableFields(SelectedNode)
        If holdSelectedNode IsNot Nothing Then
            Dim cmdHolder As String = holdSelectedNode.MasterFileID.Trim()

        End If
    End Sub
    Private Sub tsbClearSelection_Click(sender As Object, e As EventArgs) Handles tsbClearSelection.Click, tsmClearSelection.Click
        If holdSelectedNode IsNot Nothing Then

        End If
        EnableDisableFields(SelectedNode)
    End Sub
    Private Sub tsbDelete_Click(sender As Object, e As EventArgs) Handles tsbDelete.Click, tsmDelete.Click
        ' The form is disabled while the action runs so no other input is taken, and the empty
        ' Catch guarantees the re-enable below still happens if the guarded work throws.
        Me.Enabled = False

        Try
            If holdSelectedNode IsNot Nothing Then

            End If
        Catch
        End Try
        Me.Enabled = True
        EnableDisableFields(SelectedNode)
    End Sub
    Private Sub tsbGridOutput_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbGridOutput.Click, tsmGridOutput.Click
        EnableDisableFields(SelectedNode)
        If holdSelectedNode IsNot Nothing Then

        End If
    End Sub
    Private Sub tsmInspect_Click(sender As Object, e As EventArgs) Handles tsmInspect.Click, tsbInspect.Click
        ' Same disable, try, re-enable pattern as Delete.
        Me.Enabled = False
        Try
            If holdSelectedNode IsNot Nothing Then

            End If
        Catch
        End Try
        Me.Enabled = True
        EnableDisableFields(SelectedNode)
    End Sub
    Private Sub tsbView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbView.Click, tsmView.Click
        ' Same disable, try, re-enable pattern as Delete.
        Me.Enabled = False
        Try
            If holdSelectedNode IsNot Nothing Then

            End If
        Catch
        End Try
        Me.Enabled = True
        EnableDisableFields(SelectedNode)
    End Sub
    Private Sub tsbPrintScreen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmPrintScreen.Click, tsbPrintScreen.Click
        Call TELTANORFormPrinter.PrintForm(Me, True, True)
    End Sub
    Private Sub tsmExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmExit.Click
        Me.Close()
    End Sub
    Private Sub tsmShowStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmShowStatus.Click
        Call TELTANORGlobal.ShowStatus("Payroll Transfers Client-Server Status")
    End Sub
    Private Sub tsmSingleClick_Click(sender As Object, e As EventArgs) Handles tsmSingleClick.Click
        ' Reads the menu item's checked state after the click, and SetTreeCursor gives the tree a
        ' matching visual cue.
        singleClickMode = tsmSingleClick.Checked
        SetTreeCursor()
    End Sub

    Private Sub treeAP_KeyDown(sender As Object, e As KeyEventArgs) Handles treeAP.KeyDown
        enterKey = True
    End Sub
    Private Sub treeAP_KeyUp(sender As Object, e As KeyEventArgs) Handles treeAP.KeyUp
        ' Handle linknode envent on [Enter] key press
        If Not (e.KeyCode = Keys.Enter) Or Not (enterKey = True) Then
            enterKey = False
            Exit Sub
        End If
        enterKey = False

        Dim tv As TreeView = DirectCast(sender, TreeView)
        Dim selN As TreeNode = tv.SelectedNode
        ' Clears the status text before acting on the node.
        SetFormDisplayStatus(Me, Nothing)
        ' SetupTree adds only LinkNode objects, so the cast fails only when no node is selected.
        Dim LN As LinkNode = TryCast(selN, LinkNode)
        If LN Is Nothing Then Exit Sub
        holdSelectedNode = LN
        HandleLinkNodeDblClick(LN)
    End Sub

    Private Sub treeAP_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles treeAP.NodeMouseClick
        ' Treat node mouse click as double click
        If Not singleClickMode Then Exit Sub
        If e.Node Is Nothing Then Exit Sub
        ' The double-click handler reads the TreeView's SelectedNode rather than e.Node, so the
        ' clicked node must be selected first.
        treeAP.SelectedNode = e.Node
        treeAP_NodeMouseDoubleClick(sender, e)
    End Sub
    Private Sub treeAP_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles treeAP.NodeMouseDoubleClick
        ' Uses the tree's current selection rather than the event's node; the single-click path
        ' relies on this by selecting e.Node beforehand.
        Dim tv As TreeView = DirectCast(sender, TreeView)
        Dim selN As TreeNode = tv.SelectedNode
        SetFormDisplayStatus(Me, Nothing)
        Dim LN As LinkNode = TryCast(selN, LinkNode)
        If LN Is Nothing Then Exit Sub
        holdSelectedNode = LN
        HandleLinkNodeDblClick(LN)
    End Sub

    Private Sub setupFormCaption()
        ' With no district the caption is left as it is.
        If CurrentDistrict.Trim() = "" Then Return
        Dim district As String

        Try
            district = DistrictRecord.DisplayDistrict(CurrentDistrict, CurrentYear)
            TELTANORSystem.TELTANORNetBase.CoreRoutines.SetupFormCaption(Me, TELTANORGlobal.ApplicationFriendlyName, district)

        Catch ex As Exception
            ' If the district lookup or caption setup throws, the caption falls back to the raw
            ' district number followed by " - NO NAME".
            TELTANORSystem.TELTANORNetBase.CoreRoutines.SetupFormCaption(Me, TELTANORGlobal.ApplicationFriendlyName, TELTANORClass.UserDiNo & " - NO NAME")
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the toolbar first, so even a Nothing node disables the actions. Nodes with a blank
    ''' ModuleTaskFlag stop there, and the rest retitle the form with the node text and district
    ''' before dispatching on the trimmed MasterFileID.
    ''' </summary>
    Private Sub HandleLinkNodeDblClick(ByVal LN As LinkNode)
        EnableDisableFields(LN)
        If LN Is Nothing Then Exit Sub
        If LN.ModuleTaskFlag.Trim() = "" Then Exit Sub
        Dim district As String = DistrictRecord.DisplayDistrict(CurrentDistrict, CurrentYear)
        CoreRoutines.SetupFormCaption(Me, LN.Text, district)
        Select Case Trim(LN.MasterFileID)

            ' NOTE: BEGIN ADDING MODULES HERE
            Case "PG01"
                ' An access flag of "X" clears the panel and shows a no-access message instead of
                ' loading anything.
                If LN.AccessFlag = "X" Then
                    RemoveUserControls()
                    Label1.Text = "You do not have access to " & LN.Text
                Else
                    ' RemoveUserControls returns True when a control with this exact name is
                    ' already in the panel; that control is kept and nothing is reloaded.
                    ' Otherwise the panel is emptied down to Label1 and the control is shown.
                    If RemoveUserControls("SingleFund") Then Exit Sub
                    Call ShowSingleFundControl(LN)
                End If
            Case "PG02"
                If LN.AccessFlag = "X" Then
                    RemoveUserControls()
                    Label1.Text = "You do not have access to " & LN.Text
                Else
                    If RemoveUserControls("CrossFund") Then Exit Sub
                    Call ShowCrossFundControl(LN)
                End If
            Case "PG03"
                If LN.AccessFlag = "X" Then
                    RemoveUserControls()
                    Label1.Text = "You do not have access to " & LN.Text
                Else
                    If RemoveUserControls("SingleMerge") Then Exit Sub
                    Call ShowSingleMergeControl(LN)
                End If
            Case "PG04"
                If LN.AccessFlag = "X" Then
                    RemoveUserControls()
                    Label1.Text = "You do not have access to " & LN.Text
                Else
                    If RemoveUserControls("CrossMerge") Then Exit Sub
                    Call ShowCrossMergeControl(LN)
                End If
            ' Builds an internal report request carrying this form as caller, with the module id
            ' and trimmed task name. Any failure while launching the report is swallowed.
            Case "PG06"
                Try
                    Dim rptReq As New ReportRequest
                    With rptReq
                        .Caller = Me
                        .IsExternal = False
                        .InputFile = Nothing
                        .ModID = Trim(LN.MasterFileID)
                        .RepName = Trim(LN.ModuleTaskName)
                        .Source = Nothing
                    End With

                    '  Launch Report
                    Dim childReport As VirtualReportForm = ReportLauncher.LaunchReport(Me, LN, rptReq)
                Catch ex As Exception
                    ' Nothing
                End Try

            ' Matching PG07 here keeps it out of Case Else, so it gets no "coming soon" message.
            Case "PG07"

            ' Any other id clears the panel and tells the user the task is coming soon.
            Case Else
                RemoveUserControls()
                Label1.Text = LN.Text & " IS COMING SOON"
                ' NOTE: END ADDING MODULES HERE
        End Select
    End Sub
    Private Sub ShowSingleFundControl(ByVal LN As LinkNode)
        ' LOAD YOUR UC HERE


    End Sub

    ''' <summary>
    ''' Grid row changes do not change the held node; this recomputes the toolbar from it.
    ''' </summary>
    Private Sub RowChangedOnGrid(ByVal Sender As Object, ByVal e As System.EventArgs)
        EnableDisableFields(SelectedNode)
    End Sub
    Private Sub ShowCrossFundControl(ByVal LN As LinkNode)
        ' LOAD YOUR UC HERE

    End Sub
    Private Sub ShowSingleMergeControl(ByVal LN As LinkNode)
        ' load your user control here
    End Sub
    Private Sub ShowCrossMergeControl(ByVal LN As LinkNode)
        ' load your user control here
    End Sub
    ''' <summary>
    ''' Returns True if a control named ControlNameToKeep is found. Every other control is removed
    ''' except Label1 and any control named "uctlSingleFund" or "uctlMerge". Those two cases are
    ''' tested before ControlNameToKeep, so passing either name never returns True.
    ''' </summary>
    Private Function RemoveUserControls(Optional ByVal ControlNameToKeep As String = "") As Boolean
        Dim returnVal As Boolean = False
        Dim oneRemoved As Boolean
        ' Removing inside For Each would invalidate the enumerator, so each pass removes at most
        ' one control and then restarts. The loop stops when a full pass removes nothing or only
        ' one control remains.
        Do While SplitContainer2.Panel1.Controls.Count > 1
            For Each ctl As Control In SplitContainer2.Panel1.Controls
                oneRemoved = False
                Select Case ctl.Name
                    Case Label1.Name
                        Continue For
                    Case "uctlSingleFund"
                        Try
                        Catch ex As Exception
                            ' Control does not exist
                        End Try
                    Case "uctlMerge"
                        Try
                        Catch ex As Exception
                            ' Control does not exist
                        End Try
                    ' Example: the panel holds Label1, "CrossFund" and "Grid1", and the call
                    ' passes "SingleFund". The first pass removes CrossFund and the second removes
                    ' Grid1, leaving one control, so the result is False. With the default "",
                    ' only a control whose Name is empty would count as the kept one.
                    Case ControlNameToKeep
                        returnVal = True
                    Case Else

                        SplitContainer2.Panel1.Controls.Remove(ctl)
                        oneRemoved = True
                        Exit For
                End Select
            Next
            If oneRemoved Then Continue Do
            Exit Do
        Loop

        Return returnVal
    End Function
    ''' <summary>
    ''' With no node, or with a node that matches none of the branches below (for example any PG06
    ''' node, or PG03 under a global "R"), every action is disabled. The AccessFlag comparisons are
    ''' exact and untrimmed, while MasterFileID is trimmed.
    ''' </summary>
    Private Sub EnableDisableFields(ByVal selectedNode As LinkNode)
        Dim enabledFlag As Boolean = False

        If selectedNode Is Nothing Then
            DisableAll()
            Return
        End If
        ' **************************
        ' *            TASKS       *
        ' **************************
        If (String.Compare(selectedNode.MasterFileID.Trim(), "PG01") = 0) Or (String.Compare(selectedNode.MasterFileID.Trim(), "PG02") = 0) Then
            ' For PG01 and PG02, an access flag of "R" turns Add and Delete off. Any other flag
            ' except "X" lets Add follow SingleCanTrans for PG01 or CrossCanTrans for PG02, and
            ' leaves Delete and Inspect as they were.
            If String.Compare(selectedNode.AccessFlag, "X") <> 0 Then
                If String.Compare(selectedNode.AccessFlag, "R") = 0 Then
                    tsbAdd.Enabled = False
                    tsmAdd.Enabled = False
                    tsbDelete.Enabled = False
                    tsmDelete.Enabled = False
                Else
                    If (String.Compare(selectedNode.MasterFileID.Trim(), "PG01") = 0) Then
                        If UserSecurityManager.USERSEC_PG02xx.SingleCanTrans = True Then
                            tsbAdd.Enabled = True
                            tsmAdd.Enabled = True
                        Else
                            tsbAdd.Enabled = False
                            tsmAdd.Enabled = False
                        End If
                    Else
                        If UserSecurityManager.USERSEC_PG02xx.CrossCanTrans = True Then
                            tsbAdd.Enabled = True
                            tsmAdd.Enabled = True
                        Else
                            tsbAdd.Enabled = False
                            tsmAdd.Enabled = False
                        End If
                    End If
                End If
                ' These apply to PG01 and PG02 whatever the flag, once it is not "X": Clear, View
                ' and Grid Output on, Report off.
                tsbClearSelection.Enabled = True
                tsmClearSelection.Enabled = True
                tsbReport.Enabled = False
                tsmReport.Enabled = False
                tsbView.Enabled = True
                tsmView.Enabled = True
                tsbGridOutput.Enabled = True
                tsmGridOutput.Enabled = True
                enabledFlag = True
            End If
        End If
        If (String.Compare(selectedNode.MasterFileID.Trim(), "PG03") = 0) Then
            ' PG03 needs both a node flag other than "X" and a global flag other than "R". It then
            ' allows only Add and Clear Selection.
            If ((String.Compare(selectedNode.AccessFlag, "X") <> 0) And String.Compare(GlobalSecurityFlag, "R") <> 0) Then
                tsmInspect.Enabled = False
                tsbInspect.Enabled = False
                tsbAdd.Enabled = True
                tsmAdd.Enabled = True
                tsbClearSelection.Enabled = True
                tsmClearSelection.Enabled = True
                tsbDelete.Enabled = False
                tsmDelete.Enabled = False
                tsbReport.Enabled = False
                tsmReport.Enabled = False
                tsbView.Enabled = False
                tsmView.Enabled = False
                tsbGridOutput.Enabled = False
                tsmGridOutput.Enabled = False
                enabledFlag = True
            End If
        End If
        If (String.Compare(selectedNode.MasterFileID.Trim(), "PG04") = 0) Then
            ' PG04 follows exactly the same rule as PG03.
            If ((String.Compare(selectedNode.AccessFlag, "X") <> 0) And String.Compare(GlobalSecurityFlag, "R") <> 0) Then
                tsmInspect.Enabled = False
                tsbInspect.Enabled = False
                tsbAdd.Enabled = True
                tsmAdd.Enabled = True
                tsbClearSelection.Enabled = True
                tsmClearSelection.Enabled = True
                tsbDelete.Enabled = False
                tsmDelete.Enabled = False
                tsbReport.Enabled = False
                tsmReport.Enabled = False
                tsbView.Enabled = False
                tsmView.Enabled = False
                tsbGridOutput.Enabled = False
                tsmGridOutput.Enabled = False
                enabledFlag = True
            End If
        End If

        ' Disable for items that apply.
        If enabledFlag = False Then
            DisableAll()
        End If
    End Sub
    ''' <summary>
    ''' Turns off every toolbar button and menu item that EnableDisableFields manages, including
    ''' Inspect and Report.
    ''' </summary>
    Private Sub DisableAll()
        tsbAdd.Enabled = False
        tsmAdd.Enabled = False
        tsbClearSelection.Enabled = False
        tsmClearSelection.Enabled = False
        tsbDelete.Enabled = False
        tsmDelete.Enabled = False
        tsbReport.Enabled = False
        tsmReport.Enabled = False
        tsbView.Enabled = False
        tsmView.Enabled = False
        tsbGridOutput.Enabled = False
        tsmGridOutput.Enabled = False
        tsmInspect.Enabled = False
        tsbInspect.Enabled = False
    End Sub

    ''' <summary>
    ''' Sorts the records into levels by which categories are blank: Category2 and Category3 blank
    ''' gives level 1, only Category3 blank gives level 2, otherwise level 3. Omitted records are
    ''' skipped. At each level, groups ("G") are added before files ("F") so a file's parent already
    ''' exists when it is looked up.
    ''' </summary>
    Private Sub SetupTree(ByVal linkNodes() As LinkNode, ByVal showIcons As Boolean)
        Dim firstLevelGroupLinkNode As TreeNode = Nothing
        Dim secondLevelGroupLinkNode As TreeNode = Nothing
        treeAP.Nodes.Clear()

        If linkNodes Is Nothing Then Exit Sub
        Dim list1 As New ArrayList
        Dim list2 As New ArrayList
        Dim list3 As New ArrayList
        For Each LN As LinkNode In linkNodes
            If (Trim(LN.Category2).Length = 0) AndAlso (Trim(LN.Category3).Length = 0) Then
                ' FIRST LEVEL LINKS ONLY
                If LN.Omit = False Then list1.Add(LN)
            ElseIf (Trim(LN.Category3).Length = 0) Then
                ' SECOND LEVEL LINKS ONLY
                If LN.Omit = False Then list2.Add(LN)
            Else
                If LN.Omit = False Then
                    ' THIRD LEVEL LINKS ONLY
                    list3.Add(LN)
                End If
            End If

        Next
        ' first  level groups
        With treeAP
            For Each LN As LinkNode In list1
                ' Only level-1 groups go at the root; level-1 files are placed under the group
                ' matching their Category1.
                If LN.RecordType = "G" Then
                    .Nodes.Add(LN)
                    ' After Add, LN.Index is the node's position in its parent collection, so this
                    ' indexes the node that was just added.
                    .Nodes(LN.Index).ImageKey = "FOLDERCLOSED"
                    .Nodes(LN.Index).SelectedImageKey = "FOLDERMOVETO"
                End If
            Next
            ' finish first level files
            For Each LN As LinkNode In list1
                ' Files must also pass ShouldLinkNodeBeDisplayed. A file whose parent group cannot
                ' be found is skipped silently.
                If (LN.RecordType = "F") AndAlso (LinkNode.ShouldLinkNodeBeDisplayed(LN)) Then
                    firstLevelGroupLinkNode = getGroupLinkNodeFromID(treeAP, LN.Category1)
                    If firstLevelGroupLinkNode Is Nothing Then Continue For
                    firstLevelGroupLinkNode.Nodes.Add(LN)
                    ' Files flagged "X" get the locked icon for both states; the rest show options
                    ' and a green arrow when selected.
                    If LN.AccessFlag = "X" Then
                        firstLevelGroupLinkNode.Nodes(LN.Index).ImageKey = "DOCLOCKED"
                        firstLevelGroupLinkNode.Nodes(LN.Index).SelectedImageKey = "DOCLOCKED"
                    Else
                        firstLevelGroupLinkNode.Nodes(LN.Index).ImageKey = "DOCOPTIONS"
                        firstLevelGroupLinkNode.Nodes(LN.Index).SelectedImageKey = "DOCRIGHTGREEN"
                    End If
                End If
            Next
            ' second level groups
            For Each LN As LinkNode In list2
                If LN.RecordType = "G" Then
                    ' Level-2 groups hang under the group whose id equals their Category1.
                    firstLevelGroupLinkNode = getGroupLinkNodeFromID(treeAP, LN.Category1)
                    If firstLevelGroupLinkNode Is Nothing Then Continue For
                    ' add it to the proper group
                    firstLevelGroupLinkNode.Nodes.Add(LN)
                    firstLevelGroupLinkNode.Nodes(LN.Index).ImageKey = "FOLDERCLOSED"
                    firstLevelGroupLinkNode.Nodes(LN.Index).SelectedImageKey = "FOLDERMOVETO"
                End If
            Next
            ' second level file links
            For Each LN As LinkNode In list2
                If (LN.RecordType = "F") AndAlso (LinkNode.ShouldLinkNodeBeDisplayed(LN)) Then
                    ' need to find its first level parent node
                    firstLevelGroupLinkNode = getGroupLinkNodeFromID(treeAP, LN.Category2)
                    If firstLevelGroupLinkNode Is Nothing Then Continue For
                    firstLevelGroupLinkNode.Nodes.Add(LN)
                    If LN.AccessFlag = "X" Then
                        firstLevelGroupLinkNode.Nodes(LN.Index).ImageKey = "DOCLOCKED"
                        firstLevelGroupLinkNode.Nodes(LN.Index).SelectedImageKey = "DOCLOCKED"
                    Else
                        firstLevelGroupLinkNode.Nodes(LN.Index).ImageKey = "DOCOPTIONS"
                        firstLevelGroupLinkNode.Nodes(LN.Index).SelectedImageKey = "DOCRIGHTGREEN"
                    End If
                End If
            Next
            ' third level groups
            For Each LN As LinkNode In list3
                If LN.RecordType = "G" Then
                    ' Level-3 groups hang under the level-2 group matching their Category2.
                    firstLevelGroupLinkNode = getGroupLinkNodeFromID(treeAP, LN.Category2)
                    If firstLevelGroupLinkNode Is Nothing Then Continue For
                    ' add it to the proper group
                    firstLevelGroupLinkNode.Nodes.Add(LN)
                    firstLevelGroupLinkNode.Nodes(LN.Index).ImageKey = "FOLDERCLOSED"
                    firstLevelGroupLinkNode.Nodes(LN.Index).SelectedImageKey = "FOLDERMOVETO"
                End If
            Next
            ' third level file links
            For Each LN As LinkNode In list3
                If (LN.RecordType = "F") AndAlso (LinkNode.ShouldLinkNodeBeDisplayed(LN)) Then
                    ' need to find its second level parent node
                    secondLevelGroupLinkNode = getGroupLinkNodeFromID(treeAP, LN.Category3)
                    If secondLevelGroupLinkNode Is Nothing Then Continue For
                    secondLevelGroupLinkNode.Nodes.Add(LN)
                    If LN.AccessFlag = "X" Then
                        secondLevelGroupLinkNode.Nodes(LN.Index).ImageKey = "DOCLOCKED"
                        secondLevelGroupLinkNode.Nodes(LN.Index).SelectedImageKey = "DOCLOCKED"
                    Else
                        secondLevelGroupLinkNode.Nodes(LN.Index).ImageKey = "DOCOPTIONS"
                        secondLevelGroupLinkNode.Nodes(LN.Index).SelectedImageKey = "DOCRIGHTGREEN"
                    End If
                End If
            Next
        End With
        ' remove groups that do not have any files
        Dim AnyRemoved As Boolean
removeemptygroups:
        AnyRemoved = False
        Try
            ' Removes root groups that have no children, one per pass, restarting after each
            ' removal because the collection changed under the enumerator. Nested groups that end
            ' up empty are not checked.
            For Each nT As TreeNode In treeAP.Nodes
                If nT.Nodes.Count = 0 Then
                    treeAP.Nodes(nT.Index).Remove()
                    AnyRemoved = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        If AnyRemoved = True Then GoTo removeemptygroups
        Try
            treeAP.ExpandAll()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Scans every node in the tree in pre-order. Each group's own id is its deepest non-blank
    ''' category (Category3, else Category2, else Category1), and the first exact, case-sensitive
    ''' match is returned, or Nothing if none matches.
    ''' </summary>
    Private Function getGroupLinkNodeFromID(ByVal TV As TreeView, ByVal id As String) As LinkNode
        Dim temp As ArrayList = GetAllNodes(TV)
        Dim LN As LinkNode = Nothing
        Dim tempLN As LinkNode = Nothing
        Dim tempID As String = Nothing
        For Each n As TreeNode In temp
            ' The exact-type test skips nodes of any subclass of LinkNode as well as plain
            ' TreeNodes.
            If n.GetType Is GetType(LinkNode) Then
                LN = CType(n, LinkNode)
                If LN.RecordType <> "G" Then Continue For
                ' Example: a group with Category1 "A", Category2 "B" and a blank Category3 has id
                ' "B", so a level-2 file with Category2 "B" lands under it.
                If Trim(LN.Category3).Length = 0 Then
                    If Trim(LN.Category2).Length = 0 Then
                        tempID = LN.Category1
                    Else
                        tempID = LN.Category2
                    End If
                Else
                    tempID = LN.Category3
                End If
                If String.Compare(tempID, id) = 0 Then
                    tempLN = LN

                    Exit For
                End If
            End If
        Next
        Return tempLN
    End Function
    Private Function GetAllNodes(ByVal TV As TreeView) As ArrayList
        Dim res As New ArrayList

        ' Each root node is followed by all of its descendants. Passing reset True gives every
        ' root a fresh collection, and AddRange copies its items into res straight away.
        For Each N As TreeNode In TV.Nodes
            res.Add(N)
            res.AddRange(getAllSubNodes(N, True))
        Next
        Return res
    End Function

    ''' <summary>
    ''' The Static collection is shared by the recursive calls, which pass reset False and append to
    ''' it, so the returned collection holds every descendant in depth-first pre-order. The
    ''' recursive return values are ignored because they point to the same object.
    ''' </summary>
    Private Function getAllSubNodes(ByVal n As TreeNode, Optional ByVal reset As Boolean = False) As ICollection
        Static result As New Collection
        If reset = True Then result = New Collection


        For Each child As TreeNode In n.Nodes
            result.Add(child)
            getAllSubNodes(child)
        Next
        Return result
    End Function

    Private Sub setUpStatusStrips()

        ssManager = New TELTANORStatusStripManager(Me)

        ' Requests a status strip in status plus progress mode with no data form mode set.
        ssManager.SetUpStatusStrips(True, True, True, True, True, True, True, True, True, TELTANORStatusStripMode.TELTANORStatusAndProgress, DATA_FORM_MODE.NOT_SET)

        ' Kept so the progress bar can be reached directly.
        tspStatus = ssManager.ProgressbarPanel

        ' This form has no data access mode to show.
        ssManager.DataAccessModePanel.Visible = False
    End Sub
    Private Sub SetupIcons()
        'mnu items
        Me.tsmClearSettings.Image = TELTANORGlobal.GetTELTANORIcon("icoTRASH24").ToBitmap()
        Me.tsmShowStatus.Image = TELTANORGlobal.GetTELTANORIcon("icoQSSSTUDENTINFO24").ToBitmap()
        Me.tsmExit.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap()
        Me.tsmView.Image = TELTANORGlobal.GetTELTANORIcon("icoBINOCULR24").ToBitmap()
        tsmAdd.Image = TELTANORGlobal.GetTELTANORIcon("icoCREATE24").ToBitmap()
        tsmDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoDELETE24").ToBitmap()
        tsmClearSelection.Image = TELTANORGlobal.GetTELTANORIcon("icoERASE24").ToBitmap()
        tsmPrintScreen.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap()
        tsmGridOutput.Image = TELTANORGlobal.GetTELTANORIcon("icoTABLE24").ToBitmap()
        tsmReport.Image = TELTANORGlobal.GetTELTANORIcon("icoCLIPBOARD24").ToBitmap()
        'toolstrip buttons
        tsbAdd.ToolTipText = "Add [Ctrl+F6]" : tsbAdd.Image = TELTANORGlobal.GetTELTANORIcon("icoCREATE24").ToBitmap()
        tsbDelete.ToolTipText = "Delete [Ctrl+F8]" : tsbDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoDELETE24").ToBitmap()
        tsbClearSelection.Image = TELTANORGlobal.GetTELTANORIcon("icoERASE24").ToBitmap()
        tsbClearSelection.ToolTipText = "Clear[Ctrl+F1]"
        tsbView.ToolTipText = "Retrieve Data [F3]" : tsbView.Image = TELTANORGlobal.GetTELTANORIcon("icoBINOCULR24").ToBitmap()
        tsbPrintScreen.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap()
        tsbGridOutput.ToolTipText = "Grid Output [Shift + F11]" : tsbGridOutput.Image = TELTANORGlobal.GetTELTANORIcon("icoTABLE24").ToBitmap()
        tsbReport.ToolTipText = "Launch Report [Ctrl + R]" : tsbReport.Image = TELTANORGlobal.GetTELTANORIcon("icoQSSJOBMENU24").ToBitmap()
        tsmInspect.Image = TELTANORGlobal.GetTELTANORIcon("icoViewReqn_24").ToBitmap()
        tsbInspect.Image = TELTANORGlobal.GetTELTANORIcon("icoViewReqn_24").ToBitmap()
        tsbInspect.ToolTipText = "Inspect [F4]"
        ' These two images are added without keys, so they can only be reached by position, at
        ' index 0 and 1.
        Me.imgList.Images.Add(TELTANORGlobal.GetTELTANORIcon("icoAP24").ToBitmap())
        Me.imgList.Images.Add(TELTANORGlobal.GetTELTANORIcon("icoADDRBOOK24").ToBitmap())
        ' These keys must match the ImageKey strings that SetupTree assigns.
        Me.imgList.Images.Add("DOCLOCKED", TELTANORGlobal.GetTELTANORIcon("icoDOCLOCKED24").ToBitmap())
        Me.imgList.Images.Add("DOCNOACCESS", TELTANORGlobal.GetTELTANORIcon("icoDOCNOACCESS24").ToBitmap())
        Me.imgList.Images.Add("DOCOPTIONS", TELTANORGlobal.GetTELTANORIcon("icoDOCOPTIONS24").ToBitmap())
        Me.imgList.Images.Add("DOCRIGHTGREEN", TELTANORGlobal.GetTELTANORIcon("icoDOCRIGHTGREEN24").ToBitmap())
        Me.imgList.Images.Add("FOLDERCLOSED", TELTANORGlobal.GetTELTANORIcon("icoFOLDERCLOSED24").ToBitmap())
        Me.imgList.Images.Add("FOLDERMOVETO", TELTANORGlobal.GetTELTANORIcon("icoFOLDERMOVETO24").ToBitmap())

        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoPAYROLL24")

    End Sub

    ''' <summary>
    ''' The hand cursor and hot tracking signal that a single click will open a node.
    ''' </summary>
    Private Sub SetTreeCursor()
        If singleClickMode Then
            treeAP.Cursor = Cursors.Hand
            treeAP.HotTracking = True
        Else
            treeAP.Cursor = Cursors.Default
            treeAP.HotTracking = False
        End If
    End Sub

    ''' <summary>
    ''' Only StartProgress is wired at first; the progress and close handlers are attached once a
    ''' start event arrives.
    ''' </summary>
    Private Sub RegisterEventDelegates()
        AddHandler GLSSCB.StartProgress, AddressOf StartProgressInStatusBar
    End Sub

    Private Sub UpdateProgressinStatusBar(ByVal sender As Object, _
                                          ByVal progress As Integer, _
                                          ByVal MSG As String)

        ' Only the progress value is forwarded; the message is not shown.
        ssManager.setProgress(progress)
    End Sub

    ''' <summary>
    ''' Swaps subscriptions so that exactly one set of handlers is live at a time: during a run,
    ''' progress and close; between runs, start. This stops repeated starts from stacking duplicate
    ''' progress handlers.
    ''' </summary>
    Private Sub StartProgressInStatusBar(ByVal sender As Object)
        RemoveHandler GLSSCB.StartProgress, AddressOf StartProgressInStatusBar
        AddHandler GLSSCB.Progress, AddressOf UpdateProgressinStatusBar
        AddHandler GLSSCB.CloseProgress, AddressOf CloseProgressInStatusBar
        ssManager.ProgressbarPanel.Visible = True
    End Sub

    ''' <summary>
    ''' Reverses StartProgressInStatusBar so the next start event is handled again.
    ''' </summary>
    Private Sub CloseProgressInStatusBar(ByVal sender As Object)
        ' Restore the progress bar / status bar
        RemoveHandler GLSSCB.Progress, AddressOf UpdateProgressinStatusBar
        RemoveHandler GLSSCB.CloseProgress, AddressOf CloseProgressInStatusBar
        AddHandler GLSSCB.StartProgress, AddressOf StartProgressInStatusBar
        ssManager.ProgressbarPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Called from FormClosing. If a clear was confirmed, all settings are removed, passing blank
    ''' section and key with both flags True, and the form layout is not saved. Otherwise the
    ''' single-click choice is stored as "True" or "False", the settings are flushed, and the layout
    ''' is saved.
    ''' </summary>
    Private Sub SaveSettings()
        If ClearSettingsOnExit Then
            ' Remove all settings
            QSSXDSProxy.AddSettingsUpdate("", "", "", True, True)
            QSSXDSProxy.UpdateSettings()
        Else
            ' Save the settings
            If tsmSingleClick.Checked Then
                QSSXDSProxy.AddSettingsUpdate("GENERAL", "frmMainSingleClick", "True")
            Else
                QSSXDSProxy.AddSettingsUpdate("GENERAL", "frmMainSingleClick", "False")
            End If
            QSSXDSProxy.UpdateSettings()
            SaveFormSettings(Me)
        End If
    End Sub

    Private Sub LoadSettings()
        ' User Custom
        Try
            ' A missing setting defaults to "False". If the stored value cannot be converted, the
            ' exception is swallowed and single-click mode stays off.
            singleClickMode = CBool(QSSXDSProxy.SettingValue("GENERAL", "frmMainSingleClick", "False"))
            If singleClickMode Then
                tsmSingleClick.Checked = True
            Else
                tsmSingleClick.Checked = False
            End If
        Catch ex As Exception

        End Try
        ' Restores the saved window layout, with 1050 and 680 passed as arguments.
        LoadFormSettings(Me, 1050, 680)

    End Sub

    ''' <summary>
    ''' Ends the process at once with exit code 0 instead of closing this form through its normal
    ''' closing events.
    ''' </summary>
    Public Sub TerminateApplication(sender As Object, reason As String) Implements ITerminator.TerminateApplication
        Environment.Exit(0)
    End Sub

End Class
