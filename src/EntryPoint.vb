' Starts the "Payroll Transfers" client. main installs global exception handlers and reads the
' command line. It then registers the socket and XDS callbacks, opens a GL socket through the
' startup object plus separate HR and RF sockets, and requests the district master file and the
' user's settings before it runs frmMain. main waits on the module flags SettingsReceived and
' masterfilesReceived, pumping Application.DoEvents until the XDSCB handlers set them, so those
' flags are what hand control from the requests back to startup. The district handler builds a
' table of districts marked with the user's access and stores it in DistrictRecord.
Imports System.IO
Imports TELTANORSystem
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.GUI
Imports TELTANORSystem.GUI.GlobalDialogs
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.DB

Imports SQAD = TELTANORSystem.Databases.GLDSYS
Imports TELTANORSystem.TELTANORNetBase.QSSXDSProxy

Module EntryPoint

#Region "Global Variable Declarations"

    ''' <summary>
    ''' Shared district data: XDSCB_DoneGettingMF fills GLDistrictDataSet once the district master
    ''' file arrives, before the main form runs.
    ''' </summary>
    Friend DistrictRecord As New DistrictRecords
    Friend IsProcessing As Boolean = False
    Friend GlobalSecurityFlag As String 'Description:This is the reference to the system security flag
    ''' <summary>
    ''' Set only by XDSCB_DoneGettingSettings; main spins on it after requesting settings, so it
    ''' must still be False when the request is sent.
    ''' </summary>
    Public SettingsReceived As Boolean = False
    ''' <summary>
    ''' Set only by XDSCB_DoneGettingMF; main will not reach Application.Run until it is True.
    ''' </summary>
    Private masterfilesReceived As Boolean = False

    Friend TELTANORStartup As New TELTANORStartup 'Description:References to the main application


    ''' <summary>
    ''' Created in main before any socket is opened, then registered as the main form and the
    ''' terminator.
    ''' </summary>
    Friend MainForm As frmMain

    Friend HoldRecords() As String  'Description:This is a global array used to store records.

#End Region

#Region "XDS Variable Declaration"

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on XDSCB_DoneGettingMF and
    ''' XDSCB_DoneGettingSettings bind to this instance; main passes it to RegisterXDSCallBack.
    ''' </summary>
    Friend WithEvents XDSCB As New MyXDSCallBack 'Description:This is the reference to the XDs callback class

#End Region

#Region "GL Socket Variable Declaration"

    Friend GLSocketProxy As TELTANORSocketProxy 'Description:References to the GL receipt database socket
    Friend GLTaskInformation As ServerTaskInfo
    ''' <summary>
    ''' The three GL callback objects are registered in main, while the HR and RF sets are
    ''' registered inside SetupHRSocket and SetupRFSocket just before their sockets are opened.
    ''' </summary>
    Friend WithEvents GLSCB As New MySocketCallBack 'Description:This is the base reference to the first database socket class
    Friend WithEvents GLSTCB As New MyServerTimerCallBack 'Description:This is the first base reference to the server timer object
    Friend WithEvents GLSSCB As New MyServerStatusCallBack  'Description:This is the first base reference to the server status class

#End Region

#Region "HR Socket Variable Declaration"

    Friend HRSocketProxy As TELTANORSocketProxy 'Description:References to the HR employee database socket
    Friend HRTaskInformation As ServerTaskInfo
    Friend WithEvents HRSCB As New MySocketCallBack 'Description:This is the base reference to the first database socket class
    Friend WithEvents HRSTCB As New MyServerTimerCallBack 'Description:This is the first base reference to the server timer object
    Friend WithEvents HRSSCB As New MyServerStatusCallBack  'Description:This is the first base reference to the server status class

#End Region

#Region "RF Socket Variable Declaration"

    Friend RFSocketProxy As TELTANORSocketProxy 'Description:References to the JS database socket
    Friend RFTaskInformation As ServerTaskInfo
    Friend WithEvents RFSCB As New MySocketCallBack 'Description:This is the base reference to the first database socket class
    Friend WithEvents RFSTCB As New MyServerTimerCallBack 'Description:This is the first base reference to the server timer object
    Friend WithEvents RFSSCB As New MyServerStatusCallBack  'Description:This is the first base reference to the server status class

#End Region

#Region "Procedures to Handle Unhandled Exceptions"

    ''' <summary>
    ''' Receives exceptions that the AppDomain reports as unhandled. The exception is logged before
    ''' the user is asked anything, so it is recorded even if every prompt is declined.
    ''' </summary>
    Private Sub TELTANORUnhandledExceptionHandler(ByVal sender As Object, _
    ByVal e As UnhandledExceptionEventArgs)
        Try
            ' ExceptionObject is typed Object; if it is not an Exception, this cast throws and the
            ' outer Catch ends the handler silently.
            Dim theException As Exception = CType(e.ExceptionObject, Exception)
            Dim strDetail As String = TELTANORExceptionManager.GetExceptionDetail(theException)
            Dim strMessage As String = "An exception has occurred in the program. " & vbCrLf & vbCrLf & "Would you like to let TELTANOR know about this?" & vbCrLf & vbCrLf

            TELTANORExceptionManager.LogException(theException, False)

            ' Only a Yes sends the exception by email, and only after that may the user view the
            ' detail text prepared above.
            If MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical) = MsgBoxResult.Yes Then
                TELTANORExceptionManager.EmailException(theException)
                If MsgBox("Would you like to see the exception information?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then
                    strMessage = "Exception Information:" & vbCrLf & vbCrLf & strDetail & vbCrLf
                    MsgBox(strMessage, MsgBoxStyle.Information)
                End If
            End If

            ' End stops the program at once from inside the handler; answering No returns control
            ' to the runtime.
            If MsgBox("Would you like to close the program? (Recommended)", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then End
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Handles exceptions from the Windows Forms message loop. The steps match
    ''' TELTANORUnhandledExceptionHandler, so change both together.
    ''' </summary>
    Private Sub TELTANORThreadExceptionHandler(ByVal sender As Object, _
      ByVal e As System.Threading.ThreadExceptionEventArgs)
        Try
            ' The thread event already supplies a typed Exception, so no cast is needed here,
            ' unlike the AppDomain handler.
            Dim theException As System.Exception = e.Exception
            Dim strDetail As String = TELTANORExceptionManager.GetExceptionDetail(theException)
            Dim strMessage As String = "An exception has occurred in the program. " & vbCrLf & vbCrLf & "Would you like to let TELTANOR know about this?" & vbCrLf & vbCrLf

            TELTANORExceptionManager.LogException(theException, False)

            If MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical) = MsgBoxResult.Yes Then
                TELTANORExceptionManager.EmailException(theException)
                If MsgBox("Would you like to see the exception information?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then
                    strMessage = "Exception Information:" & vbCrLf & vbCrLf & strDetail & vbCrLf
                    MsgBox(strMessage, MsgBoxStyle.Information)
                End If
            End If

            If MsgBox("Would you like to close the program? (Recommended)", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then End
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

#End Region

#Region "Prog Run Time"

#Region "Main"
    'Purpose:       This is the starting of the application.
    '               Depending on the usage of the program,
    '               certain steps may or may not be excuted.
    <System.STAThreadAttribute()> Public Sub main(ByVal cmdArgs() As String)

        'Change the statusbar icon
        UpdateProgressIcon(GetTELTANORIcon("icoPAYROLL24"))

        ' The progress percentages rise through main's steps, from 0 up to 95, before the main
        ' form is shown.
        ShowProgress(ApplicationFriendlyName, "Adding error handling..", 0, True, False, 0)
        'Adding the handler for unhandled exceptions for the current thread
        AddHandler System.AppDomain.CurrentDomain.UnhandledException, _
        AddressOf TELTANORUnhandledExceptionHandler

        'Adding the handler for the winform thread exceptions
        AddHandler System.Windows.Forms.Application.ThreadException, _
         AddressOf TELTANORThreadExceptionHandler

        ShowProgress(ApplicationFriendlyName, "Parse command line..", 5, True, False, 0)
        'CommandLine
        If cmdArgs.Length > 0 Then
            ' The arguments are joined with single spaces and parsed as one string. The dictionary
            ' is replaced only when parsing succeeds; otherwise it keeps whatever it already held.
            If TELTANORCommandLineParser.ParseCmdLineString(Join(cmdArgs, " ")) _
             Then CmdLineDictionary = TELTANORCommandLineParser.GetCmdLineKeyPairs
        Else
            ' With no arguments, PORT and SID come from string resources. The HR and RF socket
            ' setups later read PORT from this dictionary.
            CmdLineDictionary.Add("PORT", GetTELTANORStringRes("PORT"))
            CmdLineDictionary.Add("SID", GetTELTANORStringRes("SID"))
        End If
        ShowProgress(ApplicationFriendlyName, "Register delegates..", 10, True, False, 0)
        'Register callbacks
        RegisterSocketCallBack(GLSCB)
        RegisterXDSCallBack(XDSCB)
        RegisterServerTimerCallBack(GLSTCB)
        RegisterClientServerStatusCallBack(GLSSCB)

        ShowProgress(ApplicationFriendlyName, "Setting up global application information..", 15, True, False, 0)
        TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName = "Payroll Transfers"

        ShowProgress(TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName, "Starting up application..", 20, True, False, 0)
        ' Start-up runs before SetupQCC and before any socket setup below.
        TELTANORStartup.TELTANORStartUp(False, TELTANORNetBase.ApplicationType.AppOnetier, -1)
        ShowProgress(ApplicationFriendlyName, "Settinging up application..", 25, True, False, 0)

        TELTANORStartup.SetupQCC()

        'Locate the QCC(Run only if this is not the login, terminate incoming instances)
        If Application.OpenForms.Count > 0 Then
            AddStatus(1, "Setup communication to TELTANORControlCenter")
        End If

        ShowProgress(ApplicationFriendlyName, "Register main form..", 30, True, False, 0)
        'Create a new main form
        MainForm = New frmMain

        'Register mainform
        TELTANORClass.RegisterMainForm(MainForm)

        'Register terminator
        RegisterTerminator(MainForm)

        ShowProgress(ApplicationFriendlyName, "Connecting to primary database..", 40, True, False, 0)

        'GL socket
        With GLTaskInformation
            ' These task values identify the GL connection and are copied onto the socket proxy
            ' once it exists.
            .Task_App = "GLD" 'v8
            .Task_Module = "PAYXFR"
            .Task_Task = "GENERAL"
        End With

        ' ClientSocket is read only after SetupComms, since it is that call which sets up the GL
        ' connection.
        TELTANORStartup.SetupComms(GLTaskInformation, "QFINANCE", "PAYXFR")
        GLSocketProxy = TELTANORStartup.ClientSocket


        GLSocketProxy.TaskInfo = GLTaskInformation
        'Getting application dates from the GL server
        GetAppDates()

        ShowProgress(ApplicationFriendlyName, "Connecting to secondary database..", 65, True, False, 0)
        ' HR and RF setup each swallow their own exceptions, so startup goes on even if a
        ' secondary socket fails to open.
        SetupHRSocket()
        SetupRFSocket()

        ShowProgress(ApplicationFriendlyName, "Requesting Mastefiles from XDS..", 70, True, False, 0)
        'Load Master Files
        LoadMasterFiles()

        ShowProgress(ApplicationFriendlyName, "Requesting settings to XDS..", 85, True, False, 0)
        'Get settings from XDS
        TELTANORStartup.GetSettings(TELTANORClass.UserName, "GLD", "QSSNETPYXFR", "GENERAL", Nothing, False, False)
        ' No time limit applies: the loop ends only when XDSCB_DoneGettingSettings sets the flag.
        ' DoEvents keeps window messages processed meanwhile.
        While Not SettingsReceived
            Application.DoEvents()
        End While

        Application.DoEvents()

        ShowProgress(ApplicationFriendlyName, "Received Settings..", 95, True, False, 0)

        frmWait.WaitMessage = "Loading main form, please wait..."

        Try
            ' The wait form is optional; any error while showing it is swallowed and startup
            ' continues.
            If Not frmWait.Visible Then frmWait.Show()
        Catch ex As Exception

        End Try

        ' The master files were requested before the settings, so this flag may already be True
        ' and the loop may not run at all.
        While Not masterfilesReceived
            ' Masterfile and Setting Handlers...
            Application.DoEvents()
        End While

        'run the task if from a shortcut file
        If ExternalReportRequestManager.ProcessExternalReportRequest(cmdArgs) Then Exit Sub

        ' Blocks until MainForm closes; this is skipped when an external report request was
        ' handled and main returned just above.
        Application.Run(MainForm)

        'Everything worked
    End Sub

#End Region

#Region "Show About"
    Friend Sub ShowAbout()
        Try
            TELTANORAbout.LaunchAbout()

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Server Response"
    ''' <summary>
    ''' BooToCheckFor is ByRef, so a flag field passed here is re-read on each pass and the loop
    ''' sees a handler's change. For example, ServerResponse(SettingsReceived) returns once that
    ''' field turns True. The result is always True, because the function only returns after the
    ''' flag is set.
    ''' </summary>
    Friend Function ServerResponse(ByRef BooToCheckFor As Boolean) As Boolean
        While Not BooToCheckFor
            Application.DoEvents()
        End While
        Return True
    End Function
#End Region

#End Region

#Region "Program built Procedures"

#Region "Load Master Files"
    Private Sub LoadMasterFiles()
        ' The district master file is added with a single-space argument, and GetRequestedMF then
        ' asks for it. main relies on XDSCB_DoneGettingMF, which sets masterfilesReceived, to
        ' continue.
        QSSXDSProxy.ADDMF("GLDSYS.DISTRICT", " ")
        QSSXDSProxy.GetRequestedMF()

    End Sub
#End Region

#Region "Get App Dates"
    Friend Sub GetAppDates()

    End Sub
#End Region

#End Region

#Region "GL Receipt Database Socket Procedures"

    Public Sub ProcessGLServerCommands(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)
        'check what function invoke this procedure and process the information sent back
        Select Case MH.strCmd
            ' Only command "36" is handled; any other strCmd passes through without effect.
            Case "36"
                ProcessMiscUtilities(MH, strInfo)
        End Select
    End Sub

    Public Sub ProcessMiscUtilities(ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String)

    End Sub

#End Region

#Region "XDS Events"

    Private Sub XDSCB_DoneGettingMF(ByVal sender As Object) Handles XDSCB.DoneGettingMF

        'Local Variable Declaration
        Dim Parms As New Dictionary(Of String, Object)

        'GL district
        Parms.Clear()
        ' The same Parms dictionary is given to SetupMF and later to SelectionParms, so the
        ' master-file setup and the table query use the same key fields, "No" and "YrNo".
        Parms.Add("KeyFieldsNET", QSSXDSProxy.SetListDisplay("No", 1, 2, "", "00", "YrNo", 1, 2, "", "00", "", 0, 0, "", "", "", 0, 0, "", ""))
        QSSXDSProxy.SetupMF("GLDSYS.DISTRICT", "DISTRICT2", Parms, "No", "No", "Yes", "YrNo", "No", "Yes", "NO VALUE!", "Yes", "Yes", "NO VALUE!", "")

        Dim SQADSOS As New SettingsMFDataTable()
        With SQADSOS
            .SelectionParms = Parms
            ' The DISTRICT instance supplies the record type for ReturnMFAsDataTable;
            ' ServerDataType is taken from the GL socket, so the GL socket must exist before this
            ' event.
            .targetObject = New SQAD.DISTRICT(Nothing)
            .ServerDataType = GLSocketProxy.ServerDataType
            .CreateDisplayColumn = False
            ' Only No and YrNo become columns. Because ReturnTheObject is True, each row also
            ' carries its source object in a "DataObject" column.
            .FieldsToBeIncluded = New String() {"No", "YrNo"}
            .ReturnTheObject = True
            .ReturnObjectColumnName = "DataObject"
            .Sorted = False
        End With
        Dim datSQAD As DataTable = ReturnMFAsDataTable(SQADSOS)

        Try
            ' "Access" starts as DBNull in every row and is set to "Y" only where the user has
            ' district access. For a row with No "12", CInt gives 12 and HasAccess(12) decides
            ' between "Y" and DBNull.
            datSQAD.Columns.Add("Access", Type.GetType("System.String"))
            For Each foundRow As DataRow In datSQAD.Rows
                ' A row whose No cannot be converted or checked raises here and is caught per row,
                ' so that row keeps no access and the loop moves to the next row.
                Try
                    If UserSecurityManager.USERSEC_CHGDIS.HasAccess(CInt(foundRow("No"))) Then
                        foundRow("Access") = "Y"

                    End If

                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception

        End Try

        ' The table is stored even if adding the column or the access loop failed.
        DistrictRecord.GLDistrictDataSet = datSQAD

        ' Setting this flag releases main's second wait loop. It is set only after DistrictRecord
        ' is filled, so main never proceeds with the district data unset.
        masterfilesReceived = True
        Application.DoEvents()

    End Sub

#End Region

#Region "XDS Settings Events"

    Private Sub XDSCB_DoneGettingSettings(ByVal sender As Object, ByVal settingsEntry() As TELTANORNetBase.QSSXDSProxy.SettingsEntryNET) Handles XDSCB.DoneGettingSettings
        ' The settings entries are not read here; only the arrival flag is raised.
        SettingsReceived = True
    End Sub

#End Region

#Region "GL Socket Events"

    Private Sub GLSCB_NotifyProcessCommand(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus) Handles GLSCB.NotifyProcessCommand

    End Sub

#End Region

#Region "HR Database Socket Procedures"

    Private Sub SetupHRSocket()
        Dim strNetConfigServer As String
        Dim strNetConfigPort As String
        Dim strServer As String
        Dim strApp As String
        Dim strMod As String
        Dim strTask As String

        ' The HR callbacks are registered before the socket is created, and HRSCB is also passed
        ' to GetAdditionalSocket.
        RegisterSocketCallBack(HRSCB)
        RegisterServerTimerCallBack(HRSTCB)
        RegisterClientServerStatusCallBack(HRSSCB)

        ' The port and server are looked up by module name, passing the command-line PORT entry
        ' and the current server as the third argument.
        strNetConfigPort = TELTANORClass.GetServerPortFromModuleName("QPERSONNEL", "EMPMAINT", CmdLineDictionary.Item("PORT"))
        strNetConfigServer = TELTANORClass.GetServerIPFromModuleName("QPERSONNEL", "EMPMAINT", TELTANORClass.Server)

        strServer = strNetConfigServer
        strApp = "HRE"
        strMod = "HRPPMN"
        strTask = "GENERAL"

        Dim SocketTaskInfo As New ServerTaskInfo(strApp, strMod, strTask)

        Try
            ' The socket is opened with task module HRPPMN; the TaskInfo assigned just after
            ' replaces it with HRELSX for the requests that follow.
            HRSocketProxy = TELTANORSocketProxy.GetAdditionalSocket("EMPSOCKET", SocketTaskInfo, strServer, strNetConfigPort, HRSCB)

            strMod = "HRELSX"
            HRTaskInformation = New ServerTaskInfo(strApp, strMod, strTask)
            ' If opening the socket throws, this line is never reached and HRSocketProxy and
            ' HRTaskInformation keep their previous values.
            HRSocketProxy.TaskInfo = HRTaskInformation

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "HR socket Event"

    Private Sub HRSCB_NotifyErrorInfo(ByVal sender As Object, ByRef lngErrorNum As Integer, ByVal strErrorInformation As String) Handles HRSCB.NotifyErrorInfo

    End Sub

    Private Sub HRSCB_NotifyProcessCommand(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus) Handles HRSCB.NotifyProcessCommand

    End Sub

    Private Sub HRSCB_NotifyReceiveComplete(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus) Handles HRSCB.NotifyReceiveComplete

    End Sub

    Private Sub HRSCB_NotifyServerTimeout(ByVal sender As Object) Handles HRSCB.NotifyServerTimeout

    End Sub

#End Region

#Region "RF Database Socket Procedures"

    Private Sub SetupRFSocket()
        Dim strNetConfigServer As String
        Dim strNetConfigPort As String
        Dim strServer As String
        Dim strApp As String
        Dim strMod As String
        Dim strTask As String

        RegisterSocketCallBack(RFSCB)
        RegisterServerTimerCallBack(RFSTCB)
        RegisterClientServerStatusCallBack(RFSSCB)

        ' Port and server lookups use module JOBMENU under QSYSTEM, with the command-line PORT and
        ' current server passed the same way as for HR.
        strNetConfigPort = TELTANORClass.GetServerPortFromModuleName("QSYSTEM", "JOBMENU", CmdLineDictionary.Item("PORT"))
        strNetConfigServer = TELTANORClass.GetServerIPFromModuleName("QSYSTEM", "JOBMENU", TELTANORClass.Server)

        strServer = strNetConfigServer
        strApp = "QCC"
        strMod = "QJS"
        strTask = "GENERAL"

        Dim SocketTaskInfo As New ServerTaskInfo(strApp, strMod, strTask)

        Try
            ' Opened under the name "RFSOCKET", separate from the HR socket's "EMPSOCKET".
            RFSocketProxy = TELTANORSocketProxy.GetAdditionalSocket("RFSOCKET", SocketTaskInfo, strServer, strNetConfigPort, RFSCB)

            ' Unlike HR, the module stays QJS, so the TaskInfo assigned after opening carries the
            ' same App, Module and Task values the socket was opened with.
            strMod = "QJS"
            RFTaskInformation = New ServerTaskInfo(strApp, strMod, strTask)
            ' As in SetupHRSocket, a failure above leaves RFSocketProxy and RFTaskInformation
            ' unchanged and is swallowed.
            RFSocketProxy.TaskInfo = RFTaskInformation

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "RF Request socket Event"

    Private Sub RFSCB_NotifyErrorInfo(ByVal sender As Object, ByRef lngErrorNum As Integer, ByVal strErrorInformation As String) Handles RFSCB.NotifyErrorInfo

    End Sub

    Private Sub RFSCB_NotifyProcessCommand(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus) Handles RFSCB.NotifyProcessCommand

    End Sub

    Private Sub RFSCB_NotifyReceiveComplete(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus) Handles RFSCB.NotifyReceiveComplete

    End Sub

    Private Sub RFSCB_NotifyServerTimeout(ByVal sender As Object) Handles RFSCB.NotifyServerTimeout

    End Sub

#End Region

End Module
