Namespace App.Constants
    ''' <summary>
    ''' Each member holds the Win32 predefined handle value of the registry root it names.
    ''' </summary>
    Friend Enum RegistryRoot As Integer
        ClassesRoot = &H80000000
        CurrentUser = &H80000001
        LocalMachine = &H80000002
        Users = &H80000003
    End Enum
End Namespace
