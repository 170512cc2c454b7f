' Validation outcomes, implicitly numbered from Ok = 0 to Termination = 5.
Option Strict On
Option Explicit On

Namespace Validation
    Public Enum ValidationAction
        Ok
        Redemption
        Warning
        Exclusion
        Rejection
        Termination
    End Enum
End Namespace
