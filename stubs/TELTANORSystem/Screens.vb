' STAND-IN: not the maker's TELTANORSystem library. Status strip, exception log, form printer and
' About box.
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations

Namespace TELTANORNetBase

    ''' <summary>A status strip on a form: status text, progress panel and data-access panel.</summary>
    Public Class TELTANORStatusStripManager

        Private Shared ReadOnly managers As New Dictionary(Of Form, TELTANORStatusStripManager)
        Private ReadOnly holdForm As Form
        Private ReadOnly statusLabel As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}

        Public ReadOnly Property ProgressbarPanel As New ToolStripProgressBar With {.Visible = False}
        Public ReadOnly Property DataAccessModePanel As New ToolStripStatusLabel

        Public Sub New(ByVal form As Form)
            holdForm = form
        End Sub

        Public Sub SetUpStatusStrips(ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean, ByVal b5 As Boolean, ByVal b6 As Boolean, ByVal b7 As Boolean, ByVal b8 As Boolean, ByVal b9 As Boolean, ByVal mode As TELTANORStatusStripMode, ByVal dataMode As DATA_FORM_MODE)
            Dim strip As New StatusStrip
            strip.Items.AddRange(New ToolStripItem() {statusLabel, ProgressbarPanel, DataAccessModePanel})
            holdForm.Controls.Add(strip)
            managers(holdForm) = Me
        End Sub

        Public Sub setProgress(ByVal percent As Integer)
            ProgressbarPanel.Value = Math.Max(0, Math.Min(100, percent))
        End Sub

        ''' <summary>The status text of a form that has a status strip; other forms are left alone.</summary>
        Public Shared Sub setStatusMessage(ByVal form As Form, ByVal message As String)
            Dim manager As TELTANORStatusStripManager = Nothing
            If form IsNot Nothing AndAlso managers.TryGetValue(form, manager) Then manager.statusLabel.Text = message
        End Sub

    End Class

    ''' <summary>Logs exceptions to exceptions.log in the data folder. There is no mail server here.</summary>
    Public NotInheritable Class TELTANORExceptionManager

        Public Shared Function GetExceptionDetail(ByVal ex As Exception) As String
            Return ex.ToString
        End Function

        Public Shared Sub LogException(ByVal ex As Exception, ByVal showIt As Boolean)
            WriteLog("Exception: " & GetExceptionDetail(ex))
        End Sub

        Public Shared Sub EmailException(ByVal ex As Exception)
            WriteLog("Report not mailed (no mail server here): " & ex.Message)
        End Sub

        Private Shared Sub WriteLog(ByVal text As String)
            System.IO.File.AppendAllText(StandInData.DataFile("exceptions.log"), String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}", Now, text, Environment.NewLine))
        End Sub

    End Class

    ''' <summary>No printer here: the form's picture is saved to a file, and the user is told where.</summary>
    Public NotInheritable Class TELTANORFormPrinter

        Public Shared Sub PrintForm(ByVal form As Form, ByVal b1 As Boolean, ByVal b2 As Boolean)
            Dim file As String = Path.Combine(Path.GetTempPath(), String.Format("{0}-{1:yyyyMMddHHmmss}.png", form.Name, Now))
            Using picture As New Bitmap(form.Width, form.Height)
                Using screen As Graphics = Graphics.FromImage(picture)
                    screen.CopyFromScreen(form.Location, Point.Empty, form.Size)
                End Using
                picture.Save(file, Imaging.ImageFormat.Png)
            End Using
            MsgBox("There is no printer here. The form's picture was saved to " & file, MsgBoxStyle.Information, "Print Screen")
        End Sub

    End Class

End Namespace

Namespace GUI.GlobalDialogs

    Public NotInheritable Class TELTANORAbout

        Public Shared Sub LaunchAbout()
            Dim program As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
            MsgBox(TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName & vbCrLf & "Version " & If(program Is Nothing, "", program.GetName.Version.ToString) & vbCrLf & "User " & TELTANORNetBase.TELTANORClass.UserName,
                   MsgBoxStyle.Information, "About " & TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName)
        End Sub

    End Class

End Namespace
