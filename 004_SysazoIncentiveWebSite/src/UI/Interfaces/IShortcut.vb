' Contract pairing a shortcut script with a key that is set write-only and read back through
' GetShortCutKey.
Namespace UI.Interfaces
    Public Interface IShortcut
        Property ShortcutScript() As String
        WriteOnly Property ShortcutKey() As String
        ReadOnly Property GetShortCutKey(ByVal Full As Boolean) As String
    End Interface
End Namespace
