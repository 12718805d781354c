''' <summary>
''' Maps the Windows impersonation levels to integers 0 through 3, in declaration order.
''' </summary>
Friend Enum SECURITY_IMPERSONATION_LEVEL As Integer
    SecurityAnonymous
    SecurityIdentification
    SecurityImpersonation
    SecurityDelegation
End Enum
