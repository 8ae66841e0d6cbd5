Imports TELTANORSystem.TELTANORNetBase
Public Class ReportRequest
    Implements IEquatable(Of ReportRequest)
    Implements IReportRequestParms
    Private Shared _instanceCount As Int32 ' the instance counter
    Private holdCaller As Object
    Private holdIsExternal As Boolean
    Private holdRawCommandLine() As String = Nothing ' the raw list of params from the command line
    ' Commmand Line parms - dictionary 
    ' These should be the values and names of command line parms is all caps
    Private holdInputFile As String = Nothing ' Helps with runtime switching
    Private holdSource As String = Nothing ' result file report name from command line
    ''' <summary>
    ''' Group and ModID keep these defaults unless the command line supplies group or modid.
    ''' </summary>
    Private holdGroup As String = "jobwar" ' cmd line parm for job group in GEAC  
    Private holdModID As String = "PYXFR" ' module id sent to the pSeries EIS 

    Private holdRepName As String = Nothing ' report name
    Private holdRepDescription As String = Nothing ' report description

    Public Shared Function Parse(ByVal parms As String()) As ReportRequest ' parse the parms
        Dim ThisParm As String() ' temp param holder
        Dim x As Integer ' the index
        Dim ThisRR As ReportRequest ' return value
        Dim parmList As String() ' the split parms

        ' set up the return value
        If parms Is Nothing Then
            ' Callers must check for Nothing: both a missing and an empty argument array give no
            ' request.
            Return Nothing
        ElseIf parms.Length <= 0 Then
            Return Nothing
        End If
        ' Each construction raises the shared InstanceCount.
        ThisRR = New ReportRequest
        With ThisRR ' get and set partial parms values from the environment
            .IsExternal = True
            .RawCommandLine = parms
        End With
        x = 0

        ' Handle uppercase parms
        ' ----------------------
        ' Valid single-value parms: 
        '   INPUT-FILE - which transaction file to process... Returns name
        '    SOURCE - job stream name to be replaced with RPTNAME value. 
        ' Multi-value parms: NONE!
        ' Split the parms...
        parmList = Split(Join(parms, " "), ",")

        For Each sp As String In parmList
            If Not sp Is Nothing Then ' handle the script
                ThisParm = SplitKeyValueParts(sp)
                If Not ThisParm Is Nothing Then
                    ' Keys match case-sensitively, so "INPUT-FILE" sets nothing. Only desc is also
                    ' accepted in upper case. Unmatched keys are ignored, and a later duplicate
                    ' overwrites an earlier one.
                    If ThisParm(0) = "input-file" Then ' the transaction file name
                        ThisRR.InputFile = ThisParm(1)
                    ElseIf ThisParm(0) = "source" Then ' the job stream name
                        ThisRR.Source = ThisParm(1)
                    ElseIf ThisParm(0) = "group" Then
                        ThisRR.Group = ThisParm(1)
                    ElseIf ThisParm(0) = "modid" Then
                        ThisRR.ModID = ThisParm(1)
                    ElseIf ThisParm(0) = "desc" Or _
                        ThisParm(0) = "DESC" Then
                        ThisRR.RepDescription = ThisParm(1)
                    End If
                End If
            End If
        Next
        Try
            ' RepName comes from the shared command-line settings, not from the parsed InputFile.
            ' If the lookup or ToUpper throws, RepName stays Nothing.
            ThisRR.RepName = TELTANORSystem.TELTANORNetBase.TELTANORGlobal.CmdLineDictionary("input-file").ToUpper
        Catch ex As Exception

        End Try

        Return ThisRR ' retrun the request object
    End Function


    ''' <summary>
    ''' Returns {key, value} with both trimmed, or Nothing for blank input. Text without "=" gets a
    ''' Nothing key, which Parse never matches.
    ''' </summary>
    Private Shared Function SplitKeyValueParts(ByVal str As String) As String()
        Dim strKey As String = Nothing
        Dim parts() As String : Dim val As String = Nothing

        If String.IsNullOrEmpty(Trim(str)) Then
            Return Nothing
        ElseIf str.Contains("=") Then
            parts = Split(str, "=")
            strKey = Trim(parts(0))
            ' Only the text between the first and second "=" is kept, so "a=b=c" gives value "b".
            val = parts(1)
            Try
                val.Replace(",", Space(1))
            Catch ex As Exception

            End Try            '  only keep the first one in case of lists of values
            val = Trim(val)         ' and tirm it
        Else
            strKey = Nothing   ' no key means a date specifier value
            val = Trim(str)         ' the value
            Try
                val.Replace(",", Space(1))
            Catch ex As Exception

            End Try            '  only keep the first one in case of lists of values

            val = Trim(val)         ' and tirm it
        End If

        Return New String() {strKey, val}
    End Function

#Region " Properties "
    Public Shared Property InstanceCount() As Int32 ' implement an instance counter
        Get
            Return _instanceCount
        End Get
        Private Set(ByVal Value As Int32)
            _instanceCount = Value
        End Set
    End Property

    Public Property Caller() As Object
        Get
            Return holdCaller
        End Get
        Set(value As Object)
            holdCaller = value
        End Set
    End Property

    Public Property [Group]() As String ' the group NAME from the EIS that contains the ModId and jobstreams
        Get
            Return holdGroup
        End Get
        Set(ByVal value As String)
            holdGroup = value
        End Set
    End Property

    Public Property InputFile() As String ' the transaction file to process
        Get
            Return holdInputFile
        End Get
        Set(ByVal value As String)
            holdInputFile = value
        End Set
    End Property

    Public Property IsExternal() As Boolean ' this is an external report request
        Get
            Return holdIsExternal
        End Get
        Set(ByVal value As Boolean)
            holdIsExternal = value
        End Set
    End Property

    Public Property ModID() As String ' the module id
        Get
            Return holdModID
        End Get
        Set(ByVal value As String)
            holdModID = value
        End Set
    End Property

    Public Property RawCommandLine() As String()
        Get
            Return holdRawCommandLine
        End Get
        Set(ByVal value As String())
            holdRawCommandLine = value
        End Set
    End Property

    Public Property RepDescription() As String ' the report description
        Get
            Return holdRepDescription
        End Get
        Set(ByVal value As String)
            holdRepDescription = value
        End Set
    End Property

    Public Property RepName() As String ' the report name
        Get
            Return holdRepName
        End Get
        Set(ByVal value As String)
            holdRepName = value
        End Set
    End Property

    Public Property Source() As String ' the job stream name
        Get
            Return holdSource
        End Get
        Set(ByVal value As String)
            holdSource = value
        End Set
    End Property
#End Region

#Region " C'tor "
    ''' <summary>
    ''' Nothing ever decrements the counter, so it counts every request built in the process.
    ''' </summary>
    Public Sub New() ' set up the instance counter
        InstanceCount = InstanceCount + 1
    End Sub
#End Region

    ''' <summary>
    ''' The job request sent to the job sequencer, each field left-aligned in its columns:
    ''' Group 1-8, ModID 9-16, RepName 17-26, Source 27-36, InputFile 37-66, RepDescription 67-116.
    ''' </summary>
    Public Overrides Function ToString() As String Implements IReportRequestParms.ToString
        Return CoreRoutines.GetFixedLengthString(Group, 8, " "c, True) &
               CoreRoutines.GetFixedLengthString(ModID, 8, " "c, True) &
               CoreRoutines.GetFixedLengthString(RepName, 10, " "c, True) &
               CoreRoutines.GetFixedLengthString(Source, 10, " "c, True) &
               CoreRoutines.GetFixedLengthString(InputFile, 30, " "c, True) &
               CoreRoutines.GetFixedLengthString(RepDescription, 50, " "c, True)
    End Function

    ' define our own equality members
    Overloads Function Equals(ByVal other As ReportRequest) As Boolean _
                            Implements IEquatable(Of ReportRequest).Equals
        ' Requests are equal when their report names match, whatever their files or groups. VB
        ' string comparison treats Nothing and "" as equal here. No request equals Nothing.
        Return other IsNot Nothing AndAlso (Me.RepName = other.RepName)
    End Function
    Overloads Shared Operator =(ByVal a As ReportRequest, ByVal b As ReportRequest) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b) ' will use the above operator= override
    End Operator
    Overloads Shared Operator <>(ByVal a As ReportRequest, ByVal b As ReportRequest) As Boolean
        Return Not (a = b) ' will use the above operator= override
    End Operator

End Class
