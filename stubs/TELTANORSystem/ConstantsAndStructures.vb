' STAND-IN: not the maker's TELTANORSystem library. The structures and enumerations LANLABEX uses.
Namespace ConstantsAndStructures

    Public Module TELTANORDataStructures

        ''' <summary>The application, module and task a socket request is meant for.</summary>
        Public Structure ServerTaskInfo
            Public Task_App As String
            Public Task_Module As String
            Public Task_Task As String

            Public Sub New(ByVal app As String, ByVal moduleName As String, ByVal task As String)
                Task_App = app
                Task_Module = moduleName
                Task_Task = task
            End Sub
        End Structure

        ''' <summary>One request to a server: command, option, status, flag and the request text.</summary>
        Public Structure ServerCommandInfo
            Public TaskInfo As ServerTaskInfo
            Public strCmd As String
            Public strOption As String
            Public strStatus As String
            Public strFlag As String
            Public strMessage As String

            Public Sub New(ByVal task As ServerTaskInfo, ByVal cmd As String, ByVal cmdOption As String, ByVal status As String, ByVal flag As String, ByVal message As String)
                TaskInfo = task
                strCmd = cmd
                strOption = cmdOption
                strStatus = status
                strFlag = flag
                strMessage = message
            End Sub
        End Structure

    End Module

    Public Module TELTANOREnumerations

        Public Enum DATA_FORM_MODE
            NOT_SET
            DFM_ADD
        End Enum

        Public Enum TELTANORTextSpec
            QTS_ANY
            QTS_NUMERIC
        End Enum

        Public Enum TELTANORStatusStripMode
            TELTANORStatusAndProgress
        End Enum

    End Module

End Namespace
