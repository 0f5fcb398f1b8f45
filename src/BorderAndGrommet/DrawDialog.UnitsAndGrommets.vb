' Sets up the border-and-grommet dialog from the active CorelDRAW document's ruler units and works
' out the scale between the page and the on-screen preview. It renders the page or the selection
' into a temporary PNG, reads that file back into memory, and draws grommet markers on preview
' canvases. Shared fields carry results between methods: calculateRatio fills calculatedRatio,
' which enableGrommetsFunction turns into previewMarginValue and previewGrommetSize.
' updateGrommets then uses previewGrommetSize and the numGrommets counts to size holders and
' ellipses, so calculateRatio must run before grommets are enabled or the preview is scaled by a
' stale ratio. Each side's Pressed flag decides whether a click on that side adds or removes its
' markers.
Imports Corel.Interop.VGCore
Imports System
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Ellipse = System.Windows.Shapes.Ellipse

Namespace BorderAndGrommet
Partial Public Class DrawDialog
    Inherits UserControl

    ''' <summary>
    ''' Picks a unit label and a set of default values for the dialog from the horizontal ruler unit
    ''' alone; the vertical ruler is not consulted. Inch, millimetre and centimetre rulers are used
    ''' as they are, with labels read from Border_and_Grommet_units at index 0, 3 and 1. Any other
    ''' ruler unit makes the method switch the document to inches or millimetres, so calculateRatio
    ''' later meets a unit it handles. Always returns True.
    ''' </summary>
    Public Function setDocUnits()
        If CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrInch Then
            currentMeasurementUnit = Border_and_Grommet_units(0)
            borderSizeUnits.Content = Border_and_Grommet_units(0)
            grommetSizeUnits.Content = Border_and_Grommet_units(0)
            marginFromPageUnits.Content = Border_and_Grommet_units(0)
            grommetSpacingVerticalUnits.Content = Border_and_Grommet_units(0)
            grommetSpacingHorizontalUnits.Content = Border_and_Grommet_units(0)
            ' defaultBorderType 0 selects the first entry of borderTypeComboBox when it is applied
            ' below, and every branch uses three grommets per side.
            defaultBorderType = 0
            defaultBorderSize = 1.25
            defaultGrommetSize = 0.25
            defaultMarginSize = 1.25
            defaultGrommetSpacingVertical = 3
            defaultGrommetSpacingHorizontal = 3
            defaultNumOfGrommetsVertical = 3
            defaultNumOfGrommetsHorizontal = 3
        ElseIf CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrMillimeter Then
            currentMeasurementUnit = Border_and_Grommet_units(3)
            borderSizeUnits.Content = Border_and_Grommet_units(3)
            grommetSizeUnits.Content = Border_and_Grommet_units(3)
            marginFromPageUnits.Content = Border_and_Grommet_units(3)
            grommetSpacingVerticalUnits.Content = Border_and_Grommet_units(3)
            grommetSpacingHorizontalUnits.Content = Border_and_Grommet_units(3)
            defaultBorderType = 0
            ' Millimetre defaults are near the inch set but not equal to it: a 30 mm border is
            ' about 1.18 in and 100 mm spacing is about 3.94 in.
            defaultBorderSize = 30
            defaultGrommetSize = 6
            defaultMarginSize = 30
            defaultGrommetSpacingVertical = 100
            defaultGrommetSpacingHorizontal = 100
            defaultNumOfGrommetsVertical = 3
            defaultNumOfGrommetsHorizontal = 3
        ElseIf CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrCentimeter Then
            currentMeasurementUnit = Border_and_Grommet_units(1)
            borderSizeUnits.Content = Border_and_Grommet_units(1)
            grommetSizeUnits.Content = Border_and_Grommet_units(1)
            marginFromPageUnits.Content = Border_and_Grommet_units(1)
            grommetSpacingVerticalUnits.Content = Border_and_Grommet_units(1)
            grommetSpacingHorizontalUnits.Content = Border_and_Grommet_units(1)
            defaultBorderType = 0
            ' The centimetre defaults are the millimetre set divided by ten, so both describe the
            ' same physical sizes.
            defaultBorderSize = 3
            defaultGrommetSize = 0.6
            defaultMarginSize = 3
            defaultGrommetSpacingVertical = 10
            defaultGrommetSpacingHorizontal = 10
            defaultNumOfGrommetsVertical = 3
            defaultNumOfGrommetsHorizontal = 3
        Else
            ' For a ruler unit with no preset, the UI language decides the fallback: US English
            ' gets inches and every other language gets millimetres.
            If CorelDraw.UILanguage = cdrTextLanguage.cdrEnglishUS Then
                ' The document unit and both ruler units are saved to the OriginalDocument fields
                ' before being overwritten, so the earlier settings stay available after the
                ' switch.
                OriginalDocumentUnits = CorelDraw.ActiveDocument.Unit
                OriginalDocumentRulerH = CorelDraw.ActiveDocument.Rulers.HUnits
                OriginalDocumentRulerV = CorelDraw.ActiveDocument.Rulers.VUnits

                ' The document unit and both rulers are changed here, not just the horizontal
                ' ruler that the other branches test.
                CorelDraw.ActiveDocument.Unit = cdrUnit.cdrInch
                CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrInch
                CorelDraw.ActiveDocument.Rulers.VUnits = cdrUnit.cdrInch

                currentMeasurementUnit = Border_and_Grommet_units(0)
                borderSizeUnits.Content = Border_and_Grommet_units(0)
                grommetSizeUnits.Content = Border_and_Grommet_units(0)
                marginFromPageUnits.Content = Border_and_Grommet_units(0)
                grommetSpacingVerticalUnits.Content = Border_and_Grommet_units(0)
                grommetSpacingHorizontalUnits.Content = Border_and_Grommet_units(0)
                defaultBorderType = 0
                defaultBorderSize = 1.25
                defaultGrommetSize = 0.25
                defaultMarginSize = 1.25
                defaultGrommetSpacingVertical = 3
                defaultGrommetSpacingHorizontal = 3
                defaultNumOfGrommetsVertical = 3
                defaultNumOfGrommetsHorizontal = 3
            Else
                OriginalDocumentUnits = CorelDraw.ActiveDocument.Unit
                OriginalDocumentRulerH = CorelDraw.ActiveDocument.Rulers.HUnits
                OriginalDocumentRulerV = CorelDraw.ActiveDocument.Rulers.VUnits

                CorelDraw.ActiveDocument.Unit = cdrUnit.cdrMillimeter
                CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrMillimeter
                CorelDraw.ActiveDocument.Rulers.VUnits = cdrUnit.cdrMillimeter

                currentMeasurementUnit = Border_and_Grommet_units(3)
                borderSizeUnits.Content = Border_and_Grommet_units(3)
                grommetSizeUnits.Content = Border_and_Grommet_units(3)
                marginFromPageUnits.Content = Border_and_Grommet_units(3)
                grommetSpacingVerticalUnits.Content = Border_and_Grommet_units(3)
                grommetSpacingHorizontalUnits.Content = Border_and_Grommet_units(3)
                defaultBorderType = 0
                defaultBorderSize = 30
                defaultGrommetSize = 6
                defaultMarginSize = 30
                defaultGrommetSpacingVertical = 100
                defaultGrommetSpacingHorizontal = 100
                defaultNumOfGrommetsVertical = 3
                defaultNumOfGrommetsHorizontal = 3
            End If
        End If

        ' The defaults reach the controls only after the branch, so every path, including the
        ' unit-switching ones, fills the same fields. Text receives Doubles through VB's implicit
        ' conversion, which formats with the current culture, so 1.25 may appear as "1,25".
        borderTypeComboBox.SelectedIndex = defaultBorderType
        borderSize.Text = defaultBorderSize
        grommetSize.Text = defaultGrommetSize
        marginFromPage.Text = defaultMarginSize
        grommetSpacingVertical.Text = defaultGrommetSpacingVertical
        grommetSpacingHorizontal.Text = defaultGrommetSpacingHorizontal
        numOfGrommetsVertical.Text = defaultNumOfGrommetsVertical
        numOfGrommetsHorizontal.Text = defaultNumOfGrommetsHorizontal
        Return True
    End Function
    ''' <summary>
    ''' Stores previewSize divided by the page size in the ruler unit in calculatedRatio, giving
    ''' preview units per ruler unit. pageSize is treated as inches and converted for millimetre and
    ''' centimetre rulers. For example, a 400-wide preview and an 8-inch page give 50 per inch on an
    ''' inch ruler; on a millimetre ruler the page becomes 203.2 mm and the ratio about 1.97 per mm.
    ''' For any other ruler unit, calculatedRatio keeps its earlier value. Always returns True.
    ''' </summary>
    Public Function calculateRatio(ByVal previewSize As Double, ByVal pageSize As Double)

        If CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrInch Then
            calculatedRatio = previewSize / pageSize
        ElseIf CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrMillimeter Then
            calculatedRatio = previewSize / CorelDraw.ConvertUnits(pageSize, cdrUnit.cdrInch, cdrUnit.cdrMillimeter)
        ElseIf CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrCentimeter Then
            calculatedRatio = previewSize / CorelDraw.ConvertUnits(pageSize, cdrUnit.cdrInch, cdrUnit.cdrCentimeter)
        End If

        Return True
    End Function
    ''' <summary>
    ''' Writes a PNG of the area given by Left, Top, Right and Bottom to tmpFilePath. Both branches
    ''' lay an unfilled, unoutlined rectangle over the area, give it a magnify lens of factor 1.0,
    ''' and freeze the lens. They then export with the selection range and delete the rectangle
    ''' afterwards. selectionTrue decides what lies under the lens: the selection on a temporary
    ''' white backing, or the page content seen from a new layer. Always returns True.
    ''' </summary>
    Public Function createTmpFile(ByVal Left As Double, ByVal Top As Double, ByVal Right As Double, ByVal Bottom As Double, ByVal tmpFilePath As String, ByVal selectionTrue As Boolean)

        If selectionTrue = True Then
            ' The white rectangle ends up behind the selection because the selection is ordered in
            ' front of it, so the lens sees the selection on white.
            Dim tempRectangle As Shape = CorelDraw.ActiveLayer.CreateRectangle(Left, Top, Right, Bottom, 0, 0, 0, 0)
            tempRectangle.Fill.UniformColor.RGBAssign(255, 255, 255)
            tempRectangle.Outline.SetNoOutline()
            currentActiveSelection.OrderFrontOf(tempRectangle)

            Dim imageRectangle As Shape = CorelDraw.ActiveLayer.CreateRectangle(Left, Top, Right, Bottom, 0, 0, 0, 0)
            imageRectangle.Fill.ApplyNoFill()
            imageRectangle.Outline.SetNoOutline()

            ' A magnify factor of 1.0 keeps the content at its original scale, and Freeze fixes
            ' what the lens shows; the reference is cleared once frozen.
            Dim magnifyLens As EffectLens = imageRectangle.CreateLens(cdrLensType.cdrLensMagnify, 1.0#, Nothing, Nothing, cdrFountainFillBlendType.cdrDirectFountainFillBlend).Lens
            magnifyLens.RemoveFace = False
            magnifyLens.Freeze()
            magnifyLens = Nothing

            'delete the white rectangle
            tempRectangle.Delete()
            ' The backing is deleted and the lens rectangle hidden before ExportBitmap runs; the
            ' rectangle itself is deleted only after Finish has written the file.
            imageRectangle.Visible = False
            ' Exports the current selection with the PNG filter as an RGB image: width and height
            ' 0, resolution 25 by 25, no anti-aliasing and the four Boolean options off. ep.Finish
            ' carries out the export.
            Dim ep = CorelDraw.ActiveDocument.ExportBitmap(tmpFilePath, cdrFilter.cdrPNG, cdrExportRange.cdrSelection, cdrImageType.cdrRGBColorImage, 0, 0, 25, 25, cdrAntiAliasingType.cdrNoAntiAliasing, False, False, False, False, cdrCompressionType.cdrCompressionJPEG)
            ep.Finish()


            imageRectangle.Delete()
        Else
            ' Without a selection, a new layer named "TempLayer" is created and made active so the
            ' lens rectangle created below lands on it.
            Dim tmpLayer As Layer = CorelDraw.ActivePage.CreateLayer("TempLayer")
            tmpLayer.Activate()
            Dim M As Integer
            ' Walks the layers from the highest index down, skipping guide layers, and moves any
            ' layer named Border_and_Grommet_title(3) above the temporary layer, so that layer
            ' sits above the lens rectangle rather than beneath it.
            For M = CorelDraw.ActivePage.Layers.Count To 0 Step -1

                If CorelDraw.ActivePage.Layers.Item(M).IsGuidesLayer Then
                    Continue For
                End If

                If CorelDraw.ActivePage.Layers.Item(M).Name = Border_and_Grommet_title(3) Then
                    CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).MoveAbove(tmpLayer)
                End If
            Next


            ' Same transparent rectangle and frozen magnify lens as the selection branch, but with
            ' no white backing.
            Dim imageRectangle As Shape = CorelDraw.ActiveLayer.CreateRectangle(Left, Top, Right, Bottom, 0, 0, 0, 0)

            imageRectangle.Fill.ApplyNoFill()
            imageRectangle.Outline.SetNoOutline()

            Dim magnifyLens As EffectLens = imageRectangle.CreateLens(cdrLensType.cdrLensMagnify, 1.0#, Nothing, Nothing, cdrFountainFillBlendType.cdrDirectFountainFillBlend).Lens
            magnifyLens.RemoveFace = False
            magnifyLens.Freeze()
            magnifyLens = Nothing

            ' Exported with the same settings as the selection branch, and the rectangle is
            ' deleted after Finish.
            Dim ep = CorelDraw.ActiveDocument.ExportBitmap(tmpFilePath, cdrFilter.cdrPNG, cdrExportRange.cdrSelection, cdrImageType.cdrRGBColorImage, 0, 0, 25, 25, cdrAntiAliasingType.cdrNoAntiAliasing, False, False, False, False, cdrCompressionType.cdrCompressionJPEG)
            ep.Finish()

            imageRectangle.Delete()
        End If

        Return True
    End Function
    ''' <summary>
    ''' Copies the whole file into a MemoryStream and closes the file stream straight after, so the
    ''' file is released as soon as its bytes are copied. After CopyTo, the memory stream's position
    ''' is at its end, so a reader must reset Position to 0 before reading the image.
    ''' </summary>
    Public Function createStream(ByVal filePath As String)
        Dim sourceStream As FileStream = New FileStream(filePath, FileMode.Open, FileAccess.Read)
        Dim imageStream As MemoryStream = New MemoryStream()
        sourceStream.CopyTo(imageStream)
        sourceStream.Close()

        Return imageStream
    End Function
    ''' <summary>
    ''' Checking the box first validates all fields and restores the preset values on failure. In
    ''' both cases, a margin that fails validateMinMarginValue is replaced with 90 % of
    ''' maxMarginValue, rounded to two places away from zero. For example, 2.5 becomes 2.25, and
    ''' 1.235 gives 1.1115, which becomes 1.11.
    ''' </summary>
    Private Sub EnableGrommets_Checked(sender As Object, e As RoutedEventArgs) Handles EnableGrommets.Checked

        If Not validateAll() Then
            resetToPresets()
            If (Not validateMinMarginValue()) Then
                marginFromPage.Text = Math.Round(maxMarginValue * 0.9, 2, MidpointRounding.AwayFromZero)
            End If
            ' IsChecked is set back to True after resetToPresets, so the grommet box stays on once
            ' the presets are in place.
            EnableGrommets.IsChecked = True

        Else
            If (Not validateMinMarginValue()) Then
                marginFromPage.Text = Math.Round(maxMarginValue * 0.9, 2, MidpointRounding.AwayFromZero)
            End If

        End If

        ' Runs after the margin correction, so the preview margin is computed from the corrected
        ' value.
        enableGrommetsFunction()
    End Sub
    ''' <summary>
    ''' Refreshes the grommet counts through the per-side or spacing handler and scales margin and
    ''' grommet size into preview units with calculatedRatio. It then re-enables the grommet
    ''' controls, shows the holder canvas, and redraws all flagged sides through updateGrommets,
    ''' using a source that matches none of the side names. Always returns True.
    ''' </summary>
    Public Function enableGrommetsFunction()

        If grommetsPerSideRadio.IsChecked Then
            grommetsPerSideRadioFunction()
        Else
            grommetsSpacingRadioFunction()
        End If


        ' For example, a 1.25-inch margin at a ratio of 40 gives a 50-unit preview margin. CDbl
        ' throws if marginFromPage does not hold a number.
        previewMarginValue = (CDbl(marginFromPage.Text) * calculatedRatio)
        ' The longer page side decides: if it exceeds 48, the preview grommet is drawn at twice
        ' its scaled size. For example, 0.25 at ratio 40 gives 10, or 20 when the long side is
        ' over 48. The page size is compared as the document returns it, without unit conversion.
        If (CorelDraw.ActivePage.SizeHeight > CorelDraw.ActivePage.SizeWidth) Then
            If CorelDraw.ActivePage.SizeHeight > 48 Then
                previewGrommetSize = CDbl(grommetSize.Text) * calculatedRatio * 2
            Else
                previewGrommetSize = CDbl(grommetSize.Text) * calculatedRatio
            End If
        Else
            If CorelDraw.ActivePage.SizeWidth > 48 Then
                previewGrommetSize = CDbl(grommetSize.Text) * calculatedRatio * 2
            Else
                previewGrommetSize = CDbl(grommetSize.Text) * calculatedRatio
            End If
        End If

        ' The holder is inset by the margin on every side, so a 400 by 300 preview with a 50
        ' margin gives a 300 by 200 holder.
        grommetsHolder.Height = (previewImageHolder.ActualHeight - (previewMarginValue * 2))
        grommetsHolder.Width = (previewImageHolder.ActualWidth - (previewMarginValue * 2))

        ' grommetsInBorder is switched on here only when a border is enabled; it is not switched
        ' off otherwise.
        If EnableBorder.IsChecked Then
            grommetsInBorder.IsEnabled = True
        End If

        grommetSize.IsEnabled = True
        marginFromPage.IsEnabled = True
        grommetsInCorners.IsEnabled = True
        grommetsInTop.IsEnabled = True
        grommetsInBottom.IsEnabled = True
        grommetsInLeft.IsEnabled = True
        grommetsInRight.IsEnabled = True
        grommetsPerSideRadio.IsEnabled = True
        grommetsSpacingRadio.IsEnabled = True
        grommetSpacingVertical.IsEnabled = True
        grommetSpacingHorizontal.IsEnabled = True
        numOfGrommetsVertical.IsEnabled = True
        numOfGrommetsHorizontal.IsEnabled = True

        grommetsHolder.Visibility = System.Windows.Visibility.Visible

        ' "EnableGrommetsChecked" is not one of the side names, so updateGrommets takes its
        ' rebuild-all path.
        updateGrommets("EnableGrommetsChecked")

        turnOKOnOff()
        validGrommetsOn()

        Return True
    End Function

    ''' <summary>
    ''' Reverses enableGrommetsFunction: it unchecks and disables grommetsInBorder, disables every
    ''' grommet input and hides the holder canvas. Existing markers are not cleared, so they stay in
    ''' their canvases while hidden. Always returns True.
    ''' </summary>
    Public Function disableGrommetsFunction()
        If grommetsInBorder.IsChecked Then
            grommetsInBorder.IsChecked = False
        End If
        If grommetsInBorder.IsEnabled Then
            grommetsInBorder.IsEnabled = False
        End If

        grommetSize.IsEnabled = False
        marginFromPage.IsEnabled = False
        grommetsInCorners.IsEnabled = False
        grommetsInTop.IsEnabled = False
        grommetsInBottom.IsEnabled = False
        grommetsInLeft.IsEnabled = False
        grommetsInRight.IsEnabled = False
        grommetsPerSideRadio.IsEnabled = False
        grommetsSpacingRadio.IsEnabled = False
        grommetSpacingVertical.IsEnabled = False
        grommetSpacingHorizontal.IsEnabled = False
        numOfGrommetsVertical.IsEnabled = False
        numOfGrommetsHorizontal.IsEnabled = False

        grommetsHolder.Visibility = System.Windows.Visibility.Hidden

        turnOKOnOff()

        Return True
    End Function

    Private Sub EnableGrommets_Unchecked(sender As Object, e As RoutedEventArgs) Handles EnableGrommets.Unchecked

        disableGrommetsFunction()

    End Sub

    ''' <summary>
    ''' Redraws preview markers for one side or for all sides. When clickSource is
    ''' "grommetsInCorners", "grommetsInTop", "grommetsInBottom", "grommetsInLeft" or
    ''' "grommetsInRight", the canvas is cleared if that side's Pressed flag is set, and markers are
    ''' added otherwise. Any other string rebuilds every side whose flag is set. Returns False
    ''' without drawing when grommets are off, a count or spacing is invalid, or validateAll fails;
    ''' otherwise returns True.
    ''' </summary>
    Public Function updateGrommets(ByVal clickSource As String)

        If EnableGrommets.IsChecked = False Then
            Return False
        End If

        ' In per-side mode, the counts come straight from the text boxes.
        If grommetsPerSideRadio.IsChecked Then

            ' An emptied count box is not read as a number; validateAll sets the OK state for it.
            If Not (IsNumeric(numOfGrommetsVertical.Text) And IsNumeric(numOfGrommetsHorizontal.Text)) Then
                validateAll()
                Return False
            End If
            ' Returns only when both counts are below 2. CInt rounds half to even, so "2.5"
            ' becomes 2 and "3.5" becomes 4.
            If CDbl(numOfGrommetsVertical.Text) < 2 And CDbl(numOfGrommetsHorizontal.Text) < 2 Then
                Return False
            End If
            numGrommetsVertical = CInt(numOfGrommetsVertical.Text)
            numGrommetsHorizontal = CInt(numOfGrommetsHorizontal.Text)

        Else
            ' In spacing mode, both spacings must pass validateDecimalNumber before any count is
            ' derived from them.
            If validateDecimalNumber(grommetSpacingVertical, True) And validateDecimalNumber(grommetSpacingHorizontal, True) Then

                ' The measured length is the page when sourceAreaPageRadio is checked and the
                ' current selection otherwise. Its size is treated as inches and converted to the
                ' matching ruler unit, the same unit as the typed spacing. Height pairs with the
                ' vertical spacing and width with the horizontal one.
                If sourceAreaPageRadio.IsChecked Then
                    numGrommetsVertical = numOfGrommetsBasedOnDistance(CDbl(grommetSpacingVertical.Text), CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeHeight, cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits))
                    numGrommetsHorizontal = numOfGrommetsBasedOnDistance(CDbl(grommetSpacingHorizontal.Text), CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeWidth, cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits))
                Else
                    numGrommetsVertical = numOfGrommetsBasedOnDistance(CDbl(grommetSpacingVertical.Text), CorelDraw.ConvertUnits(currentActiveSelection.SizeHeight, cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits))
                    numGrommetsHorizontal = numOfGrommetsBasedOnDistance(CDbl(grommetSpacingHorizontal.Text), CorelDraw.ConvertUnits(currentActiveSelection.SizeWidth, cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits))
                End If

                ' A spacing that yields fewer than two grommets turns its box red and sets the
                ' matching valid flag to False; a count of two or more restores the dark gray
                ' border and black text.
                If numGrommetsVertical < 2 Then
                    grommetSpacingVertical.BorderBrush = System.Windows.Media.Brushes.Red
                    grommetSpacingVertical.Foreground = System.Windows.Media.Brushes.Red
                    spacingVerticalValid = False
                Else
                    spacingVerticalValid = True
                    grommetSpacingVertical.BorderBrush = System.Windows.Media.Brushes.DarkGray
                    grommetSpacingVertical.Foreground = System.Windows.Media.Brushes.Black
                End If
                If numGrommetsHorizontal < 2 Then
                    grommetSpacingHorizontal.BorderBrush = System.Windows.Media.Brushes.Red
                    grommetSpacingHorizontal.Foreground = System.Windows.Media.Brushes.Red
                    spacingHorizontalValid = False
                Else
                    spacingHorizontalValid = True
                    grommetSpacingHorizontal.BorderBrush = System.Windows.Media.Brushes.DarkGray
                    grommetSpacingHorizontal.Foreground = System.Windows.Media.Brushes.Black
                End If

            Else
                Return False
            End If
        End If

        ' Validation runs again after the counts are set, so any field that is still invalid stops
        ' the drawing.
        If Not validateAll() Then
            Return False
        End If

        ' Every marker uses previewGrommetSize as last computed by enableGrommetsFunction, so that
        ' method must have run for the current values.
        Dim grommetFinalSize As Double = previewGrommetSize

        ' The four corner canvases are squared to the grommet size before markers are added;
        ' addGrommetMarkersCorners places its markers in all four corner canvases itself.
        If clickSource = "grommetsInCorners" Then

            If grommetsInCornersPressed Then
                removeGrommetMarkers(grommetsCornerTopLeftHolder)
                removeGrommetMarkers(grommetsCornerTopRightHolder)
                removeGrommetMarkers(grommetsCornerBottomLeftHolder)
                removeGrommetMarkers(grommetsCornerBottomRightHolder)
            Else
                Dim leftTopGrommet(4) As Ellipse
                grommetsCornerTopLeftHolder.Height = grommetFinalSize
                grommetsCornerTopLeftHolder.Width = grommetFinalSize
                addGrommetMarkersCorners(leftTopGrommet, grommetFinalSize)

                Dim rightTopGrommet(4) As Ellipse
                grommetsCornerTopRightHolder.Height = grommetFinalSize
                grommetsCornerTopRightHolder.Width = grommetFinalSize
                addGrommetMarkersCorners(leftTopGrommet, grommetFinalSize)

                Dim leftBottomGrommet(4) As Ellipse
                grommetsCornerBottomLeftHolder.Height = grommetFinalSize
                grommetsCornerBottomLeftHolder.Width = grommetFinalSize
                addGrommetMarkersCorners(leftTopGrommet, grommetFinalSize)

                Dim rightBottomGrommet(4) As Ellipse
                grommetsCornerBottomRightHolder.Height = grommetFinalSize
                grommetsCornerBottomRightHolder.Width = grommetFinalSize
                addGrommetMarkersCorners(leftTopGrommet, grommetFinalSize)
            End If

        ElseIf clickSource = "grommetsInTop" Then

            If grommetsInTopPressed Then
                removeGrommetMarkers(grommetsTopHolder)
            Else
                ' VB array bounds are upper indexes, so Dim a(n) holds n + 1 slots: with
                ' numGrommetsHorizontal = 3 the array has 4, and the count is passed separately.
                ' Top and bottom holders take the grommet size as their height and left and right
                ' holders as their width, leaving the other dimension to layout.
                Dim grommetArrayTopSide(numGrommetsHorizontal) As Ellipse
                grommetsTopHolder.Height = grommetFinalSize
                addGrommetMarkersHorizontal(grommetsTopHolder, grommetArrayTopSide, numGrommetsHorizontal, grommetFinalSize)
            End If

        ElseIf clickSource = "grommetsInBottom" Then

            If grommetsInBottomPressed Then
                removeGrommetMarkers(grommetsBottomHolder)
            Else
                Dim grommetArrayBottomSide(numGrommetsHorizontal) As Ellipse
                grommetsBottomHolder.Height = grommetFinalSize
                addGrommetMarkersHorizontal(grommetsBottomHolder, grommetArrayBottomSide, numGrommetsHorizontal, grommetFinalSize)
            End If

        ElseIf clickSource = "grommetsInLeft" Then

            If grommetsInLeftPressed Then
                removeGrommetMarkers(grommetsLeftHolder)
            Else
                Dim grommetArrayLeftSide(numGrommetsVertical) As Ellipse
                grommetsLeftHolder.Width = grommetFinalSize
                addGrommetMarkersVertical(grommetsLeftHolder, grommetArrayLeftSide, numGrommetsVertical, grommetFinalSize)
            End If

        ElseIf clickSource = "grommetsInRight" Then

            If grommetsInRightPressed Then
                removeGrommetMarkers(grommetsRightHolder)
            Else
                Dim grommetArrayRightSide(numGrommetsVertical) As Ellipse
                grommetsRightHolder.Width = grommetFinalSize
                addGrommetMarkersVertical(grommetsRightHolder, grommetArrayRightSide, numGrommetsVertical, grommetFinalSize)
            End If

        Else

            ' On the rebuild path, each flagged side is cleared before markers are added again, so
            ' repeated refreshes replace ellipses rather than stack them. Unflagged sides are left
            ' untouched.
            If grommetsInCornersPressed Then
                removeGrommetMarkers(grommetsCornerTopLeftHolder)
                removeGrommetMarkers(grommetsCornerTopRightHolder)
                removeGrommetMarkers(grommetsCornerBottomLeftHolder)
                removeGrommetMarkers(grommetsCornerBottomRightHolder)
                Dim leftBottomGrommet(4) As Ellipse
                grommetsCornerTopLeftHolder.Height = grommetFinalSize
                grommetsCornerTopLeftHolder.Width = grommetFinalSize
                addGrommetMarkersCorners(leftBottomGrommet, grommetFinalSize)

                Dim rightBottomGrommet(4) As Ellipse
                grommetsCornerTopRightHolder.Height = grommetFinalSize
                grommetsCornerTopRightHolder.Width = grommetFinalSize
                addGrommetMarkersCorners(leftBottomGrommet, grommetFinalSize)

                Dim leftTopGrommet(4) As Ellipse
                grommetsCornerBottomLeftHolder.Height = grommetFinalSize
                grommetsCornerBottomLeftHolder.Width = grommetFinalSize
                addGrommetMarkersCorners(leftBottomGrommet, grommetFinalSize)

                Dim rightTopGrommet(4) As Ellipse
                grommetsCornerBottomRightHolder.Height = grommetFinalSize
                grommetsCornerBottomRightHolder.Width = grommetFinalSize
                addGrommetMarkersCorners(leftBottomGrommet, grommetFinalSize)
            End If

            ' Top and bottom use the horizontal count, while left and right use the vertical
            ' count.
            If grommetsInTopPressed Then
                removeGrommetMarkers(grommetsTopHolder)
                Dim grommetArrayTopSide(numGrommetsHorizontal) As Ellipse
                grommetsTopHolder.Height = grommetFinalSize
                addGrommetMarkersHorizontal(grommetsTopHolder, grommetArrayTopSide, numGrommetsHorizontal, grommetFinalSize)
            End If

            If grommetsInLeftPressed Then
                removeGrommetMarkers(grommetsLeftHolder)
                Dim grommetArrayLeftSide(numGrommetsVertical) As Ellipse
                grommetsLeftHolder.Width = grommetFinalSize
                addGrommetMarkersVertical(grommetsLeftHolder, grommetArrayLeftSide, numGrommetsVertical, grommetFinalSize)
            End If

            If grommetsInBottomPressed Then
                removeGrommetMarkers(grommetsBottomHolder)
                Dim grommetArrayBottomSide(numGrommetsHorizontal) As Ellipse
                grommetsBottomHolder.Height = grommetFinalSize
                addGrommetMarkersHorizontal(grommetsBottomHolder, grommetArrayBottomSide, numGrommetsHorizontal, grommetFinalSize)
            End If

            If grommetsInRightPressed Then
                removeGrommetMarkers(grommetsRightHolder)
                Dim grommetArrayRightSide(numGrommetsVertical) As Ellipse
                grommetsRightHolder.Width = grommetFinalSize
                addGrommetMarkersVertical(grommetsRightHolder, grommetArrayRightSide, numGrommetsVertical, grommetFinalSize)
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' Removes every child of the canvas, whatever added it. Always returns True.
    ''' </summary>
    Public Function removeGrommetMarkers(ByVal target As Canvas)
        target.Children.Clear()
        Return True
    End Function
    ''' <summary>
    ''' Fills slots 0 to 3 of targetName with new ellipses and adds one to each corner canvas
    ''' (top-left, top-right, bottom-left, bottom-right), whichever array is passed. The array needs
    ''' at least four slots. Always returns True.
    ''' </summary>
    Public Function addGrommetMarkersCorners(ByVal targetName() As Ellipse, ByVal sizeOfGrommet As Double)


        targetName(0) = New Ellipse()
        ' Brushes come from the resources keyed "grommetCenter" and "GrommetOutline". FindResource
        ' throws if a key cannot be found, and DirectCast fails if the resource is not a
        ' SolidColorBrush.
        targetName(0).Fill = DirectCast(FindResource("grommetCenter"), SolidColorBrush)
        targetName(0).Stroke = DirectCast(FindResource("GrommetOutline"), SolidColorBrush)
        targetName(0).Height = sizeOfGrommet
        targetName(0).Width = sizeOfGrommet
        targetName(0).Visibility = System.Windows.Visibility.Visible
        ' No Canvas.Left or Canvas.Top is set, so the ellipse sits at the canvas origin; because
        ' the holder is sized to the grommet, the ellipse fills it.
        grommetsCornerTopLeftHolder.Children.Add(targetName(0))


        targetName(1) = New Ellipse()
        targetName(1).Fill = DirectCast(FindResource("grommetCenter"), SolidColorBrush)
        targetName(1).Stroke = DirectCast(FindResource("GrommetOutline"), SolidColorBrush)
        targetName(1).Height = sizeOfGrommet
        targetName(1).Width = sizeOfGrommet
        targetName(1).Visibility = System.Windows.Visibility.Visible
        grommetsCornerTopRightHolder.Children.Add(targetName(1))

        targetName(2) = New Ellipse()
        targetName(2).Fill = DirectCast(FindResource("grommetCenter"), SolidColorBrush)
        targetName(2).Stroke = DirectCast(FindResource("GrommetOutline"), SolidColorBrush)
        targetName(2).Height = sizeOfGrommet
        targetName(2).Width = sizeOfGrommet
        targetName(2).Visibility = System.Windows.Visibility.Visible
        grommetsCornerBottomLeftHolder.Children.Add(targetName(2))

        targetName(3) = New Ellipse()
        targetName(3).Fill = DirectCast(FindResource("grommetCenter"), SolidColorBrush)
        targetName(3).Stroke = DirectCast(FindResource("GrommetOutline"), SolidColorBrush)
        targetName(3).Height = sizeOfGrommet
        targetName(3).Width = sizeOfGrommet
        targetName(3).Visibility = System.Windows.Visibility.Visible
        grommetsCornerBottomRightHolder.Children.Add(targetName(3))

        Return True
    End Function


End Class
End Namespace
