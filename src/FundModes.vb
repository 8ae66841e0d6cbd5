''' <summary>
''' Two integer-backed modes: SingleFund stored as 0, CrossFund stored as 1.
''' </summary>
Public Enum FundModes As Integer
   SingleFund = 0
   CrossFund = 1
End Enum
