<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTP0100
    Inherits VirtualReportForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblReportInfo = New System.Windows.Forms.Label()
        Me.btnSubmit = New System.Windows.Forms.Button()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblReportInfo
        '
        Me.lblReportInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblReportInfo.Location = New System.Drawing.Point(12, 12)
        Me.lblReportInfo.Name = "lblReportInfo"
        Me.lblReportInfo.Size = New System.Drawing.Size(376, 40)
        '
        'btnSubmit
        '
        Me.btnSubmit.Location = New System.Drawing.Point(12, 60)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(100, 26)
        Me.btnSubmit.Text = "Submit"
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(12, 96)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(376, 40)
        '
        'frmTP0100
        '
        Me.ClientSize = New System.Drawing.Size(400, 170)
        Me.Controls.Add(Me.lblReportInfo)
        Me.Controls.Add(Me.btnSubmit)
        Me.Controls.Add(Me.lblResult)
        Me.Name = "frmTP0100"
        Me.Text = "TP0100"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblReportInfo As System.Windows.Forms.Label
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents lblResult As System.Windows.Forms.Label

End Class
