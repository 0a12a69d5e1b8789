' A stand-in for the CAD's API: the macro commands that add-ins register, and the CAD's way to run
' one by its name as a user does from the menu.

Namespace Command

    Public Delegate Sub MacroCommandCallback()

    Public NotInheritable Class CommandManager
        Private Shared ReadOnly commands As New Dictionary(Of String, MacroCommandCallback)()

        Private Sub New()
        End Sub

        Public Shared Sub AddMacroCommand(ByVal name As String, ByVal callback As MacroCommandCallback)
            commands.Add(name, callback)
        End Sub

        ''' <summary>Removes the command whose callback equals this one: same method, same object.</summary>
        Public Shared Sub RemoveMacroCommand(ByVal callback As MacroCommandCallback)
            For Each pair As KeyValuePair(Of String, MacroCommandCallback) In commands
                If pair.Value.Equals(callback) Then
                    commands.Remove(pair.Key)
                    Return
                End If
            Next
        End Sub

        ''' <summary>The CAD's part: runs a registered command; an unknown name throws KeyNotFoundException.</summary>
        Public Shared Sub RunMacroCommand(ByVal name As String)
            commands(name).Invoke()
        End Sub
    End Class

End Namespace
