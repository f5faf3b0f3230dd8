''' <summary>
''' What both converters need to know of the game: its tribes and where it is installed.
''' </summary>
Public Module Populous

    Public Enum tribe
        Blue
        Red
        Yellow
        Green
    End Enum

    Public Class Info
        ''' <summary>
        ''' The game's folder as its installer records it in the registry, or Nothing where the
        ''' game is not installed.
        ''' </summary>
        Public Shared ReadOnly Property InstallPath As String
            Get
                Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Bullfrog Productions Ltd\Populous: The Beginning", "InstallPath", Nothing)
            End Get
        End Property
    End Class
End Module
