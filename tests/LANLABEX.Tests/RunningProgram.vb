Imports System.Reflection
Imports System.Threading
Imports System.Threading.Tasks
Imports LANLABEX

''' <summary>
''' Starts the program once for the whole test run, the way a user does: EntryPoint.main on its own
''' UI thread, on a fresh copy of the sample data. The main window is never closed, because its
''' FormClosed ends the process.
''' </summary>
Public Module RunningProgram

    Public DataFolder As String
    ''' <summary>The caption and status text of the main window as it opened.</summary>
    Public OpeningCaption, OpeningStatus As String

    Public Sub Start()
        SyncLock GetType(RunningProgram)
            If DataFolder IsNot Nothing Then Return
            DataFolder = Path.Combine(Path.GetTempPath(), "lanlabex-tests-" & Guid.NewGuid().ToString("N"))
            My.Computer.FileSystem.CopyDirectory(Path.Combine(Path.GetDirectoryName(GetType(RunningProgram).Assembly.Location), "data"), DataFolder)
            Environment.SetEnvironmentVariable("LANLABEX_DATA", DataFolder)
            Dim ui As New Thread(Sub() EntryPoint.main(New String() {}))
            ui.SetApartmentState(ApartmentState.STA)
            ui.IsBackground = True
            ui.Start()
            Dim waited As Integer = 0
            While Not (EntryPoint.MainForm IsNot Nothing AndAlso EntryPoint.MainForm.IsHandleCreated AndAlso OnUi(Function() Shown()))
                Thread.Sleep(100)
                waited += 100
                If waited > 60000 Then Throw New TimeoutException("The main window did not open")
            End While
            OpeningCaption = OnUi(Function() EntryPoint.MainForm.Text)
            OpeningStatus = StatusText()
        End SyncLock
    End Sub

    ''' <summary>The main window has been shown: frmMain_Shown closed the wait form.</summary>
    Private Function Shown() As Boolean
        Return EntryPoint.MainForm.Visible AndAlso Not Application.OpenForms.OfType(Of frmWait)().Any()
    End Function

    ''' <summary>Runs the function on the UI thread of the program.</summary>
    Public Function OnUi(Of T)(ByVal work As Func(Of T)) As T
        Return CType(EntryPoint.MainForm.Invoke(work), T)
    End Function

    ''' <summary>Runs the work on the UI thread of the program.</summary>
    Public Sub OnUi(ByVal work As Action)
        EntryPoint.MainForm.Invoke(work)
    End Sub

    Public Function FindNode(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found As TreeNode = FindNode(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Selects the menu node and double-clicks it, the way the tree raises the event.</summary>
    Public Sub DoubleClickNode(ByVal text As String)
        OnUi(Sub()
                 Dim tree As TreeView = EntryPoint.MainForm.treeAP
                 tree.SelectedNode = FindNode(tree.Nodes, text)
                 GetType(TreeView).GetMethod("OnNodeMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {New TreeNodeMouseClickEventArgs(tree.SelectedNode, MouseButtons.Left, 2, 0, 0)})
             End Sub)
    End Sub

    ''' <summary>Presses and releases a key on the selected menu node.</summary>
    Public Sub PressKeyOnNode(ByVal text As String, ByVal key As Keys)
        OnUi(Sub()
                 Dim tree As TreeView = EntryPoint.MainForm.treeAP
                 tree.SelectedNode = FindNode(tree.Nodes, text)
                 GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {New KeyEventArgs(key)})
                 GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {New KeyEventArgs(key)})
             End Sub)
    End Sub

    ''' <summary>Clicks a menu node once, the way the tree raises the event.</summary>
    Public Sub ClickNode(ByVal text As String)
        OnUi(Sub()
                 Dim tree As TreeView = EntryPoint.MainForm.treeAP
                 GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {New TreeNodeMouseClickEventArgs(FindNode(tree.Nodes, text), MouseButtons.Left, 1, 0, 0)})
             End Sub)
    End Sub

    ''' <summary>
    ''' Runs the action on the UI thread while another thread waits for the dialog it opens and hands
    ''' it to the handler, which closes it. Returns the caption and texts of the dialog.
    ''' </summary>
    Public Function WhileShowing(ByVal action As Action, ByVal handler As Action(Of Form)) As String
        Dim seen As String = Nothing
        Dim answering As Task = Task.Run(
            Sub()
                For tries As Integer = 0 To 300
                    seen = OnUi(Function()
                                    Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot EntryPoint.MainForm AndAlso f.Modal)
                                    If dialog Is Nothing Then Return Nothing
                                    Dim texts As IEnumerable(Of String) = dialog.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(field) field.FieldType Is GetType(String)).Select(Function(field) CStr(field.GetValue(dialog)))
                                    Dim result As String = dialog.Text & vbLf & String.Join(vbLf, texts)
                                    handler(dialog)
                                    Return result
                                End Function)
                    If seen IsNot Nothing Then Return
                    Thread.Sleep(100)
                Next
            End Sub)
        OnUi(action)
        answering.Wait()
        Return seen
    End Function

    ''' <summary>Runs the action and answers its message box with the button.</summary>
    Public Function AnswerMessageBox(ByVal button As String, ByVal action As Action) As String
        Return WhileShowing(action, Sub(box) box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick())
    End Function

    ''' <summary>Raises FormClosing of the main window, which saves the settings, without closing it.</summary>
    Public Sub RaiseFormClosing()
        OnUi(Sub() GetType(Form).GetMethod("OnFormClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(EntryPoint.MainForm, New Object() {New FormClosingEventArgs(CloseReason.UserClosing, False)}))
    End Sub

    ''' <summary>The text of the status bar of the main window.</summary>
    Public Function StatusText() As String
        Return OnUi(Function() EntryPoint.MainForm.Controls.OfType(Of StatusStrip)().First().Items(0).Text)
    End Function

End Module
