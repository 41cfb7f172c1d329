' Stand-in for the host program's remote-key routing: while FBMode isn't Standard, the host hands
' each remote key to AlternativeFBModeController instead of running the actions bound to it.
Public Module modPublic
    Public Interface IAlternativeFBModeController
        Sub TasteGedrückt(ByVal bszCommand As String, ByVal eCommand As Integer, ByVal lAddress As Integer, ByVal EKeyState As Integer)
    End Interface

    Public Enum EnumFBMode
        Standard
        Position
    End Enum

    Public FBMode As EnumFBMode
    Public AlternativeFBModeController As IAlternativeFBModeController
End Module
