<System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Applications.ProgrammingModel.dll", "9.0.0.0")> _
<System.CLSCompliantAttribute(False)> _
Partial Public NotInheritable Class RootProCADApplication
    Inherits RootPro.RootProCAD.ApplicationEntryPoint

    Public Event Startup As EventHandler
    Public Event Shutdown As EventHandler

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub OnStartup()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub FinishInitialization()
        MyBase.FinishInitialization()
        Me.OnStartup()
        RaiseEvent Startup(Me, System.EventArgs.Empty)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub OnShutdown()
        RaiseEvent Shutdown(Me, System.EventArgs.Empty)
        MyBase.OnShutdown()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides ReadOnly Property PrimaryCookie() As String
        Get
            Return "RootProCADApplication"
        End Get
    End Property

End Class
