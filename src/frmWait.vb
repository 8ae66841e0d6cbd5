''' <summary>
''' Shown by main while the main form loads; frmMain closes it once it is shown.
''' </summary>
Public Class frmWait

    Public Property WaitMessage() As String
        Get
            Return lblWaitMessage.Text
        End Get
        Set(ByVal value As String)
            lblWaitMessage.Text = value
        End Set
    End Property

End Class
