Imports System.Reflection
Imports System.Threading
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
            My.Computer.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"), DataFolder)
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

    ''' <summary>The text of the status bar of the main window.</summary>
    Public Function StatusText() As String
        Return OnUi(Function() EntryPoint.MainForm.Controls.OfType(Of StatusStrip)().First().Items(0).Text)
    End Function

End Module
