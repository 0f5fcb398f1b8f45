' Stand-in for the host's interop library: layers, shape collections and properties held in memory.
Imports System.Runtime.InteropServices

Namespace Corel.Interop.VGCore

    ''' <summary>
    ''' A page's layers: Item(0) is the guides layer, Item(1 to Count) the drawing layers, bottom to
    ''' top; a name gives the first layer of that name, or Nothing.
    ''' </summary>
    Public Class Layers
        Private ReadOnly list As List(Of Layer)

        Friend Sub New(ByVal Layers As List(Of Layer))
            list = Layers
        End Sub

        Default Public ReadOnly Property Item(ByVal IndexOrName As Object) As Layer
            Get
                If TypeOf IndexOrName Is String Then Return list.FirstOrDefault(Function(l) l.Name = CStr(IndexOrName))
                Return list(CInt(IndexOrName))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count - 1
            End Get
        End Property

        Public ReadOnly Property Bottom As Layer
            Get
                Return list(1)
            End Get
        End Property
    End Class

    Public Class Layer
        Implements IVGLayer

        Friend ReadOnly Page As Page
        Friend ReadOnly ShapeList As New List(Of Shape)
        Private ReadOnly guides As Boolean

        Friend Sub New(ByVal Page As Page, ByVal Name As String, ByVal Guides As Boolean)
            Me.Page = Page
            Me.Name = Name
            guides = Guides
        End Sub

        Public Property Name As String Implements IVGLayer.Name
        Public Property Visible As Boolean = True Implements IVGLayer.Visible
        Public ReadOnly Property Properties As New Properties Implements IVGLayer.Properties

        Public ReadOnly Property IsGuidesLayer As Boolean Implements IVGLayer.IsGuidesLayer
            Get
                Return guides
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes Implements IVGLayer.Shapes
            Get
                Return New Shapes(Page.Document, ShapeList)
            End Get
        End Property

        Public Sub Activate() Implements IVGLayer.Activate
            Page.Document.ActiveLayer = Me
        End Sub

        Public Sub Delete() Implements IVGLayer.Delete
            Page.LayerList.Remove(Me)
            Page.Document.Selection.RemoveAll(Function(s) s.Layer Is Me)
        End Sub

        Public Sub MoveAbove(ByVal Layer As Layer) Implements IVGLayer.MoveAbove
            Page.LayerList.Remove(Me)
            Page.LayerList.Insert(Page.LayerList.IndexOf(Layer) + 1, Me)
        End Sub

        ''' <summary>
        ''' The new rectangle goes on top and becomes the selection.
        ''' </summary>
        Public Function CreateRectangle(ByVal Left As Double, ByVal Top As Double, ByVal Right As Double, ByVal Bottom As Double,
                                        Optional ByVal CornerUL As Integer = 0, Optional ByVal CornerUR As Integer = 0,
                                        Optional ByVal CornerLR As Integer = 0, Optional ByVal CornerLL As Integer = 0) As Shape Implements IVGLayer.CreateRectangle
            ' The four corner values are ignored and no rounding is kept, unlike the host, which
            ' rounds the rectangle's corners by them.
            Return AddSelected(New Shape(Left, Bottom, Right, Top))
        End Function

        ''' <summary>
        ''' Bounds only: a Radius2 of 0 gives a circle.
        ''' </summary>
        Public Function CreateEllipse2(ByVal CenterX As Double, ByVal CenterY As Double, ByVal Radius1 As Double,
                                       Optional ByVal Radius2 As Double = 0.0, Optional ByVal StartAngle As Double = 90.0,
                                       Optional ByVal EndAngle As Double = 90.0, Optional ByVal Pie As Boolean = False) As Shape Implements IVGLayer.CreateEllipse2
            If Radius2 = 0 Then Radius2 = Radius1
            Return AddSelected(New Shape(CenterX - Radius1, CenterY - Radius2, CenterX + Radius1, CenterY + Radius2))
        End Function

        ''' <summary>
        ''' Copies of the copied shapes go on top and become the selection; the first is returned.
        ''' </summary>
        Public Function Paste() As Shape Implements IVGLayer.Paste
            ' Pastes the clones that Shape.Copy left on the Application object, not the system
            ' clipboard that the host pastes from.
            Page.Document.Selection.Clear()
            For Each s In Page.Document.Application.Clipboard
                Add(s.Clone())
                Page.Document.Selection.Add(ShapeList.Last())
            Next
            Return Page.Document.Selection.FirstOrDefault()
        End Function

        Friend Sub Add(ByVal Shape As Shape)
            ShapeList.Add(Shape)
            Shape.Layer = Me
        End Sub

        Private Function AddSelected(ByVal Shape As Shape) As Shape
            Add(Shape)
            Shape.CreateSelection()
            Return Shape
        End Function

        Friend Function CloneTo(ByVal Page As Page) As Layer
            Dim copy As New Layer(Page, Name, guides) With {.Visible = Visible}
            copy.Properties.CopyFrom(Properties)
            For Each s In ShapeList
                copy.Add(s.Clone())
            Next
            Return copy
        End Function
    End Class

    ''' <summary>
    ''' The shapes of a layer or page, from 1; a name gives the first shape of that name.
    ''' </summary>
    Public Class Shapes
        Private ReadOnly document As Document
        Private ReadOnly list As List(Of Shape)

        Friend Sub New(ByVal Doc As Document, ByVal Shapes As List(Of Shape))
            document = Doc
            list = Shapes
        End Sub

        Default Public ReadOnly Property Item(ByVal IndexOrName As Object) As Shape
            Get
                If TypeOf IndexOrName Is String Then Return list.FirstOrDefault(Function(s) s.Name = CStr(IndexOrName))
                Return list(CInt(IndexOrName) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public ReadOnly Property All As ShapeRange
            Get
                Return New ShapeRange(document, list)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Values stored by name and id; one never set reads as Nothing.
    ''' </summary>
    Public Class Properties
        Implements IVGProperties

        Private ReadOnly values As New Dictionary(Of String, Object)

        Default Public Property Item(ByVal Name As String, ByVal ID As Integer) As Object Implements IVGProperties.Item
            Get
                Dim value As Object = Nothing
                values.TryGetValue(Name & ":" & ID, value)
                Return value
            End Get
            Set(ByVal value As Object)
                values(Name & ":" & ID) = value
            End Set
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return values.Values.GetEnumerator()
        End Function

        Friend Sub CopyFrom(ByVal Other As Properties)
            For Each pair In Other.values
                values(pair.Key) = pair.Value
            Next
        End Sub
    End Class

End Namespace
