' Plays a rocket-launch animation inside the active CAD document, driven by a WinForms timer. On
' load the form writes a parts drawing from an embedded resource to the user's documents folder if
' it is not already there, then opens it. Start looks up named layers and master components in
' that drawing, places two rocket shapes and starts the timer. Each tick advances a frame counter
' through countdown, rising and orbit phases.
Imports System.IO
Imports System.Reflection
Imports RootPro.RootProCAD
Imports RootPro.RootProCAD.Geometry

<System.CLSCompliantAttribute(False)> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Private app As RootPro.RootProCAD.Application
    Private currentAnimationIndex As Integer
    ''' <summary>
    ''' Path of the parts drawing; fileExist records whether it existed before this form wrote it,
    ''' which decides cleanup on close.
    ''' </summary>
    Private rpcdFilePath As String
    Private fileExist As Boolean
    Private layerTable As LayerTable
    Private countdownTextLayer As Layer
    Private launchingPadLayer As Layer
    Private rocket0Layer As Layer
    Private rocketLayer(1) As Layer
    Private earthLayer As Layer
    ''' <summary>
    ''' Frame thresholds used by ChangeAnimationSheet: frames 1 to 4 are countdown, 5 to 16 rising,
    ''' 17 onward orbit.
    ''' </summary>
    Private countdownSecond As Integer = 4
    Private risingSecond As Integer = 16
    Private countdownTextShape As TextShape
    Private rocketComponentShape(1) As DrawComponentShape


    Public Sub New(ByVal app As RootPro.RootProCAD.Application)
        InitializeComponent()
        Me.app = app
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dirPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        rpcdFilePath = dirPath & "\_RootProCADAddInSampleAnimationParts.rpcd"
        fileExist = File.Exists(rpcdFilePath)
        If (Not fileExist) Then
            SaveAnimationPartsFile(rpcdFilePath)
        End If

        app.Documents.Open(rpcdFilePath)
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Only a file this form created is closed and deleted, and only while it is still the
        ' active document, so a pre-existing parts file is left alone.
        If (Not fileExist) Then
            Dim doc As Document = app.ActiveDocument
            If (doc.FullName = rpcdFilePath) Then
                doc.Close()
                File.Delete(rpcdFilePath)
            End If
        End If
    End Sub

    Private Sub SaveAnimationPartsFile(ByVal saveFilePath As String)
        Dim asm As Assembly = Me.GetType().Assembly
        ' The resource is found by assembly name plus ".animationparts.rpcd", so the embedded file
        ' must be named to match.
        Dim stream As Stream = asm.GetManifestResourceStream(asm.GetName().Name & ".animationparts.rpcd")
        Dim fs As New FileStream(saveFilePath, FileMode.Create)
        Dim bw As New BinaryWriter(fs)
        Dim b As Byte() = New Byte(CInt(stream.Length) - 1) {}
        stream.Read(b, 0, b.Length)
        bw.Write(b)
        stream.Close()
        bw.Close()
        fs.Close()
    End Sub

    Private Sub button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button1.Click
        ' The same button stops a running animation; otherwise a click starts again from frame 1.
        If (Timer1.Enabled = True) Then
            Timer1.Enabled = False
            button1.Text = "Start"
            Return
        End If
        Dim doc As Document = app.ActiveDocument
        Dim shapes As ShapeCollection
        Dim i As Integer
        Dim parentLayer As Layer
        Dim childLayers As LayerCollection

        'Retrieve animation part from drawing
        Dim drawing As RootPro.RootProCAD.Drawing = doc.CurrentDrawing

        layerTable = doc.LayerTable
        parentLayer = layerTable.RootLayer
        childLayers = parentLayer.ChildLayers
        ' Layers are found by name under the root layer, so the drawing must contain Countdown,
        ' LaunchingPad, Rocket0, Rocket1, Rocket2 and Earth; the pad is reset visible and Earth
        ' hidden for a fresh run.
        countdownTextLayer = childLayers("Countdown")
        launchingPadLayer = childLayers("LaunchingPad")
        launchingPadLayer.State = ShapeState.Normal
        rocket0Layer = childLayers("Rocket0")
        layerTable.CurrentLayer = rocket0Layer
        rocketLayer(0) = childLayers("Rocket1")
        rocketLayer(1) = childLayers("Rocket2")
        earthLayer = childLayers("Earth")
        earthLayer.State = ShapeState.Hidden

        shapes = drawing.Shapes

        'Remove countdown shape
        If (countdownTextShape IsNot Nothing) Then
            shapes.Remove(countdownTextShape)
            countdownTextShape = Nothing
        End If
        'Remove rocket shapes
        For i = 0 To 1
            If (rocketComponentShape(i) IsNot Nothing) Then
                shapes.Remove(rocketComponentShape(i))
                rocketComponentShape(i) = Nothing
            End If
        Next

        'Get MasterDrawComponent
        Dim components As MasterDrawComponentCollection
        components = doc.MasterDrawComponents
        Dim componentArray(1) As MasterDrawComponent

        'Create DrawComponentShape
        For i = 0 To 1
            ' Master components Rocket1 and Rocket2 become two shapes, both at (430, 300) with
            ' unit scale and no rotation.
            Dim componentName As String = "Rocket" & (i + 1).ToString()
            componentArray(i) = components.Item(componentName)
            Dim position As Point2d
            Dim scaleX As Double
            Dim scaleY As Double
            Dim angle As Double
            position = app.Geometry.CreatePoint(430.0, 300.0)
            scaleX = 1.0
            scaleY = 1.0
            angle = 0.0
            rocketComponentShape(i) = drawing.Shapes.AddDrawComponent(componentArray(i), position, scaleX, scaleY, angle, True)
        Next

        currentAnimationIndex = 0
        Timer1.Enabled = True
        button1.Text = "Stop"
    End Sub


    Private Sub timer1_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ChangeAnimationSheet()
    End Sub

    Private Sub ChangeAnimationSheet()
        Dim doc As Document = app.ActiveDocument
        Dim drawing As RootPro.RootProCAD.Drawing = doc.CurrentDrawing
        currentAnimationIndex += 1


        If currentAnimationIndex <= countdownSecond Then    ' current animation sheet is countdown.
            ' Frame 1 creates the text "3"; later frames show countdownSecond minus the frame, so
            ' frames 2, 3, 4 show 2, 1, 0.
            If currentAnimationIndex = 1 Then
                layerTable.CurrentLayer = countdownTextLayer
                Dim point As Point2d = app.Geometry.CreatePoint(880.0, 450.0)
                countdownTextShape = drawing.Shapes.AddText("3", point, 0.0)
            Else
                Dim ct As Integer = countdownSecond - currentAnimationIndex
                countdownTextShape.Text = ct.ToString
            End If
        Else
            Dim index0 As Integer
            Dim index1 As Integer
            ' With countdownSecond 4 the offset is 1, so index0 = (frame − 1) Mod 2: frame 5 gives
            ' 0, frame 6 gives 1; index1 is always the other shape.
            index0 = (currentAnimationIndex - ((countdownSecond + 1) Mod 2)) Mod 2

            Dim risingSpeed As Double = 100.0
            layerTable.CurrentLayer = rocketLayer(index0)

            index1 = index0 + 1
            If (index1 > 1) Then
                index1 = 0
            End If
            If currentAnimationIndex <= risingSecond Then
                ' Rising animation
                Dim dcs_point As Point2d = rocketComponentShape(index0).Point
                Dim x As Double = dcs_point.X
                Dim y As Double = dcs_point.Y + risingSpeed
                Dim p2d As Point2d = app.Geometry.CreatePoint(x, y)

                rocketComponentShape(index1).Point = p2d
            Else
                ' Runs once, on frame 17, swapping the launch pad for Earth.
                If currentAnimationIndex = (risingSecond + 1) Then
                    launchingPadLayer.State = ShapeState.Hidden
                    earthLayer.State = ShapeState.Normal
                    layerTable.CurrentLayer = earthLayer
                End If
                ' orbitStep cycles 0 to 23 at 15 degrees each around (1700, 1700) with radius 800;
                ' step 0 gives (900, 1700) at angle 360, step 1 about (927.3, 1907.1) at 345.
                Dim orbitStep As Integer = (currentAnimationIndex - (risingSecond + 1)) Mod 24
                Dim radian As Double = Math.PI * 15.0 / 180.0 * orbitStep
                Dim x As Double = 1700.0 - 800.0 * Math.Cos(radian)
                Dim y As Double = 1700.0 + 800.0 * Math.Sin(radian)


                Dim p2d As Point2d = app.Geometry.CreatePoint(x, y)
                rocketComponentShape(index1).Point = p2d
                rocketComponentShape(index1).Angle = 360.0 - 15.0 * orbitStep
            End If
        End If
    End Sub

    Private Sub button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button2.Click
        Me.Close()
    End Sub
End Class
