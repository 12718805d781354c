''' <summary>
''' A single Integer flag, where any nonzero value means the token is elevated.
''' </summary>
Friend Structure TOKEN_ELEVATION
    Friend TokenIsElevated As Integer
End Structure
