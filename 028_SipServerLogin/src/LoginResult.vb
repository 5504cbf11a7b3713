''' <summary>
''' Outcome of a login attempt, with NotSet as the zero default.
''' </summary>
Public Enum LoginResult
    NotSet = 0
    Cancel = 1
    Success = 2
    [Error] = 4
End Enum
