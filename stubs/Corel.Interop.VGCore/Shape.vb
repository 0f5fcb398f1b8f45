' Stand-in for the host's interop library: shapes as rectangle bounds in inches, groups of shapes,
' ranges and the selection. No rendering and no path geometry.
Imports System.Runtime.InteropServices

Namespace Corel.Interop.VGCore

    ''' <summary>
    ''' A shape, a group (its Children), or the selection (Children is the document's selection).
    ''' </summary>
    Public Class Shape
        Implements IVGShape

        Friend Layer As Layer
        Friend Children As List(Of Shape)
        Private ReadOnly selectionOf As Document
        Private m_Left, m_Bottom, m_Right, m_Top As Double
        Private m_Fill As New Fill
        Private m_Outline As New Outline
        Private m_Style As New Style

        Friend Sub New(ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double)
            m_Left = Math.Min(Left, Right)
            m_Right = Math.Max(Left, Right)
            m_Bottom = Math.Min(Bottom, Top)
            m_Top = Math.Max(Bottom, Top)
        End Sub

        Friend Sub New(ByVal Members As List(Of Shape))
            Children = Members
        End Sub

        ''' <summary>
        ''' The shape that stands for the document's selected shapes.
        ''' </summary>
        Friend Sub New(ByVal Doc As Document)
            selectionOf = Doc
            Children = Doc.Selection
        End Sub

        Public Property Name As String = "" Implements IVGShape.Name
        Public Property Locked As Boolean Implements IVGShape.Locked
        Public Property Visible As Boolean = True Implements IVGShape.Visible

        Public Property Fill As Fill Implements IVGShape.Fill
            Get
                Return m_Fill
            End Get
            Set(ByVal value As Fill)
                m_Fill = value
            End Set
        End Property

        Public ReadOnly Property Outline As Outline Implements IVGShape.Outline
            Get
                Return m_Outline
            End Get
        End Property

        Public ReadOnly Property Style As Style Implements IVGShape.Style
            Get
                Return m_Style
            End Get
        End Property

        Private ReadOnly Property Document As Document
            Get
                If selectionOf IsNot Nothing Then Return selectionOf
                Return Layer.Page.Document
            End Get
        End Property

        ''' <summary>
        ''' The shapes a command acts on: the selected ones for the selection, else this one.
        ''' </summary>
        Private Function Members() As List(Of Shape)
            If selectionOf IsNot Nothing Then Return New List(Of Shape)(Children)
            Return New List(Of Shape) From {Me}
        End Function

        ''' <summary>
        ''' Left, bottom, right and top of the shapes together.
        ''' </summary>
        Friend Shared Function Union(ByVal Shapes As IEnumerable(Of Shape)) As Double()
            Dim all = Shapes.Select(Function(s) s.Bounds()).ToList()
            If all.Count = 0 Then Return {0, 0, 0, 0}
            Return {all.Min(Function(b) b(0)), all.Min(Function(b) b(1)), all.Max(Function(b) b(2)), all.Max(Function(b) b(3))}
        End Function

        Friend Function Bounds() As Double()
            If Children IsNot Nothing Then Return Union(Children)
            Return {m_Left, m_Bottom, m_Right, m_Top}
        End Function

        Friend Sub MoveBy(ByVal DeltaX As Double, ByVal DeltaY As Double)
            If Children IsNot Nothing Then
                Children.ForEach(Sub(c) c.MoveBy(DeltaX, DeltaY))
                Return
            End If
            m_Left += DeltaX
            m_Right += DeltaX
            m_Bottom += DeltaY
            m_Top += DeltaY
        End Sub

        ''' <summary>
        ''' Scales about the point (OriginX, OriginY).
        ''' </summary>
        Friend Sub Scale(ByVal ScaleX As Double, ByVal ScaleY As Double, ByVal OriginX As Double, ByVal OriginY As Double)
            If Children IsNot Nothing Then
                Children.ForEach(Sub(c) c.Scale(ScaleX, ScaleY, OriginX, OriginY))
                Return
            End If
            Dim l = OriginX + (m_Left - OriginX) * ScaleX, r = OriginX + (m_Right - OriginX) * ScaleX
            Dim b = OriginY + (m_Bottom - OriginY) * ScaleY, t = OriginY + (m_Top - OriginY) * ScaleY
            m_Left = Math.Min(l, r)
            m_Right = Math.Max(l, r)
            m_Bottom = Math.Min(b, t)
            m_Top = Math.Max(b, t)
        End Sub

        ''' <summary>
        ''' A quarter turn about (CenterX, CenterY): centres turn round it, width and height swap.
        ''' </summary>
        Private Sub Turn(ByVal AboutX As Double, ByVal AboutY As Double)
            If Children IsNot Nothing Then
                Children.ForEach(Sub(c) c.Turn(AboutX, AboutY))
                Return
            End If
            Dim x = AboutX - (CenterY - AboutY), y = AboutY + (CenterX - AboutX)
            Dim halfW = (m_Top - m_Bottom) / 2, halfH = (m_Right - m_Left) / 2
            m_Left = x - halfW
            m_Right = x + halfW
            m_Bottom = y - halfH
            m_Top = y + halfH
        End Sub

        ''' <summary>
        ''' Cuts the shape to the rectangle; False when nothing of it is left.
        ''' </summary>
        Friend Function CropTo(ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double) As Boolean
            If Children IsNot Nothing Then
                Children.RemoveAll(Function(c) Not c.CropTo(Left, Bottom, Right, Top))
                Return Children.Count > 0
            End If
            m_Left = Math.Max(m_Left, Left)
            m_Right = Math.Min(m_Right, Right)
            m_Bottom = Math.Max(m_Bottom, Bottom)
            m_Top = Math.Min(m_Top, Top)
            Return m_Right > m_Left AndAlso m_Top > m_Bottom
        End Function

        Friend Function Clone() As Shape
            Dim copy = DirectCast(MemberwiseClone(), Shape)
            copy.Layer = Nothing
            copy.m_Fill = m_Fill.Clone()
            If Children IsNot Nothing Then copy.Children = Children.Select(Function(c) c.Clone()).ToList()
            Return copy
        End Function

        Public Property LeftX As Double Implements IVGShape.LeftX
            Get
                Return Bounds()(0)
            End Get
            Set(ByVal value As Double)
                MoveBy(value - LeftX, 0)
            End Set
        End Property

        Public Property BottomY As Double Implements IVGShape.BottomY
            Get
                Return Bounds()(1)
            End Get
            Set(ByVal value As Double)
                MoveBy(0, value - BottomY)
            End Set
        End Property

        Public Property RightX As Double Implements IVGShape.RightX
            Get
                Return Bounds()(2)
            End Get
            Set(ByVal value As Double)
                MoveBy(value - RightX, 0)
            End Set
        End Property

        Public Property TopY As Double Implements IVGShape.TopY
            Get
                Return Bounds()(3)
            End Get
            Set(ByVal value As Double)
                MoveBy(0, value - TopY)
            End Set
        End Property

        Public Property CenterX As Double Implements IVGShape.CenterX
            Get
                Return (LeftX + RightX) / 2
            End Get
            Set(ByVal value As Double)
                MoveBy(value - CenterX, 0)
            End Set
        End Property

        Public Property CenterY As Double Implements IVGShape.CenterY
            Get
                Return (BottomY + TopY) / 2
            End Get
            Set(ByVal value As Double)
                MoveBy(0, value - CenterY)
            End Set
        End Property

        Public Property SizeWidth As Double Implements IVGShape.SizeWidth
            Get
                Return RightX - LeftX
            End Get
            Set(ByVal value As Double)
                Scale(value / SizeWidth, 1, LeftX, BottomY)
            End Set
        End Property

        Public Property SizeHeight As Double Implements IVGShape.SizeHeight
            Get
                Return TopY - BottomY
            End Get
            Set(ByVal value As Double)
                Scale(1, value / SizeHeight, LeftX, BottomY)
            End Set
        End Property

        ''' <summary>
        ''' A deleted shape leaves its layer and the selection.
        ''' </summary>
        Public Sub Delete() Implements IVGShape.Delete
            For Each s In Members()
                If s.Layer IsNot Nothing Then s.Layer.ShapeList.Remove(s)
                Document.Selection.Remove(s)
            Next
        End Sub

        ''' <summary>
        ''' The copy goes on top of the same layer; the selection stays as it was.
        ''' </summary>
        Public Function Duplicate(Optional ByVal OffsetX As Double = 0.0, Optional ByVal OffsetY As Double = 0.0) As Shape Implements IVGShape.Duplicate
            Dim copy = Clone()
            Layer.Add(copy)
            copy.MoveBy(OffsetX, OffsetY)
            Return copy
        End Function

        ''' <summary>
        ''' Only quarter turns change bounds: an odd number of them swaps width and height.
        ''' </summary>
        Public Sub Rotate(ByVal Angle As Double) Implements IVGShape.Rotate
            If CInt(Angle / 90) Mod 2 <> 0 Then Turn(CenterX, CenterY)
        End Sub

        Public Function Group() As Shape Implements IVGShape.Group
            Return New ShapeRange(Document, Members()).Group()
        End Function

        ''' <summary>
        ''' Each group is replaced by its members, which become the selection.
        ''' </summary>
        Public Sub Ungroup() Implements IVGShape.Ungroup
            Dim doc = Document, shapes = Members()
            doc.Selection.Clear()
            For Each s In shapes
                If s.Children Is Nothing Then
                    doc.Selection.Add(s)
                    Continue For
                End If
                Dim owner = s.Layer
                Dim at = owner.ShapeList.IndexOf(s)
                owner.ShapeList.RemoveAt(at)
                owner.ShapeList.InsertRange(at, s.Children)
                s.Children.ForEach(Sub(c) c.Layer = owner)
                doc.Selection.AddRange(s.Children)
            Next
        End Sub

        Public Sub AddToSelection() Implements IVGShape.AddToSelection
            If Not Document.Selection.Contains(Me) Then Document.Selection.Add(Me)
        End Sub

        Public Sub CreateSelection() Implements IVGShape.CreateSelection
            Dim shapes = Members()
            Document.Selection.Clear()
            Document.Selection.AddRange(shapes)
        End Sub

        Public Sub Copy() Implements IVGShape.Copy
            ' Keeps clones on the Application object instead of putting them on the system
            ' clipboard as the host does.
            Document.Application.Clipboard = Members().Select(Function(s) s.Clone()).ToList()
        End Sub

        ''' <summary>
        ''' The welded shape covers both bounds and goes on this shape's layer.
        ''' </summary>
        Public Function Weld(ByVal TargetShape As Shape, Optional ByVal LeaveSource As Boolean = False, Optional ByVal LeaveTarget As Boolean = False) As Shape Implements IVGShape.Weld
            Dim b = Union({Me, TargetShape})
            Dim welded As New Shape(b(0), b(1), b(2), b(3))
            Layer.Add(welded)
            If Not LeaveSource Then Delete()
            If Not LeaveTarget Then TargetShape.Delete()
            Return welded
        End Function

        Public Function CreateLens(ByVal [Type] As cdrLensType,
                                   <[Optional](), DefaultParameterValue(50.0)> ByVal RateOrMagnification As Double,
                                   <[Optional]()> ByVal Color1 As Color,
                                   <[Optional]()> ByVal Color2 As Color,
                                   Optional ByVal ColorMapPalette As cdrFountainFillBlendType = cdrFountainFillBlendType.cdrDirectFountainFillBlend) As Effect Implements IVGShape.CreateLens
            ' Every argument is ignored and the shape is left as it is; the host applies a lens of
            ' the given type to the shape.
            Return New Effect
        End Function

        ''' <summary>
        ''' "Crop", "CropRectArea" with two corners cuts each shape to that rectangle and drops the
        ''' empty ones; what is left is returned and selected. Other commands do nothing.
        ''' </summary>
        Public Function CustomCommand(ByVal ComponentID As String, ByVal CommandID As String, ByVal ParamArray Parameters As Object()) As Object Implements IVGShape.CustomCommand
            If ComponentID <> "Crop" OrElse CommandID <> "CropRectArea" Then Return Nothing
            Dim x1 = CDbl(Parameters(0)), y1 = CDbl(Parameters(1)), x2 = CDbl(Parameters(2)), y2 = CDbl(Parameters(3))
            Dim kept As New List(Of Shape)
            For Each s In Members()
                If s.CropTo(Math.Min(x1, x2), Math.Min(y1, y2), Math.Max(x1, x2), Math.Max(y1, y2)) Then
                    kept.Add(s)
                Else
                    s.Delete()
                End If
            Next
            Dim result As New ShapeRange(Document, kept)
            result.CreateSelection()
            Return result
        End Function

        ''' <summary>
        ''' Only the centre alignments are followed.
        ''' </summary>
        Public Sub AlignToShape(ByVal [Type] As cdrAlignType, ByVal Shape As Shape, Optional ByVal TextAlignOrigin As cdrTextAlignOrigin = cdrTextAlignOrigin.cdrTextAlignBoundingBox) Implements IVGShape.AlignToShape
            If ([Type] And cdrAlignType.cdrAlignHCenter) = cdrAlignType.cdrAlignHCenter Then CenterX = Shape.CenterX
            If ([Type] And cdrAlignType.cdrAlignVCenter) = cdrAlignType.cdrAlignVCenter Then CenterY = Shape.CenterY
        End Sub

        Public Function CopyToLayer(ByVal Layer As Layer) As Shape Implements IVGShape.CopyToLayer
            Dim copy = Clone()
            Layer.Add(copy)
            Return copy
        End Function

        ''' <summary>
        ''' Distributing spreads the centres evenly between the outermost ones; aligning to the
        ''' centre of the page puts each centre on the page's. Other methods do nothing.
        ''' </summary>
        Public Sub AlignAndDistribute(ByVal MethodH As cdrAlignDistributeH,
                                      ByVal MethodV As cdrAlignDistributeV,
                                      <[Optional](), DefaultParameterValue(cdrAlignShapesTo.cdrAlignShapesToLastSelected)> ByVal AlignTo As cdrAlignShapesTo,
                                      <[Optional](), DefaultParameterValue(cdrDistributeArea.cdrDistributeToSelection)> ByVal DistributeArea As cdrDistributeArea,
                                      <[Optional](), DefaultParameterValue(False)> ByVal UseOutline As Boolean,
                                      <[Optional](), DefaultParameterValue(cdrTextAlignOrigin.cdrTextAlignBoundingBox)> ByVal TextAlignOrigin As cdrTextAlignOrigin,
                                      <[Optional](), DefaultParameterValue(0.0)> ByVal PointX As Double,
                                      <[Optional](), DefaultParameterValue(0.0)> ByVal PointY As Double,
                                      <[Optional]()> ByVal DistributeRect As Rect) Implements IVGShape.AlignAndDistribute
            Dim shapes = Members()
            Dim page = Document.ActivePage
            If MethodH = cdrAlignDistributeH.cdrAlignDistributeHDistributeCenter Then
                Distribute(shapes, Function(s) s.CenterX, Sub(s, c) s.CenterX = c)
            ElseIf MethodH = cdrAlignDistributeH.cdrAlignDistributeHAlignCenter AndAlso AlignTo = cdrAlignShapesTo.cdrAlignShapesToCenterOfPage Then
                shapes.ForEach(Sub(s) s.CenterX = page.SizeWidth / 2)
            End If
            If MethodV = cdrAlignDistributeV.cdrAlignDistributeVDistributeCenter Then
                Distribute(shapes, Function(s) s.CenterY, Sub(s, c) s.CenterY = c)
            ElseIf MethodV = cdrAlignDistributeV.cdrAlignDistributeVAlignCenter AndAlso AlignTo = cdrAlignShapesTo.cdrAlignShapesToCenterOfPage Then
                shapes.ForEach(Sub(s) s.CenterY = page.SizeHeight / 2)
            End If
        End Sub

        Private Shared Sub Distribute(ByVal Shapes As List(Of Shape), ByVal GetCenter As Func(Of Shape, Double), ByVal SetCenter As Action(Of Shape, Double))
            If Shapes.Count < 3 Then Return
            Dim ordered = Shapes.OrderBy(GetCenter).ToList()
            Dim first = GetCenter(ordered.First()), last = GetCenter(ordered.Last())
            For i = 1 To ordered.Count - 2
                SetCenter(ordered(i), first + i * (last - first) / (ordered.Count - 1))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Shapes taken together, from 1.
    ''' </summary>
    Public Class ShapeRange
        Implements IVGShapeRange

        Private ReadOnly document As Document
        Private ReadOnly items As List(Of Shape)

        Friend Sub New(ByVal Doc As Document, ByVal Shapes As IEnumerable(Of Shape))
            document = Doc
            items = New List(Of Shape)(Shapes)
        End Sub

        Default Public ReadOnly Property Item(ByVal IndexOrName As Object) As Shape Implements IVGShapeRange.Item
            Get
                If TypeOf IndexOrName Is String Then Return items.FirstOrDefault(Function(s) s.Name = CStr(IndexOrName))
                Return items(CInt(IndexOrName) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function

        Public Sub Move(ByVal DeltaX As Double, ByVal DeltaY As Double) Implements IVGShapeRange.Move
            items.ForEach(Sub(s) s.MoveBy(DeltaX, DeltaY))
        End Sub

        ''' <summary>
        ''' The group goes on top of the first shape's layer and becomes the selection.
        ''' </summary>
        Public Function Group() As Shape Implements IVGShapeRange.Group
            Dim owner = items(0).Layer
            For Each s In items
                s.Layer.ShapeList.Remove(s)
            Next
            Dim grouped As New Shape(New List(Of Shape)(items))
            owner.Add(grouped)
            grouped.CreateSelection()
            Return grouped
        End Function

        ''' <summary>
        ''' The shapes move to just above the given one, on its layer.
        ''' </summary>
        Public Sub OrderFrontOf(ByVal Shape As Shape) Implements IVGShapeRange.OrderFrontOf
            For Each s In items
                s.Layer.ShapeList.Remove(s)
            Next
            Shape.Layer.ShapeList.InsertRange(Shape.Layer.ShapeList.IndexOf(Shape) + 1, items)
            items.ForEach(Sub(s) s.Layer = Shape.Layer)
        End Sub

        ''' <summary>
        ''' A flip leaves the bounds as they are.
        ''' </summary>
        Public Sub Flip(ByVal Axes As cdrFlipAxes) Implements IVGShapeRange.Flip
        End Sub

        Private ReadOnly Property Bounds As Double()
            Get
                Return Shape.Union(items)
            End Get
        End Property

        Public Property PositionX As Double Implements IVGShapeRange.PositionX
            Get
                ' Always the left edge, whatever the document's ReferencePoint, while the host
                ' measures the position from that reference point.
                Return Bounds(0)
            End Get
            Set(ByVal value As Double)
                Move(value - PositionX, 0)
            End Set
        End Property

        Public Property PositionY As Double Implements IVGShapeRange.PositionY
            Get
                ' Always the top edge, also without regard to ReferencePoint, even though this
                ' stub's default reference point is the bottom-left corner.
                Return Bounds(3)
            End Get
            Set(ByVal value As Double)
                Move(0, value - PositionY)
            End Set
        End Property

        Public Property SizeWidth As Double Implements IVGShapeRange.SizeWidth
            Get
                Return Bounds(2) - Bounds(0)
            End Get
            Set(ByVal value As Double)
                Stretch(value / SizeWidth, 1)
            End Set
        End Property

        Public Property SizeHeight As Double Implements IVGShapeRange.SizeHeight
            Get
                Return Bounds(3) - Bounds(1)
            End Get
            Set(ByVal value As Double)
                Stretch(1, value / SizeHeight)
            End Set
        End Property

        Public Sub CreateSelection() Implements IVGShapeRange.CreateSelection
            document.Selection.Clear()
            document.Selection.AddRange(items)
        End Sub

        ''' <summary>
        ''' Scales about the document's reference point on the range's bounds; a StretchY of 0 means
        ''' the same as StretchX.
        ''' </summary>
        Public Sub Stretch(ByVal StretchX As Double, Optional ByVal StretchY As Double = 0.0, Optional ByVal StretchCharactersSize As Boolean = False) Implements IVGShapeRange.Stretch
            If StretchY = 0 Then StretchY = StretchX
            Dim b = Bounds
            Dim point = document.ReferencePoint
            Dim x = If(point = cdrReferencePoint.cdrTopLeft OrElse point = cdrReferencePoint.cdrMiddleLeft OrElse point = cdrReferencePoint.cdrBottomLeft, b(0),
                    If(point = cdrReferencePoint.cdrTopRight OrElse point = cdrReferencePoint.cdrMiddleRight OrElse point = cdrReferencePoint.cdrBottomRight, b(2), (b(0) + b(2)) / 2))
            Dim y = If(point = cdrReferencePoint.cdrBottomLeft OrElse point = cdrReferencePoint.cdrBottomMiddle OrElse point = cdrReferencePoint.cdrBottomRight, b(1),
                    If(point = cdrReferencePoint.cdrTopLeft OrElse point = cdrReferencePoint.cdrTopMiddle OrElse point = cdrReferencePoint.cdrTopRight, b(3), (b(1) + b(3)) / 2))
            items.ForEach(Sub(s) s.Scale(StretchX, StretchY, x, y))
        End Sub

        Public Sub MoveToLayer(ByVal Layer As Layer) Implements IVGShapeRange.MoveToLayer
            For Each s In items
                s.Layer.ShapeList.Remove(s)
                Layer.Add(s)
            Next
        End Sub

        ''' <summary>
        ''' A new document whose one page, of the active page's size, holds copies of the shapes in
        ''' their places; it becomes the active one.
        ''' </summary>
        Public Function CreateDocumentFrom(Optional ByVal TemporaryDocument As Boolean = False) As Document Implements IVGShapeRange.CreateDocumentFrom
            Dim copy = Document.Create(document.Application, document.ActivePage.SizeWidth, document.ActivePage.SizeHeight)
            copy.Unit = document.Unit
            copy.Rulers.HUnits = document.Rulers.HUnits
            copy.Rulers.VUnits = document.Rulers.VUnits
            items.ForEach(Sub(s) copy.ActiveLayer.Add(s.Clone()))
            document.Application.ActiveDocument = copy
            Return copy
        End Function

        ''' <summary>
        ''' Fills each shape with the colour.
        ''' </summary>
        Public Sub ApplyUniformFill(ByVal Color As Color)
            items.ForEach(Sub(s) s.Fill.UniformColor.CopyAssign(Color))
        End Sub
    End Class

    Public Class Fill
        Private m_Color As New Color
        Private filled As Boolean

        Public Sub ApplyNoFill()
            filled = False
        End Sub

        ''' <summary>
        ''' The colour of a uniform fill; asking for it makes the fill uniform.
        ''' </summary>
        Public ReadOnly Property UniformColor As Color
            Get
                filled = True
                Return m_Color
            End Get
        End Property

        Friend Function Clone() As Fill
            Return New Fill With {.m_Color = m_Color.Clone(), .filled = filled}
        End Function
    End Class

    Public Class Outline
        Private visible As Boolean = True

        Public Sub SetNoOutline()
            visible = False
        End Sub
    End Class

    Public Class Style
        Private styleString As String = ""

        Public Sub StringAssign(ByVal StyleString As String)
            ' Only stores the string; the host applies the style properties it describes to the
            ' shape.
            Me.styleString = StyleString
        End Sub
    End Class

    Public Class Color
        Private red, green, blue As Integer
        Friend Name As String = ""

        Public Sub RGBAssign(ByVal R As Integer, ByVal G As Integer, ByVal B As Integer)
            red = R
            green = G
            blue = B
        End Sub

        ''' <summary>
        ''' The registration colour, which prints on every plate: black on screen.
        ''' </summary>
        Public Sub RegistrationAssign()
            RGBAssign(0, 0, 0)
            Name = "Registration"
        End Sub

        Friend Sub CopyAssign(ByVal Source As Color)
            RGBAssign(Source.red, Source.green, Source.blue)
            Name = Source.Name
        End Sub

        Public Sub SetName(ByVal Name As String)
            Me.Name = Name
        End Sub

        Public ReadOnly Property HexValue As String
            Get
                Return String.Format("#{0:X2}{1:X2}{2:X2}", red, green, blue)
            End Get
        End Property

        ''' <summary>
        ''' Opens a colour picker; True when a colour was chosen.
        ''' </summary>
        Public Function UserAssignEx() As Boolean
            ' A Windows Forms colour dialog stands in for the host's own colour picker.
            Using picker As New System.Windows.Forms.ColorDialog
                If picker.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
                RGBAssign(picker.Color.R, picker.Color.G, picker.Color.B)
                Return True
            End Using
        End Function

        Friend Function Clone() As Color
            Return DirectCast(MemberwiseClone(), Color)
        End Function
    End Class

    Public Class Effect
        Public ReadOnly Property Lens As New EffectLens
    End Class

    ''' <summary>
    ''' Freezing would fix what lies under the lens; the stand-in has no content to fix.
    ''' </summary>
    Public Class EffectLens
        Private frozen As Boolean
        Public Property RemoveFace As Boolean = True

        Public Sub Freeze()
            frozen = True
        End Sub
    End Class

End Namespace
