' Provides an abstract Windows Forms base for report screens that carry a ReportRequest and an
' optional LinkNode, and implements the data-form and terminator interfaces with mostly empty
' overridable hooks. Construction stores the caller, link node and request. ShowForm sets the
' caller and the mode, and the Mode setter calls the abstract SetFormMode so each derived form
' applies that mode. The form's own show and close events are relayed as the interface's DataForm
' events, while resize and show events build the window caption from the link node, the district
' and year, or the request. Shared helpers validate numeric text boxes and, for a numbered series
' of text boxes, either pack the values to the front or check them for duplicates.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.GUI
Imports TELTANORSystem.GUI.Controls
Imports TELTANORSystem.TELTANORNetBase

Partial Public MustInherit Class VirtualReportForm
    Inherits Form
    Implements ITerminator
    Implements IDataForm
    Implements IEquatable(Of VirtualReportForm)

#Region "Events"

    ''' <summary>
    ''' The three DataForm events are raised from the form's own Shown, FormClosing and FormClosed
    ''' handlers below, which pass the original sender and event args straight through.
    ''' </summary>
    Public Shadows Event DataFormShown As IDataForm.DataFormShownEventHandler Implements IDataForm.DataFormShown
    Public Shadows Event DataFormClosing As IDataForm.DataFormClosingEventHandler Implements IDataForm.DataFormClosing
    Public Shadows Event DataFormClosed As IDataForm.DataFormClosedEventHandler Implements IDataForm.DataFormClosed
    Public Event DataObjectDirty As IDataForm.DataObjectDirtyEventHandler Implements IDataForm.DataObjectDirty
    ''' <summary>
    ''' DataObjectChanged is raised whenever CurrReportRequest is set, including during
    ''' construction, before any outside subscriber can have attached.
    ''' </summary>
    Public Event DataObjectChanged As IDataForm.DataObjectChangedEventHandler Implements IDataForm.DataObjectChanged
    Public Event FormModeChanged As IDataForm.FormModeChangedEventHandler Implements IDataForm.FormModeChanged

#End Region

#Region "Virtual Methods"
    ''' <summary>
    ''' Derived forms must supply mode handling and validation; the Mode property setter calls the
    ''' parameterless SetFormMode after storing the new mode.
    ''' </summary>
    Public MustOverride Sub SetFormMode() Implements IDataForm.SetFormMode
    Public MustOverride Sub SetFormMode(mode As TELTANOREnumerations.DATA_FORM_MODE) Implements IDataForm.SetFormMode
    Public MustOverride Function ValidateData() As Boolean Implements IDataForm.ValidateData
    Public MustOverride Function ValidateData(data As Object) As Boolean Implements IDataForm.ValidateData
#End Region

#Region "Class Ctor"

    ''' <summary>
    ''' Chains to the full constructor with the caller, link node and request all set to Nothing.
    ''' </summary>
    Private Sub New()
        Me.New(Nothing, Nothing, Nothing)
    End Sub

    Public Sub New(sender As Object, reportReq As ReportRequest)
        Me.New(sender, Nothing, reportReq)
    End Sub

    ''' <summary>
    ''' Stores the caller, link node and request through their properties, so assigning the request
    ''' raises DataObjectChanged. KeyPreview lets the form's KeyPress handler see keys typed into
    ''' child controls. Any exception here is swallowed, which leaves the properties that follow the
    ''' failing step unset.
    ''' </summary>
    Public Sub New(sender As Object, refNode As LinkNode, reportReq As ReportRequest)
        MyBase.New()

        Try
            Me.KeyPreview = True
            Me.CurrCaller = sender
            Me.CurrReferenceLinkNode = refNode
            Me.CurrReportRequest = reportReq
            If CoreRoutines.IsDevMode Then Return

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "Class Constants"


#End Region

#Region "Private Members"
    ''' <summary>
    ''' _isDirty is read and written only through IsDirty, and _mode only through Mode, whose setter
    ''' also calls SetFormMode.
    ''' </summary>
    Private _isDirty As Boolean = False
    Private _currReferenceLinkNode As LinkNode
    Private _mode As TELTANOREnumerations.DATA_FORM_MODE
    Private _currReportRequest As ReportRequest
    Private _currCaller As Object

#End Region

#Region "Private Member Methods"
    ''' <summary>
    ''' Sets the caption from the link node's trimmed Text, falling back to its trimmed Description;
    ''' with no link node it uses the request's RepName instead. A blank choice leaves the caption
    ''' unchanged: Text of two spaces and Description "Monthly summary" yields "Monthly summary".
    ''' </summary>
    Private Sub DisplayLinkNodeInfo()
        If CurrReferenceLinkNode IsNot Nothing Then
            Dim linkNodeInfo As String = Trim(CurrReferenceLinkNode.Text)
            If Not String.IsNullOrEmpty(linkNodeInfo) Then
                Me.Text = linkNodeInfo
            Else
                linkNodeInfo = Trim(CurrReferenceLinkNode.Description)
                If Not String.IsNullOrEmpty(linkNodeInfo) Then
                    Me.Text = linkNodeInfo
                End If
            End If
        Else
            ' Without a link node the request is the only source, and a missing request leaves the
            ' caption as it is.
            Try
                'this time around
                If CurrReportRequest Is Nothing Then Exit Sub
                Dim nodeInfo As String = CurrReportRequest.RepName
                If Not String.IsNullOrEmpty(nodeInfo) Then
                    Me.Text = nodeInfo
                End If
            Catch ex As Exception
            End Try

        End If

    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' The setter is private, so the caller can change only through the constructor or ShowForm.
    ''' </summary>
    Public Property CurrCaller As Object
        Get
            Return _currCaller
        End Get
        Private Set(value As Object)
            _currCaller = value
        End Set
    End Property

    Public Property CurrReferenceLinkNode As LinkNode
        Get
            Return _currReferenceLinkNode
        End Get
        Set(value As LinkNode)
            _currReferenceLinkNode = value
        End Set
    End Property

    ''' <summary>
    ''' The setter is private, so the request is fixed at construction, and each assignment raises
    ''' DataObjectChanged.
    ''' </summary>
    Public Property CurrReportRequest As ReportRequest
        Get
            Return _currReportRequest
        End Get
        Private Set(value As ReportRequest)
            _currReportRequest = value
            RaiseEvent DataObjectChanged(Me, EventArgs.Empty)
        End Set
    End Property

#End Region

#Region "Methods"

#Region "IDataForm Methods Implementation"

    ''' <summary>
    ''' Shows a critical message box with the reason on its own line, then ends the process with
    ''' exit code 0 once the box is dismissed; nothing after Environment.Exit runs.
    ''' </summary>
    Public Sub TerminateApplication(sender As Object, reason As String) Implements ITerminator.TerminateApplication
        Dim msg As String = String.Format("QSSNETBase is about to terminate this application. {0} The reported cause is:{1}{2}", vbNewLine, vbNewLine, reason)
        MsgBox(msg, MsgBoxStyle.Critical, "Abortive shutdown notice")
        Environment.Exit(0)

    End Sub

    ''' <summary>
    ''' These hooks do nothing here, and derived forms override the ones they need.
    ''' </summary>
    Public Overridable Sub ClearForm() Implements IDataForm.ClearForm
    End Sub

    Public Overridable Sub LoadSettings() Implements IDataForm.LoadSettings
    End Sub

    Public Overridable Sub SaveSettings() Implements IDataForm.SaveSettings
    End Sub

    Public Overridable Sub EnableDisableFields() Implements IDataForm.EnableDisableFields
    End Sub

    Public Overridable Sub SetupIcons() Implements IDataForm.SetupIcons
    End Sub

    ''' <summary>
    ''' Both overloads only close the form, which raises FormClosing and FormClosed and, through the
    ''' handlers below, DataFormClosing and DataFormClosed; the caller argument is ignored.
    ''' </summary>
    Public Overridable Sub CloseForm() Implements IDataForm.CloseForm
        Me.Close()

    End Sub

    Public Overridable Sub CloseForm(caller As Object) Implements IDataForm.CloseForm
        Me.Close()

    End Sub

    ''' <summary>
    ''' Exposes the report request as the form's data object.
    ''' </summary>
    ReadOnly Property CurrDataObject As Object
        Get
            Return CurrReportRequest
        End Get
    End Property

    Public Overridable Sub DisplayData() Implements IDataForm.DisplayData
    End Sub

    Public Overridable Sub DisplayData(data As Object) Implements IDataForm.DisplayData
    End Sub

    Public Overridable Sub DisplayData(data As Object, mode As TELTANOREnumerations.DATA_FORM_MODE) Implements IDataForm.DisplayData
    End Sub

    Public Overridable Sub GetData() Implements IDataForm.GetData
    End Sub

    Public Overridable Sub GetData(parms As Object) Implements IDataForm.GetData
    End Sub


    ''' <summary>
    ''' Returns Nothing, which for the Color structure is Color.Empty, and the setter discards its
    ''' value; derived forms can override both.
    ''' </summary>
    Public Overridable Property HatchColor As Drawing.Color
        Get
            Return Nothing
        End Get
        Set(value As Drawing.Color)
        End Set
    End Property

    ''' <summary>
    ''' Identifies the form by the request's RepName, or returns Nothing when there is no request.
    ''' </summary>
    ReadOnly Property ID As String
        Get
            If CurrReportRequest IsNot Nothing Then
                Return CurrReportRequest.RepName
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Setting this flag raises no event, so derived forms set and read it themselves.
    ''' </summary>
    Property IsDirty As Boolean
        Get
            Return _isDirty
        End Get
        Set(ByVal value As Boolean)
            _isDirty = value
        End Set
    End Property

    Public Property Mode As TELTANOREnumerations.DATA_FORM_MODE
        Get
            Return _mode
        End Get
        Set(ByVal value As TELTANOREnumerations.DATA_FORM_MODE)
            ' The value is stored before SetFormMode is called, so the override reads the new
            ' Mode.
            _mode = value
            Me.SetFormMode()

        End Set
    End Property

    ''' <summary>
    ''' The base save reports success without doing anything.
    ''' </summary>
    Public Overridable Function SaveData() As Boolean Implements IDataForm.SaveData
        Return True
    End Function

    Public Overridable Function SaveData(data As Object) As Boolean Implements IDataForm.SaveData
        Return True

    End Function

    Public Overridable Overloads Sub ShowForm(caller As Object) Implements IDataForm.ShowForm
        ' Without an explicit mode, the form opens in DFM_ADD.
        Me.ShowForm(caller, TELTANOREnumerations.DATA_FORM_MODE.DFM_ADD)

    End Sub

    Public Overridable Overloads Sub ShowForm(caller As Object, mode As TELTANOREnumerations.DATA_FORM_MODE) Implements IDataForm.ShowForm
        ' The mode is set before Show, so SetFormMode runs before the Load and Shown handlers.
        ' When the caller is a Form, the new form is shown owned by it; otherwise, including when
        ' the caller is Nothing, it is shown unowned.
        Me.CurrCaller = caller
        Me.Mode = mode

        Dim frm As Form = TryCast(caller, Form)
        If frm Is Nothing Then
            Me.Show()
        Else
            Me.Show(frm)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Two report forms are equal when their requests compare equal through the = operator that
    ''' ReportRequest defines, which Option Strict requires for this comparison; other must not be
    ''' Nothing.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As VirtualReportForm) As Boolean Implements IEquatable(Of VirtualReportForm).Equals
        Return Me.CurrReportRequest = other.CurrReportRequest
    End Function

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Relays the close events as the interface events with the same sender and arguments.
    ''' </summary>
    Private Sub VirtualReportForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent DataFormClosed(sender, e)
    End Sub


    Private Sub VirtualReportForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RaiseEvent DataFormClosing(sender, e)
    End Sub

    ''' <summary>
    ''' With KeyPreview on, each key press in the form or in any of its controls reaches this
    ''' handler, which passes the form to SetFormDisplayStatus.
    ''' </summary>
    Private Sub VirtualReportForm_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Call SetFormDisplayStatus(Me, Nothing)
    End Sub


    ''' <summary>
    ''' A derived override runs in place of this body, so it should call the base method to keep the
    ''' manual start position.
    ''' </summary>
    Protected Friend Overridable Sub VirtualReportForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.StartPosition = FormStartPosition.Manual
    End Sub

    ''' <summary>
    ''' Dispatches on the current WindowState: the maximized and normal states rebuild the caption
    ''' with district details, while the minimized state uses the shorter link node or request
    ''' caption.
    ''' </summary>
    Private Sub VirtualReportForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Maximized Then
            OnFormMaximized(sender, e)
        ElseIf Me.WindowState = FormWindowState.Minimized Then
            OnFormMinimized(sender, e)
        Else
            OnFormNormalized(sender, e)
        End If

    End Sub
    ''' <summary>
    ''' Runs when the form first appears: it closes the progress indicator, applies the caption for
    ''' the current window state, then hands DisplayReportInfo the trimmed link node Text, else its
    ''' Description, else the request's RepDescription.
    ''' </summary>
    Private Sub VirtualReportForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            TELTANORGlobal.CloseProgress()

            Call VirtualReportForm_Resize(sender, e)
            If Me.CurrReferenceLinkNode IsNot Nothing Then
                Dim strReportInfo As String = Trim(Me.CurrReferenceLinkNode.Text)
                If Not String.IsNullOrEmpty(strReportInfo) Then
                    Me.DisplayReportInfo(strReportInfo)
                Else
                    strReportInfo = Trim(Me.CurrReferenceLinkNode.Description)
                    If Not String.IsNullOrEmpty(strReportInfo) Then
                        Me.DisplayReportInfo(strReportInfo)
                    End If

                End If

            Else
                ' This branch runs only when there is no link node; if the request is also Nothing
                ' this line throws, the catch swallows the exception, and no report info is shown.
                Dim strReportInfo As String = Trim(Me.CurrReportRequest.RepDescription)
                If Not String.IsNullOrEmpty(strReportInfo) Then
                    Me.DisplayReportInfo(strReportInfo)
                End If
            End If

        Catch ex As Exception

        End Try
        ' Raised outside the Try so subscribers learn of the show even when the caption or report
        ' info setup failed.
        RaiseEvent DataFormShown(sender, e)

    End Sub

    ''' <summary>
    ''' An empty hook that receives the chosen report description; derived forms override it to
    ''' display that text.
    ''' </summary>
    Public Overridable Sub DisplayReportInfo(str As String)

    End Sub

    Public Overridable Sub OnFormMinimized(sender As Object, e As EventArgs)
        Call Me.DisplayLinkNodeInfo()
    End Sub

    ''' <summary>
    ''' Builds the caption from the link node's Text and the district display text for the main
    ''' form's current district and year. If that throws, for instance when there is no link node, a
    ''' fixed fallback caption is set instead, and a failure there is also ignored.
    ''' </summary>
    Public Overridable Sub OnFormMaximized(sender As Object, e As EventArgs)
        Try
            Dim distText As String = EntryPoint.DistrictRecord.DisplayDistrict(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear)
            CoreRoutines.SetupFormCaption(Me, Me.CurrReferenceLinkNode.Text, distText, "TELTANOR/OASIS")
        Catch ex As Exception
            Try
                CoreRoutines.SetupFormCaption(Me, "Payroll Transfers", "", Space(10))
            Catch exc As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same caption logic, with the same fallback, as the maximized case.
    ''' </summary>
    Public Overridable Sub OnFormNormalized(sender As Object, e As EventArgs)
        Try
            Dim distText As String = EntryPoint.DistrictRecord.DisplayDistrict(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear)
            CoreRoutines.SetupFormCaption(Me, Me.CurrReferenceLinkNode.Text, distText, "TELTANOR/OASIS")
        Catch ex As Exception
            Try
                CoreRoutines.SetupFormCaption(Me, "Payroll Transfers", "", Space(10))
            Catch exc As Exception
            End Try
        End Try

    End Sub

#End Region

#Region "Static Methods"
    ''' <summary>
    ''' Rewrites a TELTANORTextBox's text in place: empty or non-numeric text clears the box, and
    ''' numeric text is reformatted by GetFormattedNumericValue with length as the width limit.
    ''' Plain numeric boxes get zero decimal places, and any other content spec uses the box's
    ''' MoneyPrecision. The sender and e parameters let it be wired to control events, and a sender
    ''' of any other type is ignored.
    ''' </summary>
    Public Shared Sub ValidateNumericValues(sender As Object, e As EventArgs, length As Integer)
        'Most certainly text boxes clone
        Dim txtBox As TELTANORTextBox =
                TryCast(sender, TELTANORTextBox)
        If txtBox Is Nothing Then Exit Sub

        Dim val As String = txtBox.Text
        If String.IsNullOrEmpty(val) Then
            txtBox.Clear()
        Else
            ' Text that IsNumeric rejects is discarded without any message.
            If Not IsNumeric(val) Then
                txtBox.Clear()
            Else
                If txtBox.ContentSpec =
                        TELTANOREnumerations.TELTANORTextSpec.QTS_NUMERIC Then
                    val = GetFormattedNumericValue(val, 0, length, False)
                Else
                    val = GetFormattedNumericValue(val, txtBox.MoneyPrecision, length, False)
                End If
                txtBox.Text = val
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches the standard event handler signature and uses the box's MaxLength as the length
    ''' limit.
    ''' </summary>
    Public Shared Sub ValidateNumericValues(sender As Object, e As EventArgs)
        'Most certainly text boxes clone
        Dim txtBox As TELTANORTextBox =
                TryCast(sender, TELTANORTextBox)
        If txtBox Is Nothing Then Exit Sub

        ValidateNumericValues(txtBox, e, txtBox.MaxLength)
    End Sub

    ''' <summary>
    ''' Moves the non-blank values of a numbered series of text boxes to the front, keeping their
    ''' order and blanking the rest. The series is found by cutting firstTextBox's name after its
    ''' last underscore and appending 1 through noOfTextBoxesInSeries, so Code_3 gives Code_1,
    ''' Code_2 and so on. For four boxes holding A, blank, B, blank, the values collected are A, B,
    ''' Nothing, Nothing, and the boxes end as A, B, empty, empty.
    ''' </summary>
    Public Shared Sub ShuffleCodes(grp As GroupBox, firstTextBox As TELTANORTextBox, noOfTextBoxesInSeries As Integer)
        ' The Static flag persists across calls of this overload only. It stops re-entry while
        ' this method writes Text, for example from a TextChanged handler that calls it again.
        Static inProgress As Boolean = False
        If inProgress Then Return

        If grp Is Nothing Then Exit Sub
        If grp.Controls Is Nothing Then Exit Sub
        Dim lastIndx As Integer
        inProgress = True
        Try
            Dim i As Integer = 1
            Dim tb As TELTANORTextBox = Nothing
            Dim strTB As String = firstTextBox.Name
            ' With no underscore, offset is -1 and the prefix becomes empty, so boxes named 1, 2
            ' and so on are looked up.
            Dim offset As Integer = strTB.LastIndexOf("_")
            strTB = strTB.Substring(0, offset + 1)
            Dim strTBVals(noOfTextBoxesInSeries - 1) As String
            Dim j As Integer = 0
            ' A box missing from the container yields Nothing and throws here, in the reading
            ' pass, so nothing is written; the exception is swallowed.
            For i = 1 To noOfTextBoxesInSeries
                tb = DirectCast(grp.Controls(strTB & i.ToString),
                                TELTANORTextBox)
                ' A value counts as blank after trimming, but the untrimmed text is what gets
                ' kept.
                Dim s As String = Trim(tb.Text)
                If String.IsNullOrEmpty(s) Then
                    Continue For
                End If

                strTBVals(j) = tb.Text
                j += 1

            Next i

            lastIndx = 0
            For i = 1 To noOfTextBoxesInSeries
                tb = DirectCast(grp.Controls(strTB & i.ToString),
                                TELTANORTextBox)
                ' Slots past the collected count hold Nothing, which empties the trailing boxes.
                tb.Text = strTBVals(i - 1)
                If lastIndx > 0 Then Continue For
                If String.IsNullOrEmpty(Trim(tb.Text)) Then
                    lastIndx = i
                End If

            Next i
        Catch ex As Exception

        Finally
            inProgress = False
        End Try

    End Sub

    ''' <summary>
    ''' The panel version of the same packing, with its own re-entry flag.
    ''' </summary>
    Public Shared Sub ShuffleCodes(pnl As TELTANORPanel, firstTextBox As TELTANORTextBox, noOfTextBoxesInSeries As Integer)
        Static inProgress As Boolean = False
        If inProgress Then Return

        If pnl Is Nothing Then Exit Sub
        If pnl.Controls Is Nothing Then Exit Sub
        Dim lastIndx As Integer
        inProgress = True
        Try
            Dim i As Integer = 1
            Dim strTB As String = firstTextBox.Name
            Dim offset As Integer = strTB.LastIndexOf("_")
            strTB = strTB.Substring(0, offset + 1)
            Dim strTBVals(noOfTextBoxesInSeries - 1) As String
            Dim j As Integer = 0
            For i = 1 To noOfTextBoxesInSeries
                Dim tb As TELTANORTextBox = CType(pnl.Controls(strTB & i.ToString), TELTANORTextBox)

                Dim s As String = Trim(tb.Text)
                If String.IsNullOrEmpty(s) Then
                    Continue For
                End If

                strTBVals(j) = tb.Text
                j += 1

            Next i

            lastIndx = 0
            For i = 1 To noOfTextBoxesInSeries
                Dim tb As TELTANORTextBox = CType(pnl.Controls(strTB & i.ToString), TELTANORTextBox)
                tb.Text = strTBVals(i - 1)
                If lastIndx > 0 Then Continue For
                If String.IsNullOrEmpty(Trim(tb.Text)) Then
                    lastIndx = i
                End If

            Next i
        Catch ex As Exception

        Finally
            inProgress = False
        End Try

    End Sub

    ''' <summary>
    ''' The same packing, with the series prefix taken from a box name string instead of a control.
    ''' </summary>
    Public Shared Sub ShuffleCodes(grp As GroupBox, name As String, noOfTextBoxesInSeries As Integer)
        Static inProgress As Boolean = False
        If inProgress Then Return

        If grp Is Nothing Then Exit Sub
        If grp.Controls Is Nothing Then Exit Sub
        Dim lastIndx As Integer
        inProgress = True
        Try
            Dim tb As TELTANORTextBox = Nothing
            Dim strTB As String = name
            Dim offset As Integer = strTB.LastIndexOf("_")
            strTB = strTB.Substring(0, offset + 1)
            Dim strTBVals(noOfTextBoxesInSeries - 1) As String
            Dim j As Integer = 0
            For i As Integer = 1 To noOfTextBoxesInSeries
                tb = DirectCast(grp.Controls(strTB & i.ToString),
                                TELTANORTextBox)
                Dim s As String = Trim(tb.Text)
                If String.IsNullOrEmpty(s) Then
                    Continue For
                End If

                strTBVals(j) = tb.Text
                j += 1

            Next i

            lastIndx = 0
            For i As Integer = 1 To noOfTextBoxesInSeries
                tb = DirectCast(grp.Controls(strTB & i.ToString),
                                TELTANORTextBox)
                tb.Text = strTBVals(i - 1)
                If lastIndx > 0 Then Continue For
                If String.IsNullOrEmpty(Trim(tb.Text)) Then
                    lastIndx = i
                End If

            Next i
        Catch ex As Exception

        Finally
            inProgress = False
        End Try

    End Sub

    ''' <summary>
    ''' The panel version that takes the name string.
    ''' </summary>
    Public Shared Sub ShuffleCodes(pnl As TELTANORPanel, name As String, noOfTextBoxesInSeries As Integer)
        Static inProgress As Boolean = False
        If inProgress Then Return

        If pnl Is Nothing Then Exit Sub
        If pnl.Controls Is Nothing Then Exit Sub
        Dim lastIndx As Integer
        inProgress = True
        Try
            Dim i As Integer = 1
            Dim strTB As String = name
            Dim offset As Integer = strTB.LastIndexOf("_")
            strTB = strTB.Substring(0, offset + 1)
            Dim strTBVals(noOfTextBoxesInSeries - 1) As String
            Dim j As Integer = 0
            For i = 1 To noOfTextBoxesInSeries
                Dim tb As TELTANORTextBox = CType(pnl.Controls(strTB & i.ToString), TELTANORTextBox)

                Dim s As String = Trim(tb.Text)
                If String.IsNullOrEmpty(s) Then
                    Continue For
                End If

                strTBVals(j) = tb.Text
                j += 1

            Next i

            lastIndx = 0
            For i = 1 To noOfTextBoxesInSeries
                Dim tb As TELTANORTextBox = CType(pnl.Controls(strTB & i.ToString), TELTANORTextBox)
                tb.Text = strTBVals(i - 1)
                If lastIndx > 0 Then Continue For
                If String.IsNullOrEmpty(Trim(tb.Text)) Then
                    lastIndx = i
                End If

            Next i
        Catch ex As Exception

        Finally
            inProgress = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns True at the first box whose trimmed value equals an earlier box's value, and moves
    ''' focus to that later box; blank boxes are skipped. The comparison is exact and
    ''' case-sensitive, so " 12" and "12" match but "ab" and "AB" do not. Any failure, such as a
    ''' missing box, returns False.
    ''' </summary>
    Public Shared Function CheckDuplicateCodes(grp As GroupBox, firstTextBox As TELTANORTextBox, noOfTextBoxesInSeries As Integer) As Boolean
        If grp Is Nothing Then Return False
        If grp.Controls Is Nothing Then Return False

        Try
            Dim strTB As String = firstTextBox.Name
            Dim offset As Integer = strTB.LastIndexOf("_")
            strTB = strTB.Substring(0, offset + 1)

            Dim strExistingValues() As String = Nothing
            Dim itemCount As Integer = 0

            For i As Integer = 1 To noOfTextBoxesInSeries
                Dim tb As TELTANORTextBox = DirectCast(grp.Controls(strTB & i.ToString), TELTANORTextBox)
                Dim s As String = Trim(tb.Text)
                If String.IsNullOrEmpty(s) Then Continue For

                If strExistingValues IsNot Nothing Then
                    If Not Array.IndexOf(strExistingValues, s) < 0 Then
                        Try
                            ' A focus failure is ignored so the duplicate is still reported.
                            tb.Focus()
                        Catch exF As Exception
                        End Try

                        Return True
                    End If
                End If

                ' The array grows by one element for each distinct value, so its length always
                ' equals the number of values seen so far.
                ReDim Preserve strExistingValues(itemCount)
                strExistingValues(itemCount) = s
                itemCount += 1

            Next i
        Catch ex As Exception

        Finally
        End Try

        Return False

    End Function

    ''' <summary>
    ''' The panel version of the same duplicate check.
    ''' </summary>
    Public Shared Function CheckDuplicateCodes(pnl As TELTANORPanel, firstTextBox As TELTANORTextBox, noOfTextBoxesInSeries As Integer) As Boolean
        If pnl Is Nothing Then Return False
        If pnl.Controls Is Nothing Then Return False

        Try
            Dim strTB As String = firstTextBox.Name
            Dim offset As Integer = strTB.LastIndexOf("_")
            strTB = strTB.Substring(0, offset + 1)

            Dim strExistingValues() As String = Nothing
            Dim itemCount As Integer = 0

            For i As Integer = 1 To noOfTextBoxesInSeries
                Dim tb As TELTANORTextBox = DirectCast(pnl.Controls(strTB & i.ToString), TELTANORTextBox)
                Dim s As String = Trim(tb.Text)
                If String.IsNullOrEmpty(s) Then Continue For

                If strExistingValues IsNot Nothing Then
                    If Not Array.IndexOf(strExistingValues, s) < 0 Then
                        Try
                            tb.Focus()
                        Catch exF As Exception
                        End Try

                        Return True
                    End If
                End If

                ReDim Preserve strExistingValues(itemCount)
                strExistingValues(itemCount) = s
                itemCount += 1

            Next i
        Catch ex As Exception

        Finally
        End Try

        Return False

    End Function

#End Region


End Class
