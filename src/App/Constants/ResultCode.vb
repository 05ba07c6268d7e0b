Namespace App.Constants
    Friend Enum ResultCode As Integer
        Lowest = &H80000000
        Second = &H80000001
        Third = &H80000002
        Fourth = &H80000003
    End Enum
End Namespace
