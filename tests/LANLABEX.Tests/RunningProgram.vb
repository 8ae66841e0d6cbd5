Imports System.Threading
Imports LANLABEX

''' <summary>
''' Starts the program once for the whole test run, the way a user does: EntryPoint.main on its own
''' UI thread, on a fresh copy of the sample data. The main window is never closed, because its
''' FormClosed ends the process.
''' </summary>
Public Module RunningProgram

    Public DataFolder As String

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
        End SyncLock
    End Sub

    ''' <summary>The main window has been shown: frmMain_Shown closed the wait form.</summary>
    Private Function Shown() As Boolean
        Return EntryPoint.MainForm.Visible AndAlso Not Application.OpenForms.OfType(Of frmWait)().Any()
    End Function

    ''' <summary>Runs the function on the program's UI thread.</summary>
    Public Function OnUi(Of T)(ByVal work As Func(Of T)) As T
        Return CType(EntryPoint.MainForm.Invoke(work), T)
    End Function

    ''' <summary>The text of the main window's status bar.</summary>
    Public Function StatusText() As String
        Return OnUi(Function() EntryPoint.MainForm.Controls.OfType(Of StatusStrip)().First().Items(0).Text)
    End Function

End Module
