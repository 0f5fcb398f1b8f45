' Builds print-production borders and a grommet mark on the active page of the open drawing
' document. Each border builder finds or creates a dedicated border layer, then enlarges the
' master page through resizePage, which adds twice the border to the original size held in
' actualPageSizeWidth and actualPageSizeHeight. The stretch and mirror variants first gather
' copies of artwork near the page edges via copyShapeToLayer. They then crop edge strips and
' corner pieces from a grouped copy and push them outward past the old page edge.
' createColorborder builds on createNoneborder, while createGrommet draws a separate grouped mark
' on its own layer.
Imports Corel.Interop.VGCore
Imports Microsoft.Win32
Imports Corel.Interop

Namespace BorderAndGrommet
Partial Public Class DrawDialog
    Inherits System.Windows.Controls.UserControl




    ''' <summary>
    ''' Copies currentShape onto targetLayer when its bounding box reaches into any of the four
    ''' bands of depth borderSize.Text along the original page edges. The ElseIf chain copies a
    ''' shape at most once, even when it touches several bands. Example with a 10 by 8 page and
    ''' border 1: a shape with RightX 9.5 passes the third test (9.5 &gt; 9) and is copied; a shape
    ''' spanning 2..6 across and 3..5 up fails all four tests. Returns True in every case.
    ''' </summary>
    Public Function copyShapeToLayer(ByVal currentShape As Shape, ByVal targetLayer As Layer)
        ' borderSize.Text is a string compared with a Double, so Visual Basic converts it to a
        ' number at each test.
        If currentShape.LeftX < borderSize.Text Then
            ' A locked source is unlocked only for the copy and relocked straight after, so the
            ' original keeps its lock state.
            If currentShape.Locked = True Then
                currentShape.Locked = False
                currentShape.CopyToLayer(targetLayer)
                currentShape.Locked = True
            Else
                currentShape.CopyToLayer(targetLayer)
            End If
        ElseIf currentShape.TopY > actualPageSizeHeight - borderSize.Text Then
            If currentShape.Locked = True Then
                currentShape.Locked = False
                currentShape.CopyToLayer(targetLayer)
                currentShape.Locked = True
            Else
                currentShape.CopyToLayer(targetLayer)
            End If
        ElseIf currentShape.RightX > actualPageSizeWidth - borderSize.Text Then
            If currentShape.Locked = True Then
                currentShape.Locked = False
                currentShape.CopyToLayer(targetLayer)
                currentShape.Locked = True
            Else
                currentShape.CopyToLayer(targetLayer)
            End If
        ElseIf currentShape.BottomY < borderSize.Text Then
            If currentShape.Locked = True Then
                currentShape.Locked = False
                currentShape.CopyToLayer(targetLayer)
                currentShape.Locked = True
            Else
                currentShape.CopyToLayer(targetLayer)
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Puts four invisible bands (no fill, no outline) around the enlarged page on the border
    ''' layer; createColorborder fills them afterwards. Returns True.
    ''' </summary>
    Public Function createNoneborder(unitAwareborderSize As Double)
        Dim bottomBorder As Shape
        Dim TopBorder As Shape
        Dim LeftBorder As Shape
        Dim rightBorder As Shape
        Dim borderFound As Boolean = False

        ' Walks layers from the highest index down, skipping the guides layer, and activates the
        ' first whose name matches Border_and_Grommet_title(3). With duplicate names, the
        ' highest-indexed layer wins.
        For i = CorelDraw.ActivePage.Layers.Count To 0 Step -1
            If CorelDraw.ActivePage.Layers.Item(i).IsGuidesLayer Then
            Else
                If CorelDraw.ActivePage.Layers.Item(i).Name = Border_and_Grommet_title(3) Then
                    CorelDraw.ActivePage.Layers.Item(i).Activate()
                    borderFound = True
                    Exit For
                End If

            End If
        Next

        ' Otherwise a new layer with that name is created and activated, so the rectangles below
        ' always land on the border layer.
        If borderFound = False Then
            CorelDraw.ActivePage.CreateLayer(Border_and_Grommet_title(3)).Activate()
        End If

        ' The page is enlarged first, so the rectangle coordinates below use the new SizeWidth and
        ' SizeHeight.
        resizePage(unitAwareborderSize)

        ' Full-width band at the high-Y edge. Example: on a page resized to 10 by 8 with border
        ' 0.5, this spans y 7.5..8, and the next three cover y 0..0.5, x 0..0.5 and x 9.5..10.
        bottomBorder = CorelDraw.ActiveLayer.CreateRectangle(0, CorelDraw.ActivePage.SizeHeight, CorelDraw.ActivePage.SizeWidth, CorelDraw.ActivePage.SizeHeight - unitAwareborderSize, 0, 0, 0, 0)
        bottomBorder.Outline.SetNoOutline()
        bottomBorder.Fill.ApplyNoFill()
        TopBorder = CorelDraw.ActiveLayer.CreateRectangle(0, 0, CorelDraw.ActivePage.SizeWidth, unitAwareborderSize, 0, 0, 0, 0)
        TopBorder.Outline.SetNoOutline()
        TopBorder.Fill.ApplyNoFill()
        LeftBorder = CorelDraw.ActiveLayer.CreateRectangle(0, CorelDraw.ActivePage.SizeHeight, unitAwareborderSize, 0, 0, 0, 0, 0)
        LeftBorder.Outline.SetNoOutline()
        LeftBorder.Fill.ApplyNoFill()
        rightBorder = CorelDraw.ActiveLayer.CreateRectangle(CorelDraw.ActivePage.SizeWidth, CorelDraw.ActivePage.SizeHeight, CorelDraw.ActivePage.SizeWidth - unitAwareborderSize, 0, 0, 0, 0, 0)
        rightBorder.Outline.SetNoOutline()
        rightBorder.Fill.ApplyNoFill()

        Return True

    End Function

    ''' <summary>
    ''' Like the plain border, with each band filled with the picked colour. The colour goes into the
    ''' document's palette under its name, where loadSavedFileInfo finds it again.
    ''' </summary>
    Public Function createColorborder(unitAwareborderSize As Double)
        ' createNoneborder leaves the border layer active with the bands drawn, so ActiveLayer
        ' below refers to that layer.
        createNoneborder(unitAwareborderSize)

        CorelDraw.ActiveDocument.Palette.AddColor(myNewColor)
        ' Fills every shape on the border layer, including any left there earlier, not only the
        ' four new bands.
        CorelDraw.ActiveLayer.Shapes.All.ApplyUniformFill(myNewColor)

        Return True

    End Function

    ''' <summary>
    ''' Takes a thin strip from each original edge and corner and stretches it outward to the full
    ''' border depth, so edge artwork is drawn out into the added margin. Returns True.
    ''' </summary>
    Public Function createborderStretch(unitAwareborderSize As Double)
        Dim borderTop, borderLeft, borderRight, borderBottom As ShapeRange
        ' This is the depth of each cropped strip, and stretchFactor scales it up to the border.
        ' Example: a border of 0.5 gives stretchFactor 0.5 / 0.0125 = 40, and 0.0125 × 40 = 0.5.
        Dim stripDepth As Double = 0.0125
        Dim borderTL, borderBL, borderBR, borderTR As ShapeRange
        Dim BG As Shape
        Dim stretchFactor As Double = unitAwareborderSize / stripDepth

        Dim borderFound As Boolean = False

        For i = CorelDraw.ActivePage.Layers.Count To 0 Step -1
            If CorelDraw.ActivePage.Layers.Item(i).IsGuidesLayer Then
            Else
                If CorelDraw.ActivePage.Layers.Item(i).Name = Border_and_Grommet_title(3) Then
                    CorelDraw.ActivePage.Layers.Item(i).Activate()
                    borderFound = True
                    Exit For
                End If

            End If
        Next

        If borderFound = False Then
            CorelDraw.ActivePage.CreateLayer(Border_and_Grommet_title(3)).Activate()
        End If

        ' This page-sized rectangle with no fill or outline ensures the layer has a first shape
        ' for Shapes(1) below. It also makes the grouped artwork span the whole original page.
        BG = CorelDraw.ActiveLayer.CreateRectangle(0, CorelDraw.ActivePage.SizeHeight, CorelDraw.ActivePage.SizeWidth, 0, 0, 0, 0, 0)
        BG.Fill.ApplyNoFill()
        BG.Outline.SetNoOutline()



        ' Copies onto the border layer each visible shape that copyShapeToLayer finds near an
        ' edge. Candidates come from every visible, non-guides layer other than the border layer,
        ' visited from the highest index down.
        For i = CorelDraw.ActivePage.Layers.Count To 0 Step -1
            If CorelDraw.ActivePage.Layers.Item(i).IsGuidesLayer Then
            Else
                If CorelDraw.ActivePage.Layers.Item(i).Visible = False Then
                Else
                    If CorelDraw.ActivePage.Layers.Item(i).Name = Border_and_Grommet_title(3) Then
                    Else
                        If CorelDraw.ActivePage.Layers.Item(i).Visible = True Then
                            If CorelDraw.ActivePage.Layers.Item(i).Shapes.Count > 0 Then
                                For j As Integer = CorelDraw.ActivePage.Layers.Item(i).Shapes.Count To 1 Step -1
                                    If CorelDraw.ActivePage.Layers.Item(i).Shapes.Item(j).Visible = True Then
                                        copyShapeToLayer(CorelDraw.ActivePage.Layers.Item(i).Shapes.Item(j), CorelDraw.ActiveLayer)
                                    End If
                                Next

                            End If

                        End If
                    End If

                End If
            End If
        Next


        ' Shape 1 starts a new selection and the loop adds all shapes, so the group built next
        ' holds the background rectangle and every copied shape.
        CorelDraw.ActiveLayer.Shapes(1).CreateSelection()
        For i = 1 To CorelDraw.ActiveLayer.Shapes.Count Step 1
            CorelDraw.ActiveLayer.Shapes(i).AddToSelection()
        Next

        CorelDraw.ActiveSelection.Group()
        ' The group goes to the clipboard so each crop works on a fresh copy. Every crop consumes
        ' the current selection, and the Paste after it places a new copy that becomes the
        ' selection for the next crop; reordering these would crop an already cropped piece.
        CorelDraw.ActiveSelection.Copy()
        ' Eight pieces are cut in the original page's coordinates: four edge strips stripDepth
        ' deep and four corner squares stripDepth wide.
        borderBottom = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, CorelDraw.ActivePage.SizeHeight - stripDepth, CorelDraw.ActivePage.SizeWidth, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderTop = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, 0, CorelDraw.ActivePage.SizeWidth, stripDepth)
        CorelDraw.ActiveLayer.Paste()
        borderLeft = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, 0, stripDepth, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderRight = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", CorelDraw.ActivePage.SizeWidth - stripDepth, 0, CorelDraw.ActivePage.SizeWidth, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderBL = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, CorelDraw.ActivePage.SizeHeight - stripDepth, stripDepth, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderBR = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", CorelDraw.ActivePage.SizeWidth - stripDepth, CorelDraw.ActivePage.SizeHeight - stripDepth, CorelDraw.ActivePage.SizeWidth, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderTL = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, 0, stripDepth, stripDepth)
        CorelDraw.ActiveLayer.Paste()
        borderTR = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", CorelDraw.ActivePage.SizeWidth - stripDepth, 0, CorelDraw.ActivePage.SizeWidth, stripDepth)


        ' The page is enlarged only after cropping, since the crop rectangles rely on the original
        ' SizeWidth and SizeHeight.
        resizePage(unitAwareborderSize)

        ' Each strip is stretched with the reference point on its page-facing edge, so it grows
        ' away from the page. The move of stripDepth then sets its inner edge on the old page
        ' edge, and the flip mirrors it. Example for the left strip with border 0.5: it starts
        ' 0.0125 wide, grows leftward from its right edge to 0.5, and the move of −0.0125 puts its
        ' right edge where its left edge was.
        CorelDraw.ActiveDocument.ReferencePoint = cdrReferencePoint.cdrBottomMiddle
        borderBottom.Stretch(1, stretchFactor)
        borderBottom.Move(0, stripDepth)
        borderBottom.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipVertical)

        CorelDraw.ActiveDocument.ReferencePoint = cdrReferencePoint.cdrTopMiddle
        borderTop.Stretch(1, stretchFactor)
        borderTop.Move(0, -stripDepth)
        borderTop.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipVertical)

        CorelDraw.ActiveDocument.ReferencePoint = cdrReferencePoint.cdrMiddleRight
        borderLeft.Stretch(stretchFactor, 1)
        borderLeft.Move(-stripDepth, 0)
        borderLeft.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipHorizontal)

        CorelDraw.ActiveDocument.ReferencePoint = cdrReferencePoint.cdrMiddleLeft
        borderRight.Stretch(stretchFactor, 1)
        borderRight.Move(stripDepth, 0)
        borderRight.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipHorizontal)

        CorelDraw.ActiveDocument.ReferencePoint = cdrReferencePoint.cdrBottomRight
        ' Corner pieces use single-argument Stretch, scaling both axes by stretchFactor from the
        ' corner nearest the page centre. They then move diagonally and flip on both axes.
        borderBL.Stretch(stretchFactor)
        borderBL.Move(-stripDepth, stripDepth)
        borderBL.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipBoth)

        CorelDraw.ActiveDocument.ReferencePoint = cdrReferencePoint.cdrBottomLeft
        borderBR.Stretch(stretchFactor)
        borderBR.Move(stripDepth, stripDepth)
        borderBR.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipBoth)

        CorelDraw.ActiveDocument.ReferencePoint = cdrReferencePoint.cdrTopRight
        borderTL.Stretch(stretchFactor)
        borderTL.Move(-stripDepth, -stripDepth)
        borderTL.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipBoth)

        ' ReferencePoint is a document setting and is left at top-left when this method returns.
        CorelDraw.ActiveDocument.ReferencePoint = cdrReferencePoint.cdrTopLeft
        borderTR.Stretch(stretchFactor)
        borderTR.Move(stripDepth, -stripDepth)
        borderTR.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipBoth)

        Return True

    End Function


    ''' <summary>
    ''' Cuts bands the full border depth from each edge and corner and flips them outward without
    ''' stretching, so the border shows a reflection of the artwork near each edge. Returns True.
    ''' </summary>
    Public Function createborderMirror(unitAwareborderSize As Double)

        Dim BorderFound As Boolean = False
        Dim borderTop, borderLeft, borderRight, borderBottom As ShapeRange
        Dim borderTopLeft, borderBottomRight, borderTopRight, borderBottomLeft As ShapeRange
        Dim BG As Shape

        For i = CorelDraw.ActivePage.Layers.Count To 0 Step -1
            If CorelDraw.ActivePage.Layers.Item(i).IsGuidesLayer Then
            Else
                If CorelDraw.ActivePage.Layers.Item(i).Name = Border_and_Grommet_title(3) Then
                    CorelDraw.ActivePage.Layers.Item(i).Activate()
                    BorderFound = True
                    Exit For
                End If

            End If
        Next

        If BorderFound = False Then
            CorelDraw.ActivePage.CreateLayer(Border_and_Grommet_title(3)).Activate()
        End If

        ' Plays the same role as the background rectangle in createborderStretch.
        BG = CorelDraw.ActiveLayer.CreateRectangle(0, CorelDraw.ActivePage.SizeHeight, CorelDraw.ActivePage.SizeWidth, 0, 0, 0, 0, 0)
        BG.Fill.ApplyNoFill()
        BG.Outline.SetNoOutline()

        ' Runs the same edge-copy pass as createborderStretch; hidden layers are left out by the
        ' Visible test below.
        For i = CorelDraw.ActivePage.Layers.Count To 0 Step -1
            If CorelDraw.ActivePage.Layers.Item(i).IsGuidesLayer Then
            Else
                If CorelDraw.ActivePage.Layers.Item(i).Name = Border_and_Grommet_title(3) Then
                Else
                    If CorelDraw.ActivePage.Layers.Item(i).Visible = True Then
                        If CorelDraw.ActivePage.Layers.Item(i).Shapes.Count > 0 Then
                            For j As Integer = CorelDraw.ActivePage.Layers.Item(i).Shapes.Count To 1 Step -1
                                If CorelDraw.ActivePage.Layers.Item(i).Shapes.Item(j).Visible = True Then
                                    copyShapeToLayer(CorelDraw.ActivePage.Layers.Item(i).Shapes.Item(j), CorelDraw.ActiveLayer)
                                End If
                            Next

                        End If
                    End If
                End If
            End If
        Next

        CorelDraw.ActiveLayer.Shapes(1).CreateSelection()
        For i = 1 To CorelDraw.ActiveLayer.Shapes.Count Step 1
            CorelDraw.ActiveLayer.Shapes(i).AddToSelection()
        Next

        CorelDraw.ActiveSelection.Group()
        ' Uses the same copy, crop and paste cycle as createborderStretch, but each piece is
        ' unitAwareborderSize deep instead of a thin strip.
        CorelDraw.ActiveSelection.Copy()
        borderBottom = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, CorelDraw.ActivePage.SizeHeight - unitAwareborderSize, CorelDraw.ActivePage.SizeWidth, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderTop = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, 0, CorelDraw.ActivePage.SizeWidth, unitAwareborderSize)
        CorelDraw.ActiveLayer.Paste()
        borderLeft = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, 0, unitAwareborderSize, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderRight = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", CorelDraw.ActivePage.SizeWidth - unitAwareborderSize, 0, CorelDraw.ActivePage.SizeWidth, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderBottomLeft = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, CorelDraw.ActivePage.SizeHeight - unitAwareborderSize, unitAwareborderSize, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderBottomRight = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", CorelDraw.ActivePage.SizeWidth - unitAwareborderSize, CorelDraw.ActivePage.SizeHeight - unitAwareborderSize, CorelDraw.ActivePage.SizeWidth, CorelDraw.ActivePage.SizeHeight)
        CorelDraw.ActiveLayer.Paste()
        borderTopLeft = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", 0, 0, unitAwareborderSize, unitAwareborderSize)
        CorelDraw.ActiveLayer.Paste()
        borderTopRight = CorelDraw.ActiveSelection.CustomCommand("Crop", "CropRectArea", CorelDraw.ActivePage.SizeWidth - unitAwareborderSize, 0, CorelDraw.ActivePage.SizeWidth, unitAwareborderSize)

        ' The page is resized after cropping so the crop rectangles above use the original page
        ' size.
        resizePage(unitAwareborderSize)
        ' Each band moves out by its own depth so it sits just beyond the edge it was cut from,
        ' then flips so its inner edge matches the artwork at that edge. Example with border 0.5:
        ' the band cut from the high-Y edge rises 0.5 and, once flipped, its content reads as a
        ' reflection.
        borderBottom.Move(0, unitAwareborderSize)
        borderBottom.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipVertical)
        borderTop.Move(0, -unitAwareborderSize)
        borderTop.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipVertical)

        borderLeft.Move(-unitAwareborderSize, 0)
        borderLeft.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipHorizontal)
        borderRight.Move(unitAwareborderSize, 0)
        borderRight.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipHorizontal)


        ' Corners move diagonally by the border in both axes and flip on both axes, a point
        ' reflection that fills each new corner of the enlarged page.
        borderBottomLeft.Move(-unitAwareborderSize, unitAwareborderSize)
        borderBottomLeft.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipBoth)

        borderBottomRight.Move(unitAwareborderSize, unitAwareborderSize)
        borderBottomRight.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipBoth)

        borderTopLeft.Move(-unitAwareborderSize, -unitAwareborderSize)
        borderTopLeft.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipBoth)

        borderTopRight.Move(unitAwareborderSize, -unitAwareborderSize)
        borderTopRight.Flip(Corel.Interop.VGCore.cdrFlipAxes.cdrFlipBoth)

        Return True

    End Function

    ''' <summary>
    ''' Sets the master page to the original size plus the border on both sides. Sizes are converted
    ''' from the ruler units to inches first, so borderSize is read as inches. Example: a 24 by 36
    ''' inch original with border 0.5 becomes 25 by 37; with rulers in centimetres, 50.8 converts to
    ''' 20 before 1 is added.
    ''' </summary>
    Public Function resizePage(borderSize As Double)
        Dim mPage As Page
        mPage = CorelDraw.ActiveDocument.MasterPage
        mPage.SetSize(CorelDraw.ConvertUnits(actualPageSizeWidth, CorelDraw.ActiveDocument.Rulers.HUnits, cdrUnit.cdrInch) + (borderSize * 2), CorelDraw.ConvertUnits(actualPageSizeHeight, CorelDraw.ActiveDocument.Rulers.VUnits, cdrUnit.cdrInch) + (borderSize * 2))
        mPage = Nothing
        Return True

    End Function


    ''' <summary>
    ''' Draws a grommet mark on its own layer, found or created as for the border layer but named by
    ''' Border_and_Grommet_title(1). Returns the group as a Shape rather than True.
    ''' </summary>
    Public Function createGrommet(G_size As Double)
        Dim outerDisc As VGCore.Shape
        Dim G_margin As VGCore.Shape
        Dim hole As VGCore.Shape
        Dim horizontalBar As VGCore.Shape
        Dim verticalBar As VGCore.Shape
        Dim cross As VGCore.Shape
        Dim finalGrommet As VGCore.Shape
        Dim layerFound As Boolean = False

        For i = CorelDraw.ActivePage.Layers.Count To 0 Step -1
            If CorelDraw.ActivePage.Layers.Item(i).IsGuidesLayer Then
            Else
                If CorelDraw.ActivePage.Layers.Item(i).Name = Border_and_Grommet_title(1) Then
                    CorelDraw.ActivePage.Layers.Item(i).Activate()
                    layerFound = True
                    Exit For
                End If

            End If
        Next

        If layerFound = False Then
            CorelDraw.ActivePage.CreateLayer(Border_and_Grommet_title(1)).Activate()
        End If


        ' CreateEllipse2 takes a centre and two radii, so this disc has diameter G_size. Example
        ' with G_size 1: outer disc diameter 1, middle disc 0.9, hole 0.7.
        outerDisc = CorelDraw.ActiveLayer.CreateEllipse2(G_size * 0.5, G_size * 0.5, G_size * 0.5, G_size * 0.5)
        ' Fill and outline come from the stored style string, and the outline is then removed
        ' explicitly.
        outerDisc.Style.StringAssign("{""fill"":{""type"":""1"",""secondaryColor"":""CMYK,USER,0,0,0,0,100,00000000-0000-0000-0000-000000000000"",""primaryColor"":""REGCOLOR,USER,0,00000000-0000-0000-0000-000000000000"",""overprint"":""0"",""screenSpec"":""0,0,45000000,60,0""},""outline"":{""color"":""CMYK,USER,0,0,0,100,100,00000000-0000-0000-0000-000000000000"",""width"":""0""},""transparency"":{}}")
        outerDisc.Outline.SetNoOutline()

        G_margin = CorelDraw.ActiveLayer.CreateEllipse2(G_size * 0.45, G_size * 0.45, G_size * 0.45, G_size * 0.45)
        ' The middle disc takes the registration colour, so it prints on every separation.
        G_margin.Fill.UniformColor.RegistrationAssign()

        G_margin.Outline.SetNoOutline()

        hole = CorelDraw.ActiveLayer.CreateEllipse2(G_size * 0.35, G_size * 0.35, G_size * 0.35, G_size * 0.35)
        hole.Style.StringAssign("{""fill"":{""type"":""1"",""secondaryColor"":""CMYK,USER,0,0,0,0,100,00000000-0000-0000-0000-000000000000"",""primaryColor"":""REGCOLOR,USER,0,00000000-0000-0000-0000-000000000000"",""overprint"":""0"",""screenSpec"":""0,0,45000000,60,0""},""outline"":{""color"":""CMYK,USER,0,0,0,100,100,00000000-0000-0000-0000-000000000000"",""width"":""0""},""transparency"":{}}")
        hole.Outline.SetNoOutline()
        ' The smaller discs are created at different centres, so they are centred on the outer
        ' disc here.
        G_margin.AlignToShape(cdrAlignType.cdrAlignHCenter Or cdrAlignType.cdrAlignVCenter, outerDisc)
        hole.AlignToShape(cdrAlignType.cdrAlignHCenter Or cdrAlignType.cdrAlignVCenter, outerDisc)

        ' The bar is 0.8 × G_size long and 0.1 × G_size thick. With G_size 1, the cross spans 0.8:
        ' wider than the 0.7 hole but inside the 0.9 middle disc.
        horizontalBar = CorelDraw.ActiveLayer.CreateRectangle(G_size * 0.8, 0, 0, G_size * 0.1)
        horizontalBar.Fill.UniformColor.RegistrationAssign()
        horizontalBar.Outline.SetNoOutline()
        verticalBar = horizontalBar.Duplicate()
        verticalBar.Rotate(90)
        ' Both flags True keep the two bars after welding, so they are deleted explicitly, leaving
        ' only the welded cross.
        cross = verticalBar.Weld(horizontalBar, True, True)
        horizontalBar.Delete()
        verticalBar.Delete()
        cross.AlignToShape(cdrAlignType.cdrAlignHCenter Or cdrAlignType.cdrAlignVCenter, outerDisc)
        ' The four parts join the current selection and are grouped, so the returned mark moves as
        ' one shape; its name matches the layer name.
        cross.AddToSelection()
        outerDisc.AddToSelection()
        G_margin.AddToSelection()
        hole.AddToSelection()
        finalGrommet = CorelDraw.ActiveSelection.Group()
        finalGrommet.Name = Border_and_Grommet_title(1)

        Return finalGrommet

    End Function


End Class
End Namespace
