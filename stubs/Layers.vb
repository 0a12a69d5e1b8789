' A stand-in for the CAD's API: layers, and whether what is on them is shown.

Public Enum ShapeState
    Normal
    Hidden
End Enum

Public Class LayerTable
    Public ReadOnly Property RootLayer As New Layer("")
    ''' <summary>The layer that new shapes are put on.</summary>
    Public Property CurrentLayer As Layer = RootLayer
End Class

Public Class Layer
    Friend Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Public ReadOnly Property Name As String
    Public ReadOnly Property ChildLayers As New LayerCollection()
    Public Property State As ShapeState
End Class

''' <summary>Layers looked up by name; a name that is not there throws KeyNotFoundException.</summary>
Public Class LayerCollection
    Inherits KeyedCollection(Of String, Layer)

    Protected Overrides Function GetKeyForItem(ByVal item As Layer) As String
        Return item.Name
    End Function
End Class
