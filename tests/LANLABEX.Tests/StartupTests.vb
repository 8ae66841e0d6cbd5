Imports LANLABEX

Public Class StartupTests

    Private Shared Function Describe(ByVal nodes As TreeNodeCollection) As String
        Return String.Join(",", nodes.Cast(Of TreeNode)().Select(Function(n) If(n.Nodes.Count = 0, n.Text, n.Text & "(" & Describe(n.Nodes) & ")")))
    End Function

    <Fact>
    Public Sub MainOpensTheMainWindowWithTheSampleDistrictAndMenu()
        Start()

        Assert.Equal("Payroll Transfers - 05 - SAMPLE UNIFIED SCHOOL DISTRICT", OpeningCaption)
        Assert.Equal("Application initialized", OpeningStatus)
        ' Three levels, groups before files, the "O" node omitted and the empty Utilities group removed.
        Assert.Equal("Transfers(Single Fund Transfers,Cross Fund Transfers,Restricted Single Fund Transfers,Benefit Transfers," &
                     "Merge Transfers(Single Fund Merge,Cross Fund Merge))," &
                     "Reports(Payroll Reports(Transfer Notes,Transfer Listings(Payroll Transfer Listing)))",
                     OnUi(Function() Describe(EntryPoint.MainForm.treeAP.Nodes)))
        ' The single fund may not merge (USERSEC PG0205), so its merge node is locked.
        Assert.Equal("DOCLOCKED", OnUi(Function() EntryPoint.MainForm.treeAP.Nodes(0).Nodes(4).Nodes(0).ImageKey))
        Assert.Equal("DOCOPTIONS", OnUi(Function() EntryPoint.MainForm.treeAP.Nodes(0).Nodes(4).Nodes(1).ImageKey))
        ' Every action but Print Screen waits for a node.
        Assert.Equal({"tsbPrintScreen"}, OnUi(Function() EntryPoint.MainForm.tsMain.Items.OfType(Of ToolStripButton)().Where(Function(b) b.Enabled).Select(Function(b) b.Name).ToArray()))
    End Sub

End Class
