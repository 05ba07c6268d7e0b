' Names six integer constants: 0 through 4, and 7.
Namespace App.Modes
    Public Enum StateKind As Integer
        Zero = 0
        One = 1
        Two = 2
        Three = 3
        Four = 4
        Seven = 7
    End Enum
End Namespace
