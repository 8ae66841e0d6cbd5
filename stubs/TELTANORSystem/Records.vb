' STAND-IN: not the maker's TELTANORSystem library. The GLDSYS records in a fixed layout of the
' stand-in's own (see NOTES.md of the data folder) and the district table.
Namespace Databases.GLDSYS

    ''' <summary>A district: No 1-2, YrNo 3-4, Name 5-34, AcctTitle 35-54, AcNoFields 55, FundLoc 56,
    ''' ObjectLoc 57, then per account field start(2) length(2) delimiter(1) type(1).</summary>
    Public Class DISTRICT
        Public No As String = ""
        Public YrNo As String = ""
        Public Name As String = ""
        Public AcctTitle As String = ""
        Public AcNoFields As Integer
        Public FundLoc As Integer
        Public ObjectLoc As Integer
        Public AcctclassLen As Integer
        Public AcFieldStart(9) As Integer
        Public AcFieldLen(9) As Integer
        Public AcFieldDelim(9) As String
        Public AcFieldType(9) As String

        Public Sub New(ByVal record As String)
            If record Is Nothing Then Return
            No = Mid(record, 1, 2)
            YrNo = Mid(record, 3, 2)
            Name = Mid(record, 5, 30).Trim
            AcctTitle = Mid(record, 35, 20).Trim
            AcNoFields = CInt(Val(Mid(record, 55, 1)))
            FundLoc = CInt(Val(Mid(record, 56, 1)))
            ObjectLoc = CInt(Val(Mid(record, 57, 1)))
            For i As Integer = 0 To AcNoFields - 1
                Dim field As String = Mid(record, 58 + i * 6, 6)
                AcFieldStart(i) = CInt(Val(Mid(field, 1, 2)))
                AcFieldLen(i) = CInt(Val(Mid(field, 3, 2)))
                AcFieldDelim(i) = Mid(field, 5, 1)
                AcFieldType(i) = Mid(field, 6, 1)
                AcctclassLen = AcFieldStart(i) + AcFieldLen(i) - 1
            Next
        End Sub
    End Class

    ''' <summary>A program option: District 1-2, Program 3-8, Data 9-48.</summary>
    Public Class PROGRAM_OPTION
        Public District As String = ""
        Public Program As String = ""
        Public Data As String = ""

        Public Shared Function GetSize(ByVal serverDataType As String) As Integer
            Return 48
        End Function

        Public Function FromString(ByVal record As String, ByVal serverDataType As String) As PROGRAM_OPTION
            Return New PROGRAM_OPTION With {.District = Mid(record, 1, 2), .Program = Mid(record, 3, 6).Trim, .Data = Mid(record, 9, 40)}
        End Function
    End Class

    ''' <summary>A GL transfer header: District 1-2, Year 3-4, Type 5-6, RefNo 7-12, Description 13-42.</summary>
    Public Class D_GL_HEADER
        Public District As String = ""
        Public Year As String = ""
        Public Type As String = ""
        Public RefNo As String = ""
        Public Description As String = ""

        Public Shared Function GetSize(ByVal serverDataType As String) As Integer
            Return 42
        End Function

        Public Function FromString(ByVal record As String, ByVal serverDataType As String) As D_GL_HEADER
            Return New D_GL_HEADER With {.District = Mid(record, 1, 2), .Year = Mid(record, 3, 2), .Type = Mid(record, 5, 2), .RefNo = Mid(record, 7, 6), .Description = Mid(record, 13, 30).Trim}
        End Function
    End Class

    ''' <summary>The CSSF option record: Data 1-20.</summary>
    Public Class CSSF_OPTION
        Public Data As String = ""

        Public Sub New(ByVal record As String)
            If record IsNot Nothing Then Data = Mid(record, 1, 20)
        End Sub

        Public Shared Function GetSize(ByVal serverDataType As String) As Integer
            Return 20
        End Function

        Public Function FromString(ByVal record As String, ByVal serverDataType As String) As CSSF_OPTION
            Return New CSSF_OPTION(record)
        End Function
    End Class

End Namespace

Namespace DB

    ''' <summary>The district table from the XDS master file, with a DataObject column of DISTRICT records.</summary>
    Public Class DistrictRecords
        Public Property GLDistrictDataSet As DataTable

        ''' <summary>The district for the number and year; throws when there is none.</summary>
        Default Public ReadOnly Property Item(ByVal district As String, ByVal year As String) As Databases.GLDSYS.DISTRICT
            Get
                For Each row As DataRow In GLDistrictDataSet.Rows
                    If Val(row("No")) = Val(district) AndAlso Val(row("YrNo")) = Val(year) Then Return CType(row("DataObject"), Databases.GLDSYS.DISTRICT)
                Next
                Throw New KeyNotFoundException("No district " & district & " for year " & year)
            End Get
        End Property

        ''' <summary>"No - Name" of the district.</summary>
        Public Function DisplayDistrict(ByVal district As String, ByVal year As String) As String
            Dim record As Databases.GLDSYS.DISTRICT = Item(district, year)
            Return record.No & " - " & record.Name
        End Function
    End Class

End Namespace
