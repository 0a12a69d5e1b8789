Imports RootPro.RootProCAD
Imports RootPro.RootProCAD.Command
Imports RCAddInRocketAnimationVB
Imports CadApplication = RootPro.RootProCAD.Application

' Each test starts the add-in as the example does, runs its command and works the dialog from
' inside its modal loop, then closes it with its Close button and shuts the add-in down.
Public Class AddInTests
    ''' <summary>
    ''' The name the add-in registers its command under; running it by this name is what opens the
    ''' dialog that every test drives.
    ''' </summary>
    Private Const CommandName As String = "ロケット発射"
    ''' <summary>
    ''' The parts drawing is expected at this fixed name in the user's Personal folder; the tests
    ''' check that it is written, opened, kept when it was already there, and deleted on close.
    ''' </summary>
    Private ReadOnly partsPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "_RootProCADAddInSampleAnimationParts.rpcd")
    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test gets its own application and
    ''' its own list of open documents.
    ''' </summary>
    Private ReadOnly app As New CadApplication()

    ''' <summary>
    ''' RunMacroCommand only returns once the modal dialog closes, so the work is done from an Idle
    ''' handler that runs inside the dialog's message loop; the Close button is clicked even when
    ''' inDialog fails, and the failure is rethrown only after the add-in is shut down.
    ''' </summary>
    Private Sub RunDialog(ByVal inDialog As Action(Of Form1))
        Dim addIn As New RootProCADApplication()
        addIn.Connect(app)
        Dim failure As Exception = Nothing
        Dim onIdle As EventHandler = Nothing
        onIdle = Sub(sender, e)
                     ' The handler detaches itself first, since Idle fires again every time the
                     ' message queue empties.
                     RemoveHandler System.Windows.Forms.Application.Idle, onIdle
                     ' Single throws unless exactly one Form1 is open, which catches a dialog that
                     ' never opened or opened twice.
                     Dim form As Form1 = System.Windows.Forms.Application.OpenForms.OfType(Of Form1)().Single()
                     Try
                         inDialog(form)
                     Catch ex As Exception
                         ' The failure is kept, not thrown, so the dialog is still closed below; a
                         ' throw here would leave the modal loop running and the test hanging.
                         failure = ex
                     End Try
                     ' button2 is the Close button; clicking it ends the modal loop, so
                     ' RunMacroCommand returns.
                     CType(form.Controls("button2"), Button).PerformClick()
                 End Sub
        AddHandler System.Windows.Forms.Application.Idle, onIdle
        Try
            CommandManager.RunMacroCommand(CommandName)
        Finally
            ' The command table is Shared, so the add-in is shut down even when the command
            ' throws; a command left registered would outlive this test.
            addIn.Disconnect()
        End Try
        ' ExceptionDispatchInfo rethrows the caught failure with its original stack trace, rather
        ' than one starting here.
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' button1 toggles between Start and Stop; its text is asserted after each click.
    ''' </summary>
    Private Shared Sub Click(ByVal form As Form1)
        CType(form.Controls("button1"), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' The private timer handler is called directly by reflection, so a test steps the animation
    ''' one tick at a time instead of waiting on the real timer.
    ''' </summary>
    Private Shared Sub Tick(ByVal form As Form1)
        GetType(Form1).GetMethod("timer1_Tick_1", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {form, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Timer1 is not public, so it is read by reflection; Enabled shows whether Start or Stop left
    ''' the timer running.
    ''' </summary>
    Private Shared Function TimerRuns(ByVal form As Form1) As Boolean
        Return CType(GetType(Form1).GetProperty("Timer1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Timer).Enabled
    End Function

    ''' <summary>
    ''' The lookup is by name, so an unknown layer throws KeyNotFoundException instead of returning
    ''' Nothing.
    ''' </summary>
    Private Function Layer(ByVal name As String) As Layer
        Return app.ActiveDocument.LayerTable.RootLayer.ChildLayers(name)
    End Function

    Private Function Rocket(ByVal componentName As String) As DrawComponentShape
        ' Single fails if there is no placed component with this master's name, or if there is
        ' more than one.
        Return app.ActiveDocument.CurrentDrawing.Shapes.OfType(Of DrawComponentShape)().Single(Function(s) s.Component.Name = componentName)
    End Function

    ''' <summary>
    ''' The last argument compares the two values rounded to 6 decimal places.
    ''' </summary>
    Private Shared Sub AssertAt(ByVal shape As Shape, ByVal x As Double, ByVal y As Double)
        Assert.Equal(x, shape.Point.X, 6)
        Assert.Equal(y, shape.Point.Y, 6)
    End Sub

    <Fact>
    Public Sub StartingRegistersTheCommandAndShuttingDownRemovesIt()
        Dim opened As Boolean = False
        RunDialog(Sub(form) opened = True)
        Assert.True(opened)
        ' After Disconnect the name is unknown, so running it throws; this shows that shutting
        ' down removed the command.
        Assert.Throws(Of KeyNotFoundException)(Sub() CommandManager.RunMacroCommand(CommandName))
    End Sub

    <Fact>
    Public Sub LoadWritesThePartsDrawingAndOpensIt()
        RunDialog(Sub(form)
                      ' These checks run while the dialog is open, because closing it deletes the
                      ' file and closes the document.
                      Assert.True(File.Exists(partsPath))
                      Assert.EndsWith("_RootProCADAddInSampleAnimationParts.rpcd", app.ActiveDocument.FullName)
                      Assert.Equal("Earth", Layer("Earth").Name)
                  End Sub)
    End Sub

    <Fact>
    Public Sub APartsFileAlreadyThereIsNeitherOverwrittenNorDeleted()
        ' The stub reads this line as a layer named Mine; finding that layer later shows the
        ' add-in opened the existing file instead of writing its own.
        File.WriteAllText(partsPath, "layer Mine" & vbLf)
        Try
            RunDialog(Sub(form) Assert.Equal("Mine", Layer("Mine").Name))
            Assert.Equal("layer Mine" & vbLf, File.ReadAllText(partsPath))
        Finally
            File.Delete(partsPath)
        End Try
    End Sub

    <Fact>
    Public Sub StartPlacesTheRocketsAndRunsTheTimer()
        RunDialog(Sub(form)
                      ' The states are first set to the opposite of what Start should leave, so
                      ' the asserts below show that Start set them.
                      Layer("LaunchingPad").State = ShapeState.Hidden
                      Layer("Earth").State = ShapeState.Normal
                      Click(form)
                      Assert.Equal(ShapeState.Normal, Layer("LaunchingPad").State)
                      Assert.Equal(ShapeState.Hidden, Layer("Earth").State)
                      AssertAt(Rocket("Rocket1"), 430, 300)
                      AssertAt(Rocket("Rocket2"), 430, 300)
                      Assert.True(TimerRuns(form))
                      Assert.Equal("Stop", form.Controls("button1").Text)

                      ' A tick adds the countdown text; Stop and Start then leave just the two
                      ' rockets, so a restart removes that text.
                      Tick(form)
                      Click(form)
                      Click(form)
                      Assert.Equal(2, app.ActiveDocument.CurrentDrawing.Shapes.Count)
                      Assert.Equal(2, app.ActiveDocument.CurrentDrawing.Shapes.OfType(Of DrawComponentShape)().Count())
                  End Sub)
    End Sub

    <Fact>
    Public Sub StopStopsTheTimerAndLeavesTheShapes()
        RunDialog(Sub(form)
                      Click(form)
                      ' After six ticks Rocket2 has moved once and Rocket1 once, as the next test
                      ' traces, and the countdown text is still there: three shapes.
                      For i As Integer = 1 To 6
                          Tick(form)
                      Next
                      Click(form)
                      Assert.False(TimerRuns(form))
                      Assert.Equal("Start", form.Controls("button1").Text)
                      AssertAt(Rocket("Rocket2"), 430, 400)
                      AssertAt(Rocket("Rocket1"), 430, 500)
                      Assert.Equal(3, app.ActiveDocument.CurrentDrawing.Shapes.Count)
                  End Sub)
    End Sub

    <Fact>
    Public Sub TicksCountDownThenClimbThenOrbit()
        RunDialog(Sub(form)
                      Click(form)
                      ' Ticks 1 to 4 show 3, 2, 1 and 0; Single shows that each tick replaces the
                      ' one text shape instead of adding another.
                      For Each expected As String In New String() {"3", "2", "1", "0"}
                          Tick(form)
                          Dim text As TextShape = app.ActiveDocument.CurrentDrawing.Shapes.OfType(Of TextShape)().Single()
                          Assert.Equal(expected, text.Text)
                          Assert.Equal("Countdown", text.Layer.Name)
                      Next
                      ' Tick 5 moves Rocket2 up from 300 to 400, and tick 6 moves Rocket1 up to
                      ' 500.
                      Tick(form)
                      AssertAt(Rocket("Rocket2"), 430, 400)
                      Tick(form)
                      AssertAt(Rocket("Rocket1"), 430, 500)
                      For tickIndex As Integer = 7 To 16
                          Tick(form)
                      Next
                      Assert.Equal(ShapeState.Normal, Layer("LaunchingPad").State)
                      ' Tick 17 swaps the layers and puts Rocket2 at (900, 1700) with angle 360.
                      Tick(form)
                      Assert.Equal(ShapeState.Hidden, Layer("LaunchingPad").State)
                      Assert.Equal(ShapeState.Normal, Layer("Earth").State)
                      AssertAt(Rocket("Rocket2"), 900, 1700)
                      Assert.Equal(360.0, Rocket("Rocket2").Angle)
                      ' Six more ticks, 18 to 23, bring Rocket2 to (1700, 2500) with angle 270.
                      For tickIndex As Integer = 18 To 23
                          Tick(form)
                      Next
                      AssertAt(Rocket("Rocket2"), 1700, 2500)
                      Assert.Equal(270.0, Rocket("Rocket2").Angle)
                  End Sub)
    End Sub

    <Fact>
    Public Sub CloseClosesThePartsDocumentAndDeletesTheFile()
        RunDialog(Sub(form) Assert.True(File.Exists(partsPath)))
        Assert.False(File.Exists(partsPath))
        ' Once the parts document is closed, no document is left open, so ActiveDocument is
        ' Nothing.
        Assert.Null(app.ActiveDocument)
    End Sub

    <Fact>
    Public Sub CloseLeavesTheFileWhenAnotherDocumentIsActive()
        ' GetTempFileName creates an empty file, which the stub opens as a drawing with no lines;
        ' opening it inside the dialog makes it the active document.
        Dim otherPath As String = Path.GetTempFileName()
        Try
            RunDialog(Sub(form) app.Documents.Open(otherPath))
            Assert.True(File.Exists(partsPath))
            Assert.Equal(otherPath, app.ActiveDocument.FullName)
        Finally
            ' The add-in leaves the parts file in this case, so the test deletes it itself.
            File.Delete(partsPath)
            File.Delete(otherPath)
        End Try
    End Sub
End Class
