''' <summary>
''' Lets callers holding only this interface get the parameter object's string form through
''' ToString.
''' </summary>
Public Interface IReportRequestParms

   Function ToString() As String

End Interface
