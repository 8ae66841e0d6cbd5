' STAND-IN: not the maker's TELTANORSystem library. Global application state: the registered
' callbacks, the command line, the progress window and status log, icons and string resources.
Namespace TELTANORNetBase

    Public Module TELTANORGlobal

        Public ApplicationFriendlyName As String = ""
        Public CmdLineDictionary As New Dictionary(Of String, String)

        Friend SocketCallBack As ISocketCallback
        Friend StatusCallBack As IServerStatus
        Friend TimerCallBack As IServerTimerCallBack
        Friend XDSCallBack As IXDSCallBack
        Friend Terminator As ITerminator

        Private ReadOnly statusLog As New List(Of String)
        Private progressWindow As Form
        Private progressBar As ProgressBar
        Private progressLabel As Label
        Private progressIcon As Icon
        Private blankIcon As Icon

        Public ReadOnly Property GlobalWriteAccess As Boolean
            Get
                Return StandInData.Config("WriteAccess", "N").ToUpper = "Y"
            End Get
        End Property

        Public Sub RegisterSocketCallBack(ByVal callBack As ISocketCallback)
            SocketCallBack = callBack
        End Sub

        Public Sub RegisterClientServerStatusCallBack(ByVal callBack As IServerStatus)
            StatusCallBack = callBack
        End Sub

        Public Sub RegisterServerTimerCallBack(ByVal callBack As IServerTimerCallBack)
            TimerCallBack = callBack
        End Sub

        Public Sub RegisterXDSCallBack(ByVal callBack As IXDSCallBack)
            XDSCallBack = callBack
        End Sub

        Public Sub RegisterTerminator(ByVal theTerminator As ITerminator)
            Terminator = theTerminator
        End Sub

        ''' <summary>A string resource: the line "Res.NAME=value" of config.txt.</summary>
        Public Function GetTELTANORStringRes(ByVal name As String) As String
            Return StandInData.Config("Res." & name)
        End Function

        ''' <summary>Every icon is the same blank placeholder.</summary>
        Public Function GetTELTANORIcon(ByVal name As String) As Icon
            If blankIcon Is Nothing Then
                Using picture As New Bitmap(24, 24)
                    blankIcon = Icon.FromHandle(picture.GetHicon())
                End Using
            End If
            Return blankIcon
        End Function

        Public Sub UpdateProgressIcon(ByVal theIcon As Icon)
            progressIcon = theIcon
        End Sub

        Public Sub AddStatus(ByVal level As Integer, ByVal message As String)
            statusLog.Add(String.Format("{0:HH:mm:ss} [{1}] {2}", Now, level, message))
        End Sub

        ''' <summary>Shows the progress window and logs the step.</summary>
        Public Sub ShowProgress(ByVal title As String, ByVal message As String, ByVal percent As Integer, ByVal showIt As Boolean, ByVal cancel As Boolean, ByVal level As Integer)
            AddStatus(level, message)
            If Not showIt Then Return
            If progressWindow Is Nothing OrElse progressWindow.IsDisposed Then
                progressWindow = New Form With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .StartPosition = FormStartPosition.CenterScreen, .Size = New Size(360, 100), .ShowInTaskbar = False}
                progressLabel = New Label With {.Dock = DockStyle.Top, .Height = 30}
                progressBar = New ProgressBar With {.Dock = DockStyle.Bottom}
                progressWindow.Controls.Add(progressLabel)
                progressWindow.Controls.Add(progressBar)
                If progressIcon IsNot Nothing Then progressWindow.Icon = progressIcon
            End If
            progressWindow.Text = title
            progressLabel.Text = message
            progressBar.Value = Math.Max(0, Math.Min(100, percent))
            progressWindow.Show()
            Application.DoEvents()
        End Sub

        Public Sub CloseProgress()
            If progressWindow IsNot Nothing AndAlso Not progressWindow.IsDisposed Then progressWindow.Hide()
        End Sub

        ''' <summary>The status log in a dialog.</summary>
        Public Sub ShowStatus(ByVal title As String)
            Using dialog As New Form With {.Text = title, .Size = New Size(520, 360), .StartPosition = FormStartPosition.CenterScreen}
                Dim lines As New ListBox With {.Dock = DockStyle.Fill}
                lines.Items.AddRange(statusLog.ToArray)
                dialog.Controls.Add(lines)
                dialog.ShowDialog()
            End Using
        End Sub

    End Module

    ''' <summary>Splits a command line of comma-separated key=value pairs.</summary>
    Public NotInheritable Class TELTANORCommandLineParser

        Private Shared pairs As New Dictionary(Of String, String)

        Public Shared Function ParseCmdLineString(ByVal commandLine As String) As Boolean
            Dim parsed As New Dictionary(Of String, String)
            For Each piece As String In Split(commandLine, ",")
                If piece.Trim = "" Then Continue For
                Dim at As Integer = piece.IndexOf("="c)
                If at <= 0 Then Return False
                parsed(piece.Substring(0, at).Trim) = piece.Substring(at + 1).Trim
            Next
            If parsed.Count = 0 Then Return False
            pairs = parsed
            Return True
        End Function

        Public Shared Function GetCmdLineKeyPairs() As Dictionary(Of String, String)
            Return pairs
        End Function

    End Class

End Namespace
