' Registers a macro command on add-in startup that shows the rocket animation form modally, and
' unregisters it on shutdown.
Imports RootPro.RootProCAD
Imports RootPro.RootProCAD.Command

Partial Public NotInheritable Class RootProCADApplication

    Private Sub RootProCADApplication_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyClass.Startup
        Dim callback As MacroCommandCallback = AddressOf Macro
        CommandManager.AddMacroCommand("ロケット発射", callback)
    End Sub

    Public Sub Macro()
        Dim form As New Form1(Me.Application)
        form.ShowDialog()
        form.Dispose()
    End Sub

    Private Sub RootProCADApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyClass.Shutdown
        ' Removed through a delegate to the same Macro method it was registered with.
        CommandManager.RemoveMacroCommand(AddressOf Macro)
    End Sub


End Class
