' A stand-in for the CAD's API: the base of an add-in's entry point, and the CAD's calls that start
' and shut down an add-in.

Public MustInherit Class ApplicationEntryPoint
    Public ReadOnly Property Application As Application

    Protected MustOverride ReadOnly Property PrimaryCookie As String

    Protected Overridable Sub FinishInitialization()
    End Sub

    Protected Overridable Sub OnShutdown()
    End Sub

    ''' <summary>The CAD's part: hands the add-in its application and lets it finish starting.</summary>
    Public Sub Connect(ByVal application As Application)
        _Application = application
        FinishInitialization()
    End Sub

    ''' <summary>The CAD's part: shuts the add-in down.</summary>
    Public Sub Disconnect()
        OnShutdown()
    End Sub
End Class
