' A stand-in for the CAD's API: the shapes of a drawing and the master draw components they place.
' Shapes keep their place and layer; nothing is drawn.

Imports RootPro.RootProCAD.Geometry

Public Class ShapeCollection
    Inherits Collection(Of Shape)

    Private ReadOnly layerTable As LayerTable

    Friend Sub New(ByVal layerTable As LayerTable)
        Me.layerTable = layerTable
    End Sub

    Public Function AddText(ByVal text As String, ByVal point As Point2d, ByVal angle As Double) As TextShape
        Dim shape As New TextShape() With {.Text = text}
        Place(shape, point, angle)
        Return shape
    End Function

    ''' <summary>Nothing is drawn, so the scales and the last flag are taken and not kept.</summary>
    Public Function AddDrawComponent(ByVal component As MasterDrawComponent, ByVal point As Point2d, ByVal scaleX As Double, ByVal scaleY As Double, ByVal angle As Double, ByVal flag As Boolean) As DrawComponentShape
        Dim shape As New DrawComponentShape() With {.Component = component}
        Place(shape, point, angle)
        Return shape
    End Function

    Private Sub Place(ByVal shape As Shape, ByVal point As Point2d, ByVal angle As Double)
        shape.Layer = layerTable.CurrentLayer
        shape.Point = point
        shape.Angle = angle
        Add(shape)
    End Sub
End Class

Public MustInherit Class Shape
    Public Property Layer As Layer
    Public Property Point As Point2d
    Public Property Angle As Double
End Class

Public Class TextShape
    Inherits Shape
    Public Property Text As String
End Class

Public Class DrawComponentShape
    Inherits Shape
    Public Property Component As MasterDrawComponent
End Class

Public Class MasterDrawComponent
    Friend Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Public ReadOnly Property Name As String
End Class

''' <summary>Components looked up by name; a name that is not there throws KeyNotFoundException.</summary>
Public Class MasterDrawComponentCollection
    Inherits KeyedCollection(Of String, MasterDrawComponent)

    Protected Overrides Function GetKeyForItem(ByVal item As MasterDrawComponent) As String
        Return item.Name
    End Function
End Class
