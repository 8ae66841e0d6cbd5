' Caches, per attachment type, the USERSEC response fetched for the key "ATTCH" plus that type,
' and answers queries from it. Every member first calls Setup. Setup either finds the type in the
' parallel _Type/_TypeBuffer arrays or fetches it and appends it. It then leaves the entry's
' position in _CurrentIDIdx for the caller to read. Entries are only ever added, so a type already
' cached is not requested again from the same structure value.
Partial Class UserSecurityManager
    Friend Structure USERSEC_ATTACH
        Private _Type() As String
        Private _TypeBuffer() As String
        Private _CurrentIDIdx As Integer

        ''' <summary>
        ''' _CurrentIDIdx is reset to -1 first so an index left by an earlier type is never reused.
        ''' If the fetch throws, the exception reaches the caller's Catch branch, which then decides
        ''' the result.
        ''' </summary>
        Private Sub Setup(ByVal thetype As String)
            _CurrentIDIdx = -1
            If _Type Is Nothing Then
                ReDim _Type(0)
                ReDim _TypeBuffer(0)
                ' Padding to 72 characters means the Substring(0, 1) reads in the properties below
                ' always find a character.
                Dim rtnBuffer As String = TELTANORSystem.TELTANORNetBase.TELTANORClass.ProcessRequestForUSERSEC("ATTCH" & thetype, 1, 70).PadRight(72, " ")
                _Type(_Type.GetUpperBound(0)) = thetype
                _TypeBuffer(_Type.GetUpperBound(0)) = rtnBuffer
                _CurrentIDIdx = _Type.GetUpperBound(0)
            Else
                For x As Integer = 0 To _Type.GetUpperBound(0)
                    If _Type(x) = thetype Then
                        _CurrentIDIdx = x
                        Exit For
                    End If
                Next
                If _CurrentIDIdx = -1 Then
                    Dim rtnBuffer As String = TELTANORSystem.TELTANORNetBase.TELTANORClass.ProcessRequestForUSERSEC("ATTCH" & thetype, 1, 70).PadRight(72, " ")
                    ReDim Preserve _Type(_Type.GetUpperBound(0) + 1)
                    ReDim Preserve _TypeBuffer(_Type.GetUpperBound(0) + 1)
                    _Type(_Type.GetUpperBound(0)) = thetype
                    _TypeBuffer(_Type.GetUpperBound(0)) = rtnBuffer
                    _CurrentIDIdx = _Type.GetUpperBound(0)
                End If
            End If
        End Sub

        Friend Function GetUsersec(ByVal thetype As String) As String
            Dim rtn As String = ""
            Try
                Setup(thetype)
                If _CurrentIDIdx > -1 Then
                    rtn = _TypeBuffer(_CurrentIDIdx)
                End If
            Catch
            Finally

            End Try
            Return rtn
        End Function

        Default Friend ReadOnly Property AttachmentsEnabled(ByVal thetype As String) As Boolean
            Get
                Try
                    If EntryPoint.HRSocketProxy.ServerDataType <> "QDBI" Then
                        Return False
                    End If
                    Setup(thetype)
                    If _CurrentIDIdx > -1 Then
                        ' The first character sets the level: "1" or "2" enables attachments, and
                        ' anything else disables them.
                        Return _TypeBuffer(_CurrentIDIdx).Substring(0, 1) = "1" Or _TypeBuffer(_CurrentIDIdx).Substring(0, 1) = "2"
                    End If
                    Return False
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Friend ReadOnly Property ViewOnly(ByVal thetype As String) As Boolean
            Get
                Try
                    Setup(thetype)
                    If _CurrentIDIdx > -1 Then
                        ' Only "2" clears view-only. So "1" gives attachments enabled but
                        ' view-only, "0" gives them disabled and view-only, and an exception
                        ' yields True.
                        Return _TypeBuffer(_CurrentIDIdx).Substring(0, 1) <> "2"
                    End If
                    Return False
                Catch ex As Exception
                    Return True
                End Try
            End Get
        End Property
    End Structure
End Class
