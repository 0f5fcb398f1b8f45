' Stand-in for the host's interop library: documents and pages held in memory. Sizes and positions
' are in inches, with the origin at the page's bottom-left corner.
Imports System.Runtime.InteropServices

Namespace Corel.Interop.VGCore

    Public Class Document
        Implements IVGDocument

        Private ReadOnly m_Application As Application
        Friend ReadOnly PageList As New List(Of Page)
        Friend ActivePage As Page
        Friend ActiveLayer As Layer
        Friend ReadOnly Selection As New List(Of Shape)
        ''' <summary>
        ''' Unit is only stored: every position and size in this stub stays in inches whatever it is
        ''' set to, while the host reads and writes measurements in the document's unit.
        ''' </summary>
        Private m_Unit As cdrUnit = cdrUnit.cdrInch
        Private m_Rulers As New Rulers
        Private m_Palette As New Palette
        Private ReadOnly m_Window As New Window
        ' What BeginCommandGroup noted, for Undo to put back.
        Private undoLayers As Dictionary(Of Page, List(Of Layer))
        Private undoShapes As Dictionary(Of Layer, List(Of Shape))
        Private undoActiveLayer As Layer
        Private undoSelection As List(Of Shape)

        Friend Sub New(ByVal App As Application)
            m_Application = App
        End Sub

        ''' <summary>
        ''' A document of one page with one layer, which is active.
        ''' </summary>
        Friend Shared Function Create(ByVal App As Application, ByVal Width As Double, ByVal Height As Double) As Document
            Dim doc As New Document(App)
            doc.ActivePage = New Page(doc, Width, Height)
            doc.PageList.Add(doc.ActivePage)
            doc.ActiveLayer = doc.ActivePage.CreateLayer("Layer 1")
            Return doc
        End Function

        Friend ReadOnly Property Application As Application
            Get
                Return m_Application
            End Get
        End Property

        Public Property Name As String = "" Implements IVGDocument.Name

        Public ReadOnly Property Pages As Pages Implements IVGDocument.Pages
            Get
                Return New Pages(PageList)
            End Get
        End Property

        Public Property ReferencePoint As cdrReferencePoint = cdrReferencePoint.cdrBottomLeft Implements IVGDocument.ReferencePoint

        Public ReadOnly Property ActiveWindow As Window Implements IVGDocument.ActiveWindow
            Get
                Return m_Window
            End Get
        End Property

        Public Property Unit As cdrUnit Implements IVGDocument.Unit
            Get
                Return m_Unit
            End Get
            Set(ByVal value As cdrUnit)
                m_Unit = value
            End Set
        End Property

        Public ReadOnly Property Rulers As Rulers Implements IVGDocument.Rulers
            Get
                Return m_Rulers
            End Get
        End Property

        Public ReadOnly Property MasterPage As Page Implements IVGDocument.MasterPage
            Get
                ' The stand-in's pages keep their own sizes; the master page is the active page.
                Return ActivePage
            End Get
        End Property

        Public ReadOnly Property Palette As Palette Implements IVGDocument.Palette
            Get
                Return m_Palette
            End Get
        End Property

        Public Sub ClearSelection() Implements IVGDocument.ClearSelection
            Selection.Clear()
        End Sub

        ''' <summary>
        ''' Notes each page's layers, each layer's shapes, the active layer and the selection.
        ''' </summary>
        Public Sub BeginCommandGroup(<[Optional]()> ByVal CommandName As String) Implements IVGDocument.BeginCommandGroup
            undoLayers = New Dictionary(Of Page, List(Of Layer))
            undoShapes = New Dictionary(Of Layer, List(Of Shape))
            For Each p In PageList
                undoLayers(p) = New List(Of Layer)(p.LayerList)
                For Each l In p.LayerList
                    undoShapes(l) = New List(Of Shape)(l.ShapeList)
                Next
            Next
            undoActiveLayer = ActiveLayer
            undoSelection = New List(Of Shape)(Selection)
        End Sub

        ''' <summary>
        ''' Empty in this stub, since BeginCommandGroup already takes the whole snapshot; in the
        ''' host this closes the group so that its actions undo as one step.
        ''' </summary>
        Public Sub EndCommandGroup() Implements IVGDocument.EndCommandGroup
        End Sub

        ''' <summary>
        ''' Puts back what the last command group noted.
        ''' </summary>
        Public Sub Undo(Optional ByVal Levels As Integer = 0) Implements IVGDocument.Undo
            ' Levels is ignored: this stub puts back only the one snapshot from the last
            ' BeginCommandGroup, and only once, whereas the host steps back through its undo
            ' history by the given number of levels.
            If undoLayers Is Nothing Then Return
            For Each p In undoLayers.Keys
                p.LayerList.Clear()
                p.LayerList.AddRange(undoLayers(p))
            Next
            For Each l In undoShapes.Keys
                l.ShapeList.Clear()
                l.ShapeList.AddRange(undoShapes(l))
                For Each s In l.ShapeList
                    s.Layer = l
                Next
            Next
            ActiveLayer = undoActiveLayer
            Selection.Clear()
            Selection.AddRange(undoSelection)
            ClearUndoList()
        End Sub

        Public Sub ClearUndoList() Implements IVGDocument.ClearUndoList
            undoLayers = Nothing
            undoShapes = Nothing
        End Sub

        ''' <summary>
        ''' Only the size of the image is known here: the filter writes a blank placeholder of the
        ''' exported bounds (the selection's or the current page's) at the given resolution.
        ''' </summary>
        Public Function ExportBitmap(ByVal FileName As String,
                                     ByVal Filter As cdrFilter,
                                     <[Optional](), DefaultParameterValue(cdrExportRange.cdrCurrentPage)> ByVal Range As cdrExportRange,
                                     <[Optional](), DefaultParameterValue(cdrImageType.cdrRGBColorImage)> ByVal ImageType As cdrImageType,
                                     <[Optional](), DefaultParameterValue(0)> ByVal Width As Integer,
                                     <[Optional](), DefaultParameterValue(0)> ByVal Height As Integer,
                                     <[Optional](), DefaultParameterValue(72)> ByVal ResolutionX As Integer,
                                     <[Optional](), DefaultParameterValue(72)> ByVal ResolutionY As Integer,
                                     <[Optional](), DefaultParameterValue(cdrAntiAliasingType.cdrNormalAntiAliasing)> ByVal AntiAliasingType As cdrAntiAliasingType,
                                     <[Optional](), DefaultParameterValue(False)> ByVal Dithered As Boolean,
                                     <[Optional](), DefaultParameterValue(False)> ByVal Transparent As Boolean,
                                     <[Optional](), DefaultParameterValue(True)> ByVal UseColorProfile As Boolean,
                                     <[Optional](), DefaultParameterValue(False)> ByVal MaintainLayers As Boolean,
                                     <[Optional](), DefaultParameterValue(cdrCompressionType.cdrCompressionNone)> ByVal Compression As cdrCompressionType,
                                     <[Optional]()> ByVal PaletteOptions As StructPaletteOptions,
                                     <[Optional]()> ByVal ExportArea As Rect) As ExportFilter Implements IVGDocument.ExportBitmap
            ' Filter, ImageType, anti-aliasing, dithering, transparency, colour profile, layers,
            ' compression, palette options and ExportArea are all ignored; unlike the host,
            ' nothing of the drawing is rendered.
            Dim b As Double() = {0, 0, ActivePage.SizeWidth, ActivePage.SizeHeight}
            If Range = cdrExportRange.cdrSelection Then b = Shape.Union(Selection)
            If Width <= 0 Then Width = CInt(Math.Ceiling((b(2) - b(0)) * ResolutionX))
            If Height <= 0 Then Height = CInt(Math.Ceiling((b(3) - b(1)) * ResolutionY))
            Return New ExportFilter(FileName, Math.Max(Width, 1), Math.Max(Height, 1))
        End Function

        ''' <summary>
        ''' A new document of copies, which becomes the active one.
        ''' </summary>
        Public Function Duplicate() As Document Implements IVGDocument.Duplicate
            Dim copy As New Document(m_Application)
            copy.m_Unit = m_Unit
            copy.m_Rulers = m_Rulers.Clone()
            copy.m_Palette = m_Palette.Clone()
            For Each p In PageList
                copy.PageList.Add(p.CloneTo(copy))
            Next
            copy.ActivePage = copy.PageList(PageList.IndexOf(ActivePage))
            copy.ActiveLayer = copy.ActivePage.LayerList(ActivePage.LayerList.IndexOf(ActiveLayer))
            m_Application.ActiveDocument = copy
            Return copy
        End Function
    End Class

    ''' <summary>
    ''' The pages of a document, from 1.
    ''' </summary>
    Public Class Pages
        Private ReadOnly list As List(Of Page)

        Friend Sub New(ByVal Pages As List(Of Page))
            list = Pages
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Page
            Get
                Return list(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public ReadOnly Property First As Page
            Get
                Return list.First()
            End Get
        End Property

        Public ReadOnly Property Last As Page
            Get
                Return list.Last()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A page: Layers(0) is its guides layer, Layers(1 to Count) its drawing layers, bottom to top.
    ''' </summary>
    Public Class Page
        Friend ReadOnly Document As Document
        Friend ReadOnly LayerList As New List(Of Layer)
        Private m_Width, m_Height As Double

        Friend Sub New(ByVal Doc As Document, ByVal Width As Double, ByVal Height As Double)
            Document = Doc
            m_Width = Width
            m_Height = Height
            LayerList.Add(New Layer(Me, "Guides", True))
        End Sub

        Public Property Name As String = "Page 1"
        Public ReadOnly Property Properties As New Properties

        Public ReadOnly Property Index As Integer
            Get
                Return Document.PageList.IndexOf(Me) + 1
            End Get
        End Property

        Public ReadOnly Property Layers As Layers
            Get
                Return New Layers(LayerList)
            End Get
        End Property

        ''' <summary>
        ''' The shapes of all its drawing layers.
        ''' </summary>
        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Document, LayerList.Skip(1).SelectMany(Function(l) l.ShapeList).ToList())
            End Get
        End Property

        Public Property SizeWidth As Double
            Get
                Return m_Width
            End Get
            Set(ByVal value As Double)
                SetSize(value, m_Height)
            End Set
        End Property

        Public Property SizeHeight As Double
            Get
                Return m_Height
            End Get
            Set(ByVal value As Double)
                SetSize(m_Width, value)
            End Set
        End Property

        ''' <summary>
        ''' Grows or shrinks the page about its centre: the shapes keep their place relative to it.
        ''' </summary>
        Public Sub SetSize(ByVal Width As Double, ByVal Height As Double)
            For Each l In LayerList
                For Each s In l.ShapeList
                    s.MoveBy((Width - m_Width) / 2, (Height - m_Height) / 2)
                Next
            Next
            m_Width = Width
            m_Height = Height
        End Sub

        Public Sub Delete()
            Document.PageList.Remove(Me)
            If Document.ActivePage Is Me Then
                Document.ActivePage = Document.PageList.First()
                Document.ActiveLayer = Document.ActivePage.LayerList.Last()
            End If
        End Sub

        ''' <summary>
        ''' A new layer on top of the others.
        ''' </summary>
        Public Function CreateLayer(ByVal LayerName As String) As Layer
            Dim l As New Layer(Me, LayerName, False)
            LayerList.Add(l)
            Return l
        End Function

        Friend Function CloneTo(ByVal Doc As Document) As Page
            Dim copy As New Page(Doc, m_Width, m_Height) With {.Name = Name}
            copy.Properties.CopyFrom(Properties)
            copy.LayerList.Clear()
            For Each l In LayerList
                copy.LayerList.Add(l.CloneTo(copy))
            Next
            Return copy
        End Function
    End Class

    Public Class Rulers
        Public Property HUnits As cdrUnit = cdrUnit.cdrInch
        Public Property VUnits As cdrUnit = cdrUnit.cdrInch

        Friend Function Clone() As Rulers
            Return DirectCast(MemberwiseClone(), Rulers)
        End Function
    End Class

    Public Class Window
        Public ReadOnly Property ActiveView As New View
    End Class

    Public Class View
        ''' <summary>
        ''' Nothing is drawn by the stand-in, so there is no view to fit.
        ''' </summary>
        Public Sub ToFitPage()
        End Sub
    End Class

    ''' <summary>
    ''' The document's named colours, from 1.
    ''' </summary>
    Public Class Palette
        Private colors As New List(Of Color)

        ''' <summary>
        ''' The index of the first colour of that name, 0 when there is none.
        ''' </summary>
        Public Function FindColor(ByVal Name As String) As Integer
            Return colors.FindIndex(Function(c) c.Name = Name) + 1
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Color
            Get
                Return colors(Index - 1)
            End Get
        End Property

        Public Sub AddColor(ByVal Color As Color)
            colors.Add(Color.Clone())
        End Sub

        Friend Function Clone() As Palette
            Return New Palette With {.colors = colors.Select(Function(c) c.Clone()).ToList()}
        End Function
    End Class

    ''' <summary>
    ''' Writes the exported image when finished: a blank placeholder, as nothing is rendered.
    ''' </summary>
    Public Class ExportFilter
        Private ReadOnly fileName As String
        Private ReadOnly width, height As Integer

        Friend Sub New(ByVal FileName As String, ByVal Width As Integer, ByVal Height As Integer)
            Me.fileName = FileName
            Me.width = Width
            Me.height = Height
        End Sub

        Public Sub Finish()
            ' Always writes a PNG of white pixels, whatever filter ExportBitmap was given; the
            ' host writes the rendered drawing in the chosen format.
            Using image As New System.Drawing.Bitmap(width, height)
                Using g = System.Drawing.Graphics.FromImage(image)
                    g.Clear(System.Drawing.Color.White)
                End Using
                image.Save(fileName, System.Drawing.Imaging.ImageFormat.Png)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Declared parameter type of ExportBitmap; the add-on passes none.
    ''' </summary>
    Public Class StructPaletteOptions
    End Class

    ''' <summary>
    ''' Declared parameter type of ExportBitmap and AlignAndDistribute; the add-on passes none.
    ''' </summary>
    Public Class Rect
    End Class

End Namespace
