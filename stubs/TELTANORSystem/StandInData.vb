' STAND-IN: not the maker's TELTANORSystem library. The data folder every stand-in reads and writes.
' It is the folder named by the environment variable LANLABEX_DATA, or else the folder "data" beside
' the program (the build copies stubs/data there). Its formats are written down in its NOTES.md.
Friend Module StandInData

    Friend ReadOnly Property DataFolder As String
        Get
            Dim folder As String = Environment.GetEnvironmentVariable("LANLABEX_DATA")
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
            Return folder
        End Get
    End Property

    Friend Function DataFile(ByVal name As String) As String
        Return Path.Combine(DataFolder, name)
    End Function

    ''' <summary>The lines of a data file; Nothing when it does not exist.</summary>
    Friend Function ReadLines(ByVal name As String) As String()
        Dim file As String = DataFile(name)
        If Not System.IO.File.Exists(file) Then Return Nothing
        Return System.IO.File.ReadAllLines(file)
    End Function

    ''' <summary>The value of "key=value" in config.txt, or the default.</summary>
    Friend Function Config(ByVal key As String, Optional ByVal defaultValue As String = "") As String
        For Each line As String In If(ReadLines("config.txt"), New String() {})
            Dim at As Integer = line.IndexOf("="c)
            If at > 0 AndAlso String.Equals(line.Substring(0, at).Trim, key, StringComparison.OrdinalIgnoreCase) Then
                Return line.Substring(at + 1).Trim
            End If
        Next
        Return defaultValue
    End Function

    ''' <summary>Records of a "|"-separated file whose first fields match the keys, as their remaining text.</summary>
    Friend Function Lookup(ByVal name As String, ByVal ParamArray keys() As String) As String
        For Each line As String In If(ReadLines(name), New String() {})
            Dim parts() As String = line.Split(New Char() {"|"c}, keys.Length + 1)
            If parts.Length <= keys.Length Then Continue For
            Dim found As Boolean = True
            For i As Integer = 0 To keys.Length - 1
                If Not String.Equals(parts(i), keys(i), StringComparison.OrdinalIgnoreCase) Then found = False
            Next
            If found Then Return parts(keys.Length)
        Next
        Return Nothing
    End Function

End Module
