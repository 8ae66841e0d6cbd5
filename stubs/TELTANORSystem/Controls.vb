' STAND-IN: not the maker's TELTANORSystem library. Plain Windows Forms controls with the members
' LANLABEX calls.
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations

Namespace GUI.Controls

    Public Class TELTANORTextBox
        Inherits TextBox
        Public Property ContentSpec As TELTANORTextSpec
        Public Property MoneyPrecision As Integer = 2
    End Class

    Public Class TELTANORPanel
        Inherits Panel
    End Class

    Public Class TELTANORCheckBox
        Inherits CheckBox
    End Class

    Public Class TELTANORMaskedTextBoxEditingControl
        Inherits MaskedTextBox
    End Class

    Public Class TELTANORMoneyTextBoxControl
        Inherits TextBox
    End Class

    Public Class TELTANORDateTimePicker2
        Inherits DateTimePicker

        ''' <summary>The date that stands for "no date".</summary>
        Public Shared ReadOnly ZERO_DATE As Date = #1/1/1900#

        ''' <summary>Shows no date.</summary>
        Public Sub ClearDate()
            Format = DateTimePickerFormat.Custom
            CustomFormat = " "
        End Sub
    End Class

    ''' <summary>A combo box in a user control, with the text of the label that goes with it.</summary>
    Public Class TELTANORComboBox
        Inherits UserControl

        Private ReadOnly box As New ComboBox With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(box)
        End Sub

        Public Property AssociateLabelText As String

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return box.Items
            End Get
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return box.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                box.SelectedIndex = value
            End Set
        End Property
    End Class

    ''' <summary>An account entry combo: the account is cut into fields by their lengths.</summary>
    Public Class TELTANORAccountClass
        Inherits TELTANORComboBox

        Public Enum AcctLayout
            LongAccount
        End Enum

        Public Property AllowQuestionMark As Boolean
        Public Property AllowLookUp As Boolean
        Public Property AllowDropList As Boolean
        Public Property FldCount As Integer
        Public FldLen(9) As Integer
        Public FldDelimiter(9) As String
        Public FldDefaultFillChar(9) As String
        Public FldNumeric(9) As Boolean
        Public Property FldPresetAllFields As String
        Public Property AcctTitle As String
        Public Property DataName As String
        Public Property SetAccountText As String = ""

        Public Sub ClearAcctInfo()
            FldCount = 0
            SetAccountText = ""
        End Sub

        Public Sub Setup()
            If SetAccountText = "" Then SetAccountText = If(FldPresetAllFields, "")
        End Sub

        ''' <summary>The fields of the account, each followed by its delimiter but the last.</summary>
        Public Function GetAccountText(ByVal layout As AcctLayout) As String
            Dim result As New System.Text.StringBuilder
            Dim at As Integer = 1
            For i As Integer = 0 To FldCount - 1
                result.Append(Mid(SetAccountText, at, FldLen(i)))
                If i < FldCount - 1 Then result.Append(FldDelimiter(i))
                at += FldLen(i)
            Next
            Return result.ToString
        End Function

        Public Sub AddItem(ByVal text As String)
            Items.Add(New SharedClasses.TELTANORListItem With {.ListItemObject = text})
        End Sub

        Public Sub LoadList(ByVal texts() As String)
            Items.Clear()
            For Each text As String In texts
                AddItem(text)
            Next
        End Sub
    End Class

    Public Class TELTANORGridNET
        Inherits DataGridView
        Public Property GlobalAccountClass As New TELTANORAccountClass
        Public Property GlobalGLDSYSDistrict As Databases.GLDSYS.DISTRICT
    End Class

End Namespace

Namespace GUI.Controls.SharedClasses

    Public Class TELTANORListItem
        Public Property ListItemObject As Object

        Public Overrides Function ToString() As String
            Return CStr(ListItemObject)
        End Function
    End Class

End Namespace
