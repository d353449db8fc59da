''' <summary>
''' Database login modes, SQL or Windows; values start at 1, so 0 matches neither.
''' </summary>
Public Enum eAuthenticationMode

    SQLAuth = 1
    WindowsAuth = 2

End Enum
