' A stand-in for the CAD's API: the application, its open documents and their drawings. It keeps
' the add-in's data in memory and draws nothing on a screen.

Public Class Application
    Public ReadOnly Property Documents As New DocumentCollection()
    Public ReadOnly Property Geometry As New Geometry.GeometryFactory()

    ''' <summary>The document opened last among those still open, or Nothing.</summary>
    Public ReadOnly Property ActiveDocument As Document
        Get
            Return Documents.LastOrDefault()
        End Get
    End Property
End Class

Public Class DocumentCollection
    Inherits Collection(Of Document)

    ''' <summary>Reads the drawing file at the path and makes it the active document.</summary>
    Public Function Open(ByVal path As String) As Document
        Dim doc As New Document(Me, path)
        Add(doc)
        Return doc
    End Function
End Class

''' <summary>
''' A drawing file, read as text: each line "layer NAME" adds a child layer of the root layer and each
''' line "component NAME" a master draw component.
''' </summary>
Public Class Document
    Private ReadOnly owner As DocumentCollection

    Friend Sub New(ByVal owner As DocumentCollection, ByVal path As String)
        Me.owner = owner
        FullName = path
        For Each line As String In File.ReadAllLines(path)
            Dim words As String() = line.Split(New Char() {" "c}, 2)
            Select Case words(0)
                Case "layer"
                    LayerTable.RootLayer.ChildLayers.Add(New Layer(words(1)))
                Case "component"
                    MasterDrawComponents.Add(New MasterDrawComponent(words(1)))
            End Select
        Next
        CurrentDrawing = New Drawing(LayerTable)
    End Sub

    Public ReadOnly Property FullName As String
    Public ReadOnly Property LayerTable As New LayerTable()
    Public ReadOnly Property MasterDrawComponents As New MasterDrawComponentCollection()
    Public ReadOnly Property CurrentDrawing As Drawing

    Public Sub Close()
        owner.Remove(Me)
    End Sub
End Class

Public Class Drawing
    Public ReadOnly Property Shapes As ShapeCollection

    Friend Sub New(ByVal layerTable As LayerTable)
        Shapes = New ShapeCollection(layerTable)
    End Sub
End Class
