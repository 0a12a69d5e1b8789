' Does the CAD's part of loading the add-in, and no more: it starts the add-in's entry point with
' the stand-in application, runs the command the add-in registered, as a user does from the CAD's
' menu, and shuts the add-in down once the command's dialog is closed.

Imports RootPro.RootProCAD
Imports RootPro.RootProCAD.Command
Imports RCAddInRocketAnimationVB

Module Program
    <STAThread()>
    Sub Main()
        Dim app As New Application()
        Dim addIn As New RootProCADApplication()
        addIn.Connect(app)
        CommandManager.RunMacroCommand("ロケット発射")
        addIn.Disconnect()
    End Sub
End Module
