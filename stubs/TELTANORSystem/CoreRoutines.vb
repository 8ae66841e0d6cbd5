' STAND-IN: not the maker's TELTANORSystem library. Small shared routines: captions, years, fixed
' length text and the saved size of a form.
Namespace TELTANORNetBase

    Public Module CoreRoutines

        Public ReadOnly Property IsDevMode As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>"title - district", then the product text in brackets when one is given.</summary>
        Public Sub SetupFormCaption(ByVal form As Form, ByVal title As String, ByVal district As String, Optional ByVal product As String = "")
            Dim caption As String = Trim(title)
            If Trim(district) <> "" Then caption &= " - " & Trim(district)
            If Trim(product) <> "" Then caption &= " [" & Trim(product) & "]"
            form.Text = caption
        End Sub

        ''' <summary>A two-digit year in this century ("25" gives "2025"); four digits stay.</summary>
        Public Function getFullYear(ByVal value As String) As String
            Dim year As Integer = CInt(Trim(value))
            If year < 100 Then year += 2000
            Return year.ToString("0000")
        End Function

        ''' <summary>Cut or padded to length: on the right when padRight, else on the left.</summary>
        Public Function GetFixedLengthString(ByVal value As String, ByVal length As Integer, ByVal padChar As Char, ByVal padRight As Boolean) As String
            value = If(value, "").Trim
            If value.Length > length Then Return value.Substring(0, length)
            Return If(padRight, value.PadRight(length, padChar), value.PadLeft(length, padChar))
        End Function

        Public Sub LoadFormSettings(ByVal form As Form, ByVal defaultWidth As Integer, ByVal defaultHeight As Integer)
            form.Size = New Size(CInt(QSSXDSProxy.SettingValue(form.Name, "Width", defaultWidth.ToString)),
                                 CInt(QSSXDSProxy.SettingValue(form.Name, "Height", defaultHeight.ToString)))
        End Sub

        Public Sub SaveFormSettings(ByVal form As Form)
            QSSXDSProxy.AddSettingsUpdate(form.Name, "Width", form.Width.ToString)
            QSSXDSProxy.AddSettingsUpdate(form.Name, "Height", form.Height.ToString)
            QSSXDSProxy.UpdateSettings()
        End Sub

    End Module

End Namespace
