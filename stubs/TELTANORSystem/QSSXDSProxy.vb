' STAND-IN: not the maker's TELTANORSystem library. The XDS service: master files from mf/, the
' user's settings in settings.txt and module security flags in security.txt of the data folder.
Namespace TELTANORNetBase

    Public NotInheritable Class QSSXDSProxy

        Public Structure SettingsEntryNET
            Public Section As String
            Public Key As String
            Public Value As String
        End Structure

        ''' <summary>What ReturnMFAsDataTable is asked for.</summary>
        Public Class SettingsMFDataTable
            Public SelectionParms As Dictionary(Of String, Object)
            Public targetObject As Object
            Public ServerDataType As String
            Public CreateDisplayColumn As Boolean
            Public FieldsToBeIncluded() As String
            Public ReturnTheObject As Boolean
            Public ReturnObjectColumnName As String
            Public Sorted As Boolean
        End Class

        Private Shared ReadOnly queuedMF As New List(Of String)
        Private Shared ReadOnly loadedMF As New Dictionary(Of String, String())
        Private Shared ReadOnly mfOfParms As New Dictionary(Of Object, String)
        Private Shared settings As New List(Of SettingsEntryNET)
        Private Shared ReadOnly pendingUpdates As New List(Of SettingsEntryNET)
        Private Shared deleteAllPending As Boolean

        Private Sub New()
        End Sub

#Region "Master files"
        Public Shared Sub ADDMF(ByVal name As String, ByVal key As String)
            queuedMF.Add(name)
        End Sub

        ''' <summary>Loads every queued master file, then tells the XDS callback.</summary>
        Public Shared Sub GetRequestedMF()
            For Each name As String In queuedMF
                loadedMF(name) = If(StandInData.ReadLines(Path.Combine("mf", name & ".txt")), New String() {})
                If TELTANORGlobal.XDSCallBack IsNot Nothing Then TELTANORGlobal.XDSCallBack.XDS_CB_MFStatus(Nothing, name)
            Next
            queuedMF.Clear()
            If TELTANORGlobal.XDSCallBack IsNot Nothing Then TELTANORGlobal.XDSCallBack.XDS_CB_DoneGettingMF(Nothing)
        End Sub

        ''' <summary>The key fields of a list display, as "name,name".</summary>
        Public Shared Function SetListDisplay(ByVal ParamArray parts() As Object) As String
            Dim names As New List(Of String)
            For i As Integer = 0 To parts.Length - 1 Step 5
                If Not String.IsNullOrEmpty(CStr(parts(i))) Then names.Add(CStr(parts(i)))
            Next
            Return String.Join(",", names)
        End Function

        ''' <summary>Binds the selection parameters to the master file they select from.</summary>
        Public Shared Sub SetupMF(ByVal name As String, ByVal listName As String, ByVal parms As Dictionary(Of String, Object), ByVal ParamArray options() As String)
            mfOfParms(parms) = name
        End Sub

        ''' <summary>
        ''' The loaded master file as a table: one row a record made as targetObject's type from its
        ''' line, with the asked fields and, when asked, the record itself.
        ''' </summary>
        Public Shared Function ReturnMFAsDataTable(ByVal parms As SettingsMFDataTable) As DataTable
            Dim lines() As String = Nothing
            Dim name As String = Nothing
            If Not mfOfParms.TryGetValue(parms.SelectionParms, name) OrElse Not loadedMF.TryGetValue(name, lines) Then Return Nothing
            Dim table As New DataTable(name)
            For Each field As String In parms.FieldsToBeIncluded
                table.Columns.Add(field, GetType(String))
            Next
            If parms.ReturnTheObject Then table.Columns.Add(parms.ReturnObjectColumnName, GetType(Object))
            For Each line As String In lines
                If line.Trim = "" Then Continue For
                Dim record As Object = Activator.CreateInstance(parms.targetObject.GetType(), line)
                Dim row As DataRow = table.NewRow
                For Each field As String In parms.FieldsToBeIncluded
                    row(field) = CStr(CallByName(record, field, CallType.Get))
                Next
                If parms.ReturnTheObject Then row(parms.ReturnObjectColumnName) = record
                table.Rows.Add(row)
            Next
            Return table
        End Function
#End Region

#Region "Settings"
        ''' <summary>Reads settings.txt ("SECTION|KEY|VALUE" lines) and tells the XDS callback.</summary>
        Friend Shared Sub LoadSettings()
            settings = New List(Of SettingsEntryNET)
            For Each line As String In If(StandInData.ReadLines("settings.txt"), New String() {})
                Dim parts() As String = line.Split(New Char() {"|"c}, 3)
                If parts.Length = 3 Then settings.Add(New SettingsEntryNET With {.Section = parts(0), .Key = parts(1), .Value = parts(2)})
            Next
            If TELTANORGlobal.XDSCallBack IsNot Nothing Then TELTANORGlobal.XDSCallBack.XDS_CB_DoneGettingSettings(Nothing, settings.ToArray)
        End Sub

        Public Shared Function SettingValue(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            For Each entry As SettingsEntryNET In settings
                If entry.Section = section AndAlso entry.Key = key Then Return entry.Value
            Next
            Return defaultValue
        End Function

        ''' <summary>Queues a change; deleteIt removes the key, deleteAll every setting.</summary>
        Public Shared Sub AddSettingsUpdate(ByVal section As String, ByVal key As String, ByVal value As String, Optional ByVal deleteIt As Boolean = False, Optional ByVal deleteAll As Boolean = False)
            If deleteAll Then
                deleteAllPending = True
                pendingUpdates.Clear()
            Else
                pendingUpdates.Add(New SettingsEntryNET With {.Section = section, .Key = key, .Value = If(deleteIt, Nothing, value)})
            End If
        End Sub

        ''' <summary>Applies the queued changes and writes settings.txt.</summary>
        Public Shared Sub UpdateSettings()
            If deleteAllPending Then settings.Clear()
            deleteAllPending = False
            For Each update As SettingsEntryNET In pendingUpdates
                settings.RemoveAll(Function(entry) entry.Section = update.Section AndAlso entry.Key = update.Key)
                If update.Value IsNot Nothing Then settings.Add(update)
            Next
            pendingUpdates.Clear()
            System.IO.File.WriteAllLines(StandInData.DataFile("settings.txt"), settings.ConvertAll(Function(entry) entry.Section & "|" & entry.Key & "|" & entry.Value).ToArray)
            If TELTANORGlobal.XDSCallBack IsNot Nothing Then TELTANORGlobal.XDSCallBack.XDS_CB_DoneUpdatingSettings(Nothing)
        End Sub
#End Region

#Region "Security"
        Private Shared ReadOnly securityFlags As New Dictionary(Of String, String)

        Public Shared Sub SecurityRequestForModule(ByVal app As String, ByVal moduleName As String)
            securityFlags.Remove(app & "|" & moduleName)
        End Sub

        ''' <summary>Reads the module's flag from security.txt ("APP|MODULE|FLAG" lines).</summary>
        Public Shared Sub SecurityRetrieveForModule(ByVal app As String, ByVal moduleName As String, ByVal b1 As Boolean, ByVal b2 As Boolean)
            securityFlags(app & "|" & moduleName) = If(StandInData.Lookup("security.txt", app, moduleName), "")
        End Sub

        Public Shared Function SecurityRetrieveAccessFlag(ByVal app As String, ByVal moduleName As String, ByVal task As String, ByVal b As Boolean) As String
            Dim flag As String = Nothing
            If Not securityFlags.TryGetValue(app & "|" & moduleName, flag) Then Return ""
            Return flag
        End Function
#End Region

    End Class

End Namespace
