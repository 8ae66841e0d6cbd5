Option Explicit On
Option Strict On

Partial Class VirtualReportForm

#Region "Generated Code"
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'VirtualReportForm
        '
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "VirtualReportForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
