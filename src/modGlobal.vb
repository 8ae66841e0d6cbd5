Option Explicit On
Imports TELTANORSystem.Databases
Imports TELTANORSystem.GUI.Controls
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.GUI.Controls.TELTANORAccountClass

Module modGlobal


    ''' <summary>
    ''' Until it is loaded, every date is Date.MinValue. The fiscal functions treat 07/01/1901 begin
    ''' and 06/30/1902 end as not loaded.
    ''' </summary>
    Friend APPDateCurFY As AppDatesType

    Friend _SetManualNumber As String = ""
    Friend _ManualNumEntered As Boolean = False
    Friend _Warrant_DataTable As New System.Data.DataTable
    Friend _LastSelectedWarrant As String = ""
    ''' <summary>
    ''' Holds formatted long-account texts, most recent first, with no duplicates. It is module
    ''' level, so every form shares it for the life of the process.
    ''' </summary>
    Private __mruAccounts As New List(Of String)

    Friend Structure AppDatesType
        Dim fy_no As Integer
        Dim App_date As Date
        Dim fy_date_beg As Date
        Dim fy_date_end As Date
    End Structure
    ''' <summary>
    ''' Replaces the table, dropping any earlier rows. Every column is text, so dates and amounts
    ''' keep the form sliced from the record. Column names must match AddWarrantToDataTable.
    ''' </summary>
    Friend Sub SetupDataTableForWarrants()
        Try
            _Warrant_DataTable = New System.Data.DataTable("Warrants")
            Dim dataColumn As System.Data.DataColumn
            dataColumn = New System.Data.DataColumn
            With dataColumn
                .ColumnName = "gWarrant"
                .DataType = System.Type.GetType("System.String")
            End With
            _Warrant_DataTable.Columns.Add(dataColumn)
            dataColumn = New System.Data.DataColumn
            With dataColumn
                .ColumnName = "gDatePaid"
                .DataType = System.Type.GetType("System.String")
            End With
            _Warrant_DataTable.Columns.Add(dataColumn)
            dataColumn = New System.Data.DataColumn
            With dataColumn
                .ColumnName = "gPeriodEnd"
                .DataType = System.Type.GetType("System.String")
            End With
            _Warrant_DataTable.Columns.Add(dataColumn)
            dataColumn = New System.Data.DataColumn
            With dataColumn
                .ColumnName = "gStatus"
                .DataType = System.Type.GetType("System.String")
            End With
            _Warrant_DataTable.Columns.Add(dataColumn)
            dataColumn = New System.Data.DataColumn
            With dataColumn
                .ColumnName = "gAmount"
                .DataType = System.Type.GetType("System.String")
            End With
            _Warrant_DataTable.Columns.Add(dataColumn)
            dataColumn = New System.Data.DataColumn
            With dataColumn
                .ColumnName = "gComment"
                .DataType = System.Type.GetType("System.String")
            End With
            _Warrant_DataTable.Columns.Add(dataColumn)
            _Warrant_DataTable.AcceptChanges()
        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Slices one fixed-width warrant record with 1-based Mid. Warrant is 1-8, date paid 9-18,
    ''' period end 19-28, status 29, amount 30-43 and comment 44-73. Mid does not throw on a short
    ''' record; missing fields come out empty. Any exception, such as the columns not being set up
    ''' yet, leaves the row unadded.
    ''' </summary>
    Friend Sub AddWarrantToDataTable(ByVal pData As String)
        Try
            Dim theDataRow As System.Data.DataRow = _Warrant_DataTable.NewRow
            theDataRow("gWarrant") = Mid(pData, 1, 8).Trim
            theDataRow("gDatePaid") = Mid(pData, 9, 10).Trim
            theDataRow("gPeriodEnd") = Mid(pData, 19, 10).Trim
            theDataRow("gStatus") = Mid(pData, 29, 1).Trim
            theDataRow("gAmount") = Mid(pData, 30, 14).Trim
            theDataRow("gComment") = Mid(pData, 44, 30).Trim
            _Warrant_DataTable.Rows.Add(theDataRow)
        Catch ex As Exception

        End Try
    End Sub

    Friend Function GetObjectPartOfAccountClass(ByVal theAccountClassNumber As String, ByVal theDist As TELTANORSystem.Databases.GLDSYS.DISTRICT) As String

        'if no acct passed or object location not valid for any reason, exit with vbnullstring
        If String.IsNullOrEmpty(theAccountClassNumber.Trim) Then Return Nothing

        Const OJECT As Integer = 1
        Dim startLoc As Integer
        Dim acctLen As Integer
        Dim objectNumber As String = Nothing

        Try

            ' ObjectLoc counts fields from 1, but AcFieldStart and AcFieldLen are indexed from 0,
            ' so 1 is subtracted. AcFieldStart is a 1-based character position, so 1 is subtracted
            ' again for Substring. Example: ObjectLoc 3, AcFieldStart(2)=9, AcFieldLen(2)=4 gives
            ' Substring(8, 4), characters 9 to 12. An account text too short for the field returns
            ' Nothing.
            startLoc = theDist.AcFieldStart(theDist.ObjectLoc - OJECT)
            acctLen = theDist.AcFieldLen(theDist.ObjectLoc - OJECT)
            objectNumber = theAccountClassNumber.Substring(startLoc - OJECT, acctLen)
        Catch ex As Exception
        End Try

        Return objectNumber

    End Function
    Friend Function GetFundPartOfAccountClass(ByVal theAccountClassNumber As String, ByVal theDist As TELTANORSystem.Databases.GLDSYS.DISTRICT) As String

        'if no acct passed or fund location not valid for any reason, exit with vbnullstring
        If String.IsNullOrEmpty(theAccountClassNumber.Trim) Then Return Nothing

        Const FUND As Integer = 1
        Dim startLoc As Integer
        Dim acctLen As Integer
        Dim fundNumber As String = Nothing

        Try

            startLoc = theDist.AcFieldStart(theDist.FundLoc - FUND)
            acctLen = theDist.AcFieldLen(theDist.FundLoc - FUND)
            fundNumber = theAccountClassNumber.Substring(startLoc - FUND, acctLen)
        Catch ex As Exception
        End Try

        Return fundNumber

    End Function

    ''' <summary>
    ''' Zero dates give "". The "/" in the format is the culture's date separator.
    ''' </summary>
    Friend Function getFormattedMMDDYYfromDate(ByVal theDate As Date) As String
        Try
            If isZeroDate(theDate) = True Then
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return theDate.ToString("MM/dd/yy")

    End Function


    ''' <summary>
    ''' Works out which fiscal year today falls in, using the two-digit year. Months after the
    ''' fiscal end month belong to the next year. Example: with the year ending in June, 9/15/24
    ''' gives 25. The comparison assumes YrNo holds the same two-digit year. If APPDateCurFY is not
    ''' loaded yet, its end month is 1, so every month after January counts as next year.
    ''' </summary>
    Friend Function GetDefaultDate(ByRef CurrentDistRecord As TELTANORSystem.Databases.GLDSYS.DISTRICT) As Date

        Dim Month As Integer = CInt(Now.ToString("MM"))
        Dim Year As Integer = CInt(Now.ToString("yy"))
        If Month > CInt(APPDateCurFY.fy_date_end.ToString("MM")) Then
            Year = Year + 1
        End If

        Dim distYear As Integer = CInt(CurrentDistRecord.YrNo)
        If Year < distYear Then
            Return FiscalYearBegDate(distYear.ToString)
        ElseIf Year > distYear Then
            Return FiscalYearEndDate(distYear.ToString)
        Else
            Return Now
        End If


    End Function
    ''' <summary>
    ''' EndEdit commits a pending Proposed version into Current so the row shows as Modified for an
    ''' update. Rows not being edited are left alone. Nothing is a no-op.
    ''' </summary>
    Friend Sub DataSetForceChangedRowsToUpdate(ByVal ds As DataSet)
        'this routine will ensure that all rows changed in a dataset will be considered modified
        'so that updates to files can be made 
        Try
            If ds Is Nothing = False Then

                Dim i As Integer
                Dim j As Integer
                For i = 0 To ds.Tables.Count - 1
                    For j = 0 To ds.Tables(i).Rows.Count - 1
                        If ds.Tables(i).Rows(j).HasVersion(DataRowVersion.Proposed) Then
                            ds.Tables(i).Rows(j).EndEdit()
                        End If

                    Next
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loops 0 to AcNoFields inclusive, so the district arrays and the control's field arrays must
    ''' accept index AcNoFields. Empty fields are preset to spaces here, while SetUpAccountLookup
    ''' presets "?". Setup runs after every field property is set.
    ''' </summary>
    Friend Sub SetupGridAcct(ByRef Grid As TELTANORSystem.GUI.Controls.TELTANORGridNET)


        Grid.GlobalAccountClass.ClearAcctInfo()
        Grid.GlobalAccountClass.AllowQuestionMark = True
        Grid.GlobalAccountClass.AllowLookUp = False
        Grid.GlobalAccountClass.AllowDropList = False
        Grid.GlobalAccountClass.FldCount = EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcNoFields

        Dim intFieldLoop As Integer

        For intFieldLoop = 0 To EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcNoFields
            Grid.GlobalAccountClass.FldLen(intFieldLoop) = EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcFieldLen(intFieldLoop)
            Grid.GlobalAccountClass.FldDelimiter(intFieldLoop) = EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcFieldDelim(intFieldLoop)
            Grid.GlobalAccountClass.FldDefaultFillChar(intFieldLoop) = "?"
            If UCase(EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcFieldType(intFieldLoop)) = "A" Then
                Grid.GlobalAccountClass.FldNumeric(intFieldLoop) = False
            Else
                Grid.GlobalAccountClass.FldNumeric(intFieldLoop) = True
            End If
        Next

        Dim default_acct As String = ("").PadRight(EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcctclassLen, " "c)
        Grid.GlobalAccountClass.FldPresetAllFields = default_acct

        Grid.GlobalAccountClass.Setup()
        Grid.GlobalGLDSYSDistrict = EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear)

    End Sub

    ''' <summary>
    ''' Matches exact types, so subclasses of these controls are not cleared. SelectedIndex = 0
    ''' throws on an empty combo, and that combo is left as it was.
    ''' </summary>
    Friend Sub ClearForm(ByVal theForm As Form)
        'Clear Controls


        Dim Contrls As ArrayList
        Contrls = getAllControlsOnForm(theForm)

        For Each ctrl As Control In Contrls
            If ctrl.GetType Is GetType(TELTANORCheckBox) Then
                CType(ctrl, TELTANORCheckBox).Checked = False
            ElseIf ctrl.GetType Is GetType(TELTANORComboBox) Then
                Try
                    CType(ctrl, TELTANORComboBox).SelectedIndex = 0
                Catch ex As Exception

                End Try

            ElseIf ctrl.GetType Is GetType(TELTANORDateTimePicker2) Then
                CType(ctrl, TELTANORDateTimePicker2).ClearDate()
            ElseIf ctrl.GetType Is GetType(TELTANORTextBox) Then
                CType(ctrl, TELTANORTextBox).Clear()
            ElseIf ctrl.GetType Is GetType(TELTANORMaskedTextBoxEditingControl) Then
                CType(ctrl, TELTANORMaskedTextBoxEditingControl).Clear()
            ElseIf ctrl.GetType Is GetType(TELTANORMoneyTextBoxControl) Then
                CType(ctrl, TELTANORMoneyTextBoxControl).Clear()
            End If

        Next

    End Sub

    Friend Sub ClearControl(ByVal container As Control)
        'Clear Controls

        Dim Contrls As ArrayList
        Contrls = getAllControlsOnContainer(container, True)

        For Each ctrl As Control In Contrls
            If ctrl.GetType Is GetType(TELTANORCheckBox) Then
                CType(ctrl, TELTANORCheckBox).Checked = False
            ElseIf ctrl.GetType Is GetType(TELTANORComboBox) Then
                Try
                    CType(ctrl, TELTANORComboBox).SelectedIndex = 0
                Catch ex As Exception

                End Try

            ElseIf ctrl.GetType Is GetType(TELTANORDateTimePicker2) Then
                CType(ctrl, TELTANORDateTimePicker2).ClearDate()
            ElseIf ctrl.GetType Is GetType(TELTANORTextBox) Then
                CType(ctrl, TELTANORTextBox).Clear()
            ElseIf ctrl.GetType Is GetType(TELTANORMaskedTextBoxEditingControl) Then
                CType(ctrl, TELTANORMaskedTextBoxEditingControl).Clear()
            ElseIf ctrl.GetType Is GetType(TELTANORMoneyTextBoxControl) Then
                CType(ctrl, TELTANORMoneyTextBoxControl).Clear()
            End If

        Next
    End Sub

    ''' <summary>
    ''' contrlList is Static, so it is shared across calls and across recursion. Nested calls pass
    ''' reset False so children append to the same list. Top-level callers must pass True or they
    ''' get earlier results as well. A container is added before its children.
    ''' </summary>
    Public Function getAllControlsOnContainer(ByVal container As Control, ByVal reset As Boolean) As ArrayList

        'THIS FUNCTION WILL POPULATE AN ARRAYLIST WITH ALL THE CONTROLS ON THE
        'PASSED CONTAINER.  IT WILL ALSO DRILL DOWN INTO CONTROLS
        'AND COLLECT CONTROLS FOUND ON SUBCONTAINERS


        Static contrlList As New ArrayList

        If reset Then
            contrlList = New ArrayList
        End If

        Dim ctl As Control

        For Each ctl In container.Controls
            If ctl.Controls.Count = 0 Then
                contrlList.Add(ctl)
            Else
                contrlList.Add(ctl)
                getAllControlsOnContainer(ctl, False)
            End If
        Next

        Return contrlList

    End Function

    Public Function getAllControlsOnForm(ByVal theForm As Form) As ArrayList

        Return getAllControlsOnContainer(theForm, True)

    End Function

    ''' <summary>
    ''' Any date at or before ZERO_DATE gives "00000000", keeping the 8-character width.
    ''' </summary>
    Friend Function getCCYYMMDDStringFromDate(ByVal theDate As Date) As String
        If theDate <= TELTANORDateTimePicker2.ZERO_DATE Then
            Return (New String("0"c, 8))
        Else
            Return theDate.ToString("yyyyMMdd")
        End If
    End Function

    Friend Function getFullYear(ByVal value As String) As String

        Dim theFullYear As String = Nothing

        Try

            theFullYear = TELTANORSystem.TELTANORNetBase.CoreRoutines.getFullYear(value)

        Catch ex As Exception

            theFullYear = Nothing

        End Try

        Return theFullYear

    End Function

    Friend Function GetFormattedNumericValue(ByVal theValue As Double, ByVal noOfDecimals As Integer, ByVal maxLength As Integer, Optional ByVal noLeadingZeros As Boolean = False) As String
        Return GetFormattedNumericValue(CStr(theValue), noOfDecimals, maxLength, noLeadingZeros)
    End Function

    Friend Function GetFormattedNumericValue(ByVal theValue As Integer, ByVal noOfDecimals As Integer, ByVal maxLength As Integer, Optional ByVal noLeadingZeros As Boolean = False) As String
        Return GetFormattedNumericValue(CStr(theValue), noOfDecimals, maxLength, noLeadingZeros)
    End Function

    ''' <summary>
    ''' The TryParse results are ignored, so unparsable text formats as zero. Text with a decimal
    ''' point also fails Integer.TryParse. maxLength sets the digit count only when there are no
    ''' decimals, and it never truncates. Examples: ("12.5",2,8) gives "12.50"; ("42",0,5) gives
    ''' "00042"; with noLeadingZeros it gives "42"; ("123456",0,4) gives "123456".
    ''' </summary>
    Friend Function GetFormattedNumericValue(ByVal theValue As String, ByVal noOfDecimals As Integer, ByVal maxLength As Integer, Optional ByVal noLeadingZeros As Boolean = False) As String

        If noOfDecimals < 0 Then Return Nothing
        If maxLength <= 0 Then Return Nothing
        If noOfDecimals > maxLength Then Return Nothing

        Dim theFormattedValue As String = Nothing

        Try

            Dim theDoubleValue As Double = 0.0
            Dim theIntegerValue As Integer = 0
            Dim theNumberFormat As String = Nothing

            If noOfDecimals > 0 Then

                'convert to double
                Double.TryParse(theValue, theDoubleValue)

                'setup the format string
                theNumberFormat = "0." & New String("0"c, noOfDecimals)

                theFormattedValue = Format(theDoubleValue, theNumberFormat)

            Else

                'convert to integer
                Integer.TryParse(theValue, theIntegerValue)

                'setup format string
                If noLeadingZeros Then
                    If maxLength > 1 Then
                        theNumberFormat = New String("#"c, maxLength - 1) & "0"
                    Else
                        theNumberFormat = "0"
                    End If
                Else
                    theNumberFormat = New String("0"c, maxLength)
                End If

                'format value
                theFormattedValue = Format(theIntegerValue, theNumberFormat)

            End If

        Catch ex As Exception

            theFormattedValue = Nothing

        End Try

        Return theFormattedValue

    End Function

    ''' <summary>
    ''' Any of these three values counts as no date.
    ''' </summary>
    Public Function isZeroDate(ByVal myDate As Date) As Boolean

        Dim retVal As Boolean = False

        If myDate = #12/31/1899# Or myDate = #1/1/0001# Or myDate = TELTANORDateTimePicker2.ZERO_DATE Then
            retVal = True
        Else
            retVal = False
        End If

        Return retVal

    End Function

    ''' <summary>
    ''' Both bounds are inclusive, but fndDateEnd falls at midnight, so a date with any time of day
    ''' after 00:00 on the last day counts as outside the year. When GLPARMS dates are loaded, the
    ''' year argument only has to be numeric and is not used for the range. Example: with no GLPARMS
    ''' dates and getFullYear returning 2012, the range is 7/1/2011 to 6/30/2012.
    ''' </summary>
    Public Function InCurrentFiscalYear(ByVal d As Date, ByVal year As String) As Boolean

        Dim notCurrent As Boolean = False
        Dim fyear As Integer
        Dim fBegDate As Date
        Dim fEndDate As Date
        Dim fyNo As Integer
        Dim fndDateBeg As Date
        Dim fndDateEnd As Date

        If String.IsNullOrEmpty(Trim(year)) Then
            Return False
        End If

        'is the input a valid numeric
        If Not IsNumeric(year) Then
            Return False
        End If

        fyear = CInt(getFullYear(year))

        'GLPARMS file info passes all dates with current year
        'because it is doing record updates with masterfile (GLMASTER file) dates
        'and masterfiles will always have all date fields as current year
        'so we have to convert date month and day and apply to the previous year
        'because the fiscal year identified in dtlnrec is not the current year, but
        'the previous year.  Example: fiscal year 2012 has detailnres for services
        'dated 6/1/2011 to 6/30/2012.  With the current year info from GLPARMS file,
        'this code will apply 2012 to all dates even though services started in 2011.
        'So, this change will always convert all date fields to the previous year so
        'to stay compatible with the detailnrec file keeping year of detail service
        'record as the previous year. 

        fyNo = fyear
        Dim prev_year As Integer = fyNo - 1
        fBegDate = New Date(prev_year, 7, 1)
        fEndDate = New Date(fyNo, 6, 30)

        ' Only the begin date is checked for the not-loaded value. If it is set, both GLPARMS
        ' bounds are used as they stand.
        If APPDateCurFY.fy_date_beg = CDate("07/01/1901") Then
            'GLPARMS file does NOT exist; must use DEFAULT DATES
            fndDateBeg = New Date(prev_year, 7, 1)
            fndDateEnd = New Date(fyNo, 6, 30)
        Else
            'GLPARMS file DOES exist; use info from the GLPARMS file
            fndDateBeg = APPDateCurFY.fy_date_beg
            fndDateEnd = APPDateCurFY.fy_date_end
        End If

        If Not d >= fndDateBeg Then
            notCurrent = True
        End If

        If Not d <= fndDateEnd Then
            notCurrent = True
        End If

        Return Not notCurrent

    End Function

    ''' <summary>
    ''' Example: "2012" gives 7/1/2011 when GLPARMS dates are absent. Otherwise the loaded begin
    ''' date is returned whatever the year. The Try covers only the comparison, so a year that
    ''' cannot be converted raises from CInt or New Date.
    ''' </summary>
    Public Function FiscalYearBegDate(ByVal year As String) As Date

        Dim fyear As Integer
        Dim fBegDate As Date
        Dim fyNo As Integer
        Dim fndDateBeg As Date

        fyear = CInt(getFullYear(year))

        'GLPARMS file info passes all dates with current year
        'because it is doing record updates with masterfile (GLMASTER file) dates
        'and masterfiles will always have all date fields as current year
        'so we have to convert date month and day and apply to the previous year
        'because the fiscal year identified in dtlnrec is not the current year, but
        'the previous year.  Example: fiscal year 2012 has detailnres for services
        'dated 6/1/2011 to 6/30/2012.  With the current year info from GLPARMS file,
        'this code will apply 2012 to all dates even though services started in 2011.
        'So, this change will always convert all date fields to the previous year so
        'to stay compatible with the detailnrec file keeping year of detail service
        'record as the previous year. 

        fyNo = fyear
        Dim prev_year As Integer = fyNo - 1
        fBegDate = New Date(prev_year, 7, 1)
        fndDateBeg = New Date(prev_year, 7, 1)

        Try
            If APPDateCurFY.fy_date_beg = CDate("07/01/1901") Then
                'GLPARMS file does NOT exist; must use DEFAULT DATES
                fndDateBeg = New Date(prev_year, 7, 1)
            Else
                'GLPARMS file DOES exist; use info from the GLPARMS file
                fndDateBeg = APPDateCurFY.fy_date_beg
            End If
        Catch ex As Exception
        End Try

        Return fndDateBeg

    End Function

    ''' <summary>
    ''' Example: "2012" gives 6/30/2012 when absent. This function checks fy_date_end for its own
    ''' not-loaded value, 06/30/1902.
    ''' </summary>
    Public Function FiscalYearEndDate(ByVal year As String) As Date

        Dim fyear As Integer
        Dim fEndDate As Date
        Dim fyNo As Integer
        Dim fndDateEnd As Date

        fyear = CInt(getFullYear(year))

        'GLPARMS file info passes all dates with current year
        'because it is doing record updates with masterfile (GLMASTER file) dates
        'and masterfiles will always have all date fields as current year
        'so we have to convert date month and day and apply to the previous year
        'because the fiscal year identified in dtlnrec is not the current year, but
        'the previous year.  Example: fiscal year 2012 has detailnres for services
        'dated 6/1/2011 to 6/30/2012.  With the current year info from GLPARMS file,
        'this code will apply 2012 to all dates even though services started in 2011.
        'So, this change will always convert all date fields to the previous year so
        'to stay compatible with the detailnrec file keeping year of detail service
        'record as the previous year. 

        fyNo = fyear
        fEndDate = New Date(fyNo, 6, 30)
        fndDateEnd = New Date(fyNo, 6, 30)

        Try
            If APPDateCurFY.fy_date_end = CDate("06/30/1902") Then
                'GLPARMS file does NOT exist; must use DEFAULT DATES
                fndDateEnd = New Date(fyNo, 6, 30)
            Else
                'GLPARMS file DOES exist; use info from the GLPARMS file
                fndDateEnd = APPDateCurFY.fy_date_end
            End If
        Catch ex As Exception
        End Try

        Return fndDateEnd
    End Function

    Friend Sub SetFormDisplayStatus(ByVal theForm As Form, ByVal theMessage As String)
        TELTANORSystem.TELTANORNetBase.TELTANORStatusStripManager.setStatusMessage(theForm, theMessage)
    End Sub

    ''' <summary>
    ''' Only 12/31/1899 is blanked, as 10 spaces to match the width of "MM/dd/yyyy". Date.MinValue
    ''' prints as 01/01/0001.
    ''' </summary>
    Friend Function getMMDDYYYYDateFromDate(ByVal theDate As Date) As String
        If theDate.CompareTo(CDate("12/31/1899")) = 0 Then
            Return Space(10)
        Else
            Return theDate.ToString("MM/dd/yyyy")
        End If
    End Function

    ''' <summary>
    ''' Example: "123456789" gives "123-45-6789". Mid does not throw, so "12345" gives "123-45-" and
    ''' characters past the ninth are dropped.
    ''' </summary>
    Friend Function FormatSSN(ByVal ssn As String) As String
        If ssn Is Nothing Then Return Nothing

        Dim builder As System.Text.StringBuilder = (New System.Text.StringBuilder)

        With builder
            .Append(Mid(ssn, 1, 3))
            .Append("-")
            .Append(Mid(ssn, 4, 2))
            .Append("-")
            .Append(Mid(ssn, 6, 4))
        End With

        Return builder.ToString

    End Function

    ''' <summary>
    ''' The "?" preset matches AllowQuestionMark. With booTopCombo the account title is also shown
    ''' on the combo's label.
    ''' </summary>
    Friend Sub SetUpAccountLookup(ByVal theCombo As TELTANORAccountClass, ByVal booTopCombo As Boolean)
        Dim intFieldLoop As Integer
        Dim default_acct As String


        theCombo.AllowQuestionMark = True
        theCombo.AllowLookUp = False
        theCombo.AllowDropList = False


        theCombo.ClearAcctInfo()

        If booTopCombo = True Then
            theCombo.AcctTitle = EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcctTitle
            CType(theCombo, TELTANORComboBox).AssociateLabelText = EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcctTitle
        End If
        theCombo.FldCount = EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcNoFields


        For intFieldLoop = 0 To EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcNoFields
            theCombo.FldLen(intFieldLoop) = EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcFieldLen(intFieldLoop)
            theCombo.FldDelimiter(intFieldLoop) = EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcFieldDelim(intFieldLoop)
            theCombo.FldDefaultFillChar(intFieldLoop) = "?"
            If UCase(EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcFieldType(intFieldLoop)) = "A" Then
                theCombo.FldNumeric(intFieldLoop) = False
            Else
                theCombo.FldNumeric(intFieldLoop) = True
            End If
        Next

        default_acct = ("").PadRight(EntryPoint.DistrictRecord(EntryPoint.MainForm.CurrentDistrict, EntryPoint.MainForm.CurrentYear).AcctclassLen, "?"c)
        theCombo.FldPresetAllFields = default_acct

        theCombo.Setup()

    End Sub

    ''' <summary>
    ''' Loops 0 to AcNoFields - 1. A field is numeric only when its type is exactly "N",
    ''' case-sensitive. The other setup routines instead treat anything but "A" or "a" as numeric.
    ''' Example DataName: district 5, user year 24 gives "AccountEntryList0524". An exception leaves
    ''' actin only partly set up.
    ''' </summary>
    Friend Sub SetUpAccountDataEntry(ByRef actin As TELTANORSystem.GUI.Controls.TELTANORAccountClass, ByVal Districtin As TELTANORSystem.Databases.GLDSYS.DISTRICT)

        Try
            Dim fldloop As Integer

            actin.FldCount = Districtin.AcNoFields

            For fldloop = 0 To Districtin.AcNoFields - 1

                actin.FldLen(fldloop) = Districtin.AcFieldLen(fldloop)
                actin.FldDelimiter(fldloop) = Districtin.AcFieldDelim(fldloop)
                actin.FldNumeric(fldloop) = IIf(Districtin.AcFieldType(fldloop) = "N", True, False)

            Next fldloop

            actin.AcctTitle = Districtin.AcctTitle
            actin.AllowLookUp = False
            actin.DataName = "AccountEntryList" & _
                String.Format("{0:00}", CInt(Districtin.No)) & _
                String.Format("{0:00}", CInt(TELTANORSystem.TELTANORNetBase.TELTANORClass.UserYear))
            actin.Setup()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each non-blank buffer is cut into RecordLen pieces, starting from 1 for every buffer.
    ''' Returns Nothing, not an empty array, when there are no records.
    ''' </summary>
    Friend Function SplitRecords(ByVal RecordBuffers() As String, ByVal RecordLen As Integer) As String()
        Dim intLoopIndex As Integer
        Dim intLoopIndex1 As Integer
        Dim intArrayIndex As Integer = 0
        Dim intMyLenRet As Integer
        Dim astrRecords() As String = Nothing

        For intLoopIndex = LBound(RecordBuffers) To UBound(RecordBuffers)
            intMyLenRet = 1
            intLoopIndex1 = CInt(Len(RecordBuffers(intLoopIndex)) / RecordLen)
            For intLoopIndex1 = 0 To intLoopIndex1 - 1
                If IsNothing(RecordBuffers(intLoopIndex)) = False Then
                    If Not RecordBuffers(intLoopIndex).Trim = "" Then
                        intArrayIndex = intArrayIndex + 1
                        ReDim Preserve astrRecords(intArrayIndex - 1)
                        astrRecords(intArrayIndex - 1) = Mid(RecordBuffers(intLoopIndex), intMyLenRet, RecordLen)
                        intMyLenRet = intMyLenRet + RecordLen
                    End If
                End If
            Next
        Next
        Return astrRecords
    End Function

    ''' <summary>
    ''' Example: ("ABCDEFG", 3) gives {"ABC","DEF","G"}; only the last piece may be shorter. A size
    ''' of 0 or at least the length returns the whole string as one element.
    ''' </summary>
    Friend Function SplitStringIntoFixedSizeStringArray(ByVal theString As String, _
                                                ByVal theSize As Integer) As String()


        If theString Is Nothing Then Return Nothing
        If theSize = 0 Then Return New String() {theString}
        If theSize >= theString.Length Then Return New String() {theString}

        Dim lengthOfStringToProcess As Integer
        Dim lengthLeftToProcess As Integer
        Dim i As Integer
        Dim nextPosition As Integer
        Dim noOfArrayElements As Integer

        Dim stringArray As String() = Nothing

        noOfArrayElements = CInt(Math.Ceiling(theString.Length / theSize))
        lengthOfStringToProcess = theString.Length
        ReDim stringArray(noOfArrayElements - 1)
        nextPosition = 0

        For i = 0 To noOfArrayElements - 1

            lengthLeftToProcess = lengthOfStringToProcess - nextPosition

            If lengthLeftToProcess >= theSize Then
                stringArray(i) = theString.Substring(nextPosition, theSize)
            Else
                stringArray(i) = theString.Substring(nextPosition)
            End If

            nextPosition += theSize

        Next

        Return stringArray

    End Function

    ''' <summary>
    ''' Used when IsDate rejects the text. Six digits are read as MMDDYY. Example: "063024" becomes
    ''' 63024 through Val, then "06/30/24", because the format restores the leading zero. If neither
    ''' form parses, the result is the default Date, which isZeroDate treats as empty.
    ''' </summary>
    Public Function StringToDate(sDate As String) As Date

        If IsDate(sDate) Then

            StringToDate = CDate(sDate)

        Else

            If sDate.Length = 6 Then
                Dim strTemp As String
                strTemp = Format(Val(sDate), "0#/0#/0#")
                If IsDate(strTemp) Then
                    StringToDate = CDate(strTemp)
                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' An account counts as already listed when an item matches either the raw or the formatted
    ''' text. A new item is appended and then rotated to index 0 by shifting every item down one.
    ''' Example: A,B,C plus D becomes D,A,B,C. The MRU list is updated even when the account was
    ''' already in the combo.
    ''' </summary>
    Friend Sub AddAccountToAccountClassCombo(ByRef qac As TELTANORAccountClass, _
                                             ByVal acct As String, _
                                             ByRef DistRecord As TELTANORSystem.Databases.GLDSYS.DISTRICT)

        If Trim(acct) = "" Then
            Return
        End If

        Dim acctInList As Boolean
        Dim formattedAcct As String
        Dim tempacct As TELTANORAccountClass

        Try
            tempacct = New TELTANORAccountClass
            SetUpAccountDataEntry(tempacct, DistRecord)
            tempacct.SetAccountText = acct
            formattedAcct = tempacct.GetAccountText(AcctLayout.LongAccount)

            Dim listIndex As Integer = 0
            For listIndex = 0 To qac.Items.Count - 1
                Dim itm As Object = qac.Items(listIndex)
                If TypeOf (itm) Is SharedClasses.TELTANORListItem Then
                    Dim qli As SharedClasses.TELTANORListItem = CType(itm, SharedClasses.TELTANORListItem)
                    If qli.ListItemObject.ToString = acct OrElse qli.ListItemObject.ToString = formattedAcct Then
                        acctInList = True
                        Exit For
                    End If
                End If
            Next

            If acctInList = False Then

                qac.AddItem(formattedAcct)

                'move new account to top of acct combo
                Dim firstItm As SharedClasses.TELTANORListItem = TryCast(qac.Items(qac.Items.Count - 1), SharedClasses.TELTANORListItem)

                For i As Integer = qac.Items.Count - 1 To 1 Step -1
                    Dim itm As SharedClasses.TELTANORListItem = TryCast(qac.Items(i - 1), SharedClasses.TELTANORListItem)
                    qac.Items(i) = itm
                Next

                qac.Items(0) = firstItm


            End If

            Try

                'Set most recent account first
                'so remove existing instance of the account
                If __mruAccounts.Contains(formattedAcct) Then

                    __mruAccounts.Remove(formattedAcct)

                End If

                'Now add account at front of list
                __mruAccounts.Insert(0, formattedAcct)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same most-recent-first rule as AddAccountToAccountClassCombo, without touching a combo.
    ''' </summary>
    Friend Sub AddAccountToGlobalAccountList(ByVal acct As String, ByRef DistRecord As TELTANORSystem.Databases.GLDSYS.DISTRICT)

        Try

            If Trim(acct) = "" Then
                Return
            End If


            Dim tempacct As TELTANORAccountClass

            tempacct = New TELTANORAccountClass
            SetUpAccountDataEntry(tempacct, DistRecord)
            tempacct.SetAccountText = acct

            Try
                'Set most recent account first
                'so remove existing instance of the account
                If __mruAccounts.Contains(tempacct.GetAccountText(AcctLayout.LongAccount)) Then

                    __mruAccounts.Remove(tempacct.GetAccountText(AcctLayout.LongAccount))

                End If

                'Now add account at front of list
                __mruAccounts.Insert(0, tempacct.GetAccountText(AcctLayout.LongAccount))
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' ToArray hands LoadList a copy, in most-recent-first order.
    ''' </summary>
    Friend Sub InitialLoadOfAccountClass(ByRef qac As TELTANORAccountClass)

        Try

            'see if there are any accounts (from class structure - which gets its list of accounts at program startup)
            If __mruAccounts Is Nothing OrElse __mruAccounts.Count = 0 Then Exit Sub

            'pass accounts to the account class so user can see alphabetical list so it can be confirmed
            'that account has not already been entered by the user.  Otherwise a duplicate account will end
            'up in the database making queries difficult
            qac.LoadList(__mruAccounts.ToArray)

        Catch ex As Exception

        End Try


    End Sub

    Friend Sub LoadGridAccountClass(ByRef acctClassCtrl As TELTANORAccountClass)
        Try


            'see if there are any accounts (from class structure - which gets its list of accounts at program startup)
            If __mruAccounts Is Nothing OrElse __mruAccounts.Count = 0 Then Exit Sub

            'pass accounts to the account class so user can see alphabetical list so it can be confirmed
            'that account has not already been entered by the user.  Otherwise a duplicate account will end
            'up in the database making queries difficult
            acctClassCtrl.LoadList(__mruAccounts.ToArray)


        Catch ex As Exception

        End Try


    End Sub

End Module
