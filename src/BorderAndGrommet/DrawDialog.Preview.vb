' Builds the preview for a border and grommet dialog inside CorelDraw, and restores the dialog's
' earlier settings from properties stored on the page layer named by
' Border_and_Grommet_title.Item(3). loadSavedFileInfo reads those properties into the page-size
' fields and the form controls, falling back to the live page size or to defaults. A
' BackgroundWorker draws a frozen magnify-lens rectangle over the page or the selection and
' exports it as a PNG to the temp folder. It wraps that work in a command group and reports
' progress to the progress bar through the Dispatcher. When the worker completes, showpreview
' loads that PNG into the preview image and may start a second, selection-mode run. The flags
' runPagePreview, runSelectionPreview, processSelectionPreview and selectionIsReady control which
' export runs and when the source radio buttons become usable.
Imports System
Imports System.Windows.Controls
Imports Corel.Interop.VGCore
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.IO

Namespace BorderAndGrommet
Partial Public Class DrawDialog
    Inherits UserControl

    '---------------------------------------------------------------------------
    Public Function loadSavedFileInfo()
        ' Each saved value is tested by its own truthiness, so a stored 0, False or empty value
        ' counts as "not saved" and takes the fallback branch.
        Dim documentUnit As Corel.Interop.VGCore.cdrUnit
        Dim actualPageSizeWidthUU As Double = 0
        Dim actualPageSizeHeightUU As Double = 0
        Dim borderSizeUU As Double = 0
        Dim borderSizeIN As Double = 0

        ' The unit the dialog saved its values in; without it, the vertical ruler unit of the
        ' active document is used.
        If (CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("dialogUnits", 1)) Then
            documentUnit = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("dialogUnits", 1)
        Else
            documentUnit = CorelDraw.ActiveDocument.Rulers.VUnits
        End If
        'WIDTH
        If (CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("actualPageSizeWidth", 1)) Then
            ' Falls back to the live page width when no width was stored, and likewise for the
            ' height below.
            actualPageSizeWidthUU = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("actualPageSizeWidth", 1)
        Else
            actualPageSizeWidthUU = CorelDraw.ActivePage.SizeWidth
        End If
        'HEIGHT
        If (CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("actualPageSizeHeight", 1)) Then
            actualPageSizeHeightUU = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("actualPageSizeHeight", 1)
        Else
            actualPageSizeHeightUU = CorelDraw.ActivePage.SizeHeight
        End If
        ' A stored border size of 0 counts as false, so it is replaced by the default of 1, the
        ' same as when no size was stored.
        If (CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("borderSize", 1)) Then
            borderSizeUU = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("borderSize", 1)
            borderSize.Text = borderSizeUU
            borderSizeIN = CorelDraw.ConvertUnits(borderSizeUU, documentUnit, Corel.Interop.VGCore.cdrUnit.cdrInch)
        Else
            borderSizeUU = 1
            borderSize.Text = borderSizeUU
            borderSizeIN = CorelDraw.ConvertUnits(borderSizeUU, documentUnit, Corel.Interop.VGCore.cdrUnit.cdrInch)
        End If
        '---------------------------------------------------------------------------------------
        If (CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("actualPageSizeWidth", 1) AndAlso CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("actualPageSizeHeight", 1)) Then
            ' The stored sizes are used only when the page still has exactly the stretched size
            ' recorded on the layer. If the page was resized since, the live page size is used
            ' instead.
            If ((CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("stretchedPageSizeHeight", 1) = CorelDraw.ActivePage.SizeHeight) And (CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("stretchedPageSizeWidth", 1) = CorelDraw.ActivePage.SizeWidth)) Then

                ' The saved area is centred inside the stretched page. For example, a 30-unit-wide
                ' page holding a saved 24-unit width gives startPreviewWidth = (30 - 24) / 2 = 3,
                ' and the same holds for the height.
                actualPageSizeWidth = CorelDraw.ConvertUnits(actualPageSizeWidthUU, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits)
                startPreviewWidth = (CorelDraw.ActivePage.SizeWidth - actualPageSizeWidthUU) / 2
                pageSizeWidthNative = actualPageSizeWidthUU

                actualPageSizeHeight = CorelDraw.ConvertUnits(actualPageSizeHeightUU, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits)
                startPreviewHeight = (CorelDraw.ActivePage.SizeHeight - actualPageSizeHeightUU) / 2
                pageSizeHeightNative = actualPageSizeHeightUU
            Else
                ' The page no longer matches the stored stretched size, so the whole page is the
                ' preview area with no offset.
                actualPageSizeWidth = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeWidth, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits)
                startPreviewWidth = 0
                pageSizeWidthNative = CorelDraw.ActivePage.SizeWidth
                actualPageSizeHeight = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeHeight, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits)
                startPreviewHeight = 0
                pageSizeHeightNative = CorelDraw.ActivePage.SizeHeight
            End If
        Else
            ' Nothing usable was saved for both dimensions, so the whole live page is the preview
            ' area, the same as the branch above.
            actualPageSizeWidth = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeWidth, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits)
            startPreviewWidth = 0
            pageSizeWidthNative = CorelDraw.ActivePage.SizeWidth
            actualPageSizeHeight = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeHeight, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits)
            startPreviewHeight = 0
            pageSizeHeightNative = CorelDraw.ActivePage.SizeHeight
        End If
        '---------------------------------------------------------------------------------------
        If (CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("borderTypeComboBoxSelectedIndex", 1)) Then
            ' The border colour is restored only together with a non-zero saved combo index, so a
            ' saved index of 0 leaves borderColorHex unchanged.
            borderTypeComboBox.SelectedIndex = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("borderTypeComboBoxSelectedIndex", 1)
            borderColorHex = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("borderColorHex", 1)
            ' FindColor gives a palette index, and an index of 0 fails the test, so the colour is
            ' fetched and renamed only for a non-zero result.
            If CorelDraw.ActiveDocument.Palette.FindColor(Border_and_Grommet_title.Item(0)) Then
                myNewColor = CorelDraw.ActiveDocument.Palette.Item(CorelDraw.ActiveDocument.Palette.FindColor(Border_and_Grommet_title.Item(0)))
                myNewColor.SetName(Border_and_Grommet_title.Item(0))
            End If
        End If
        '---------------------------------------------------------------------------------------
        If CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetSize", 1) Then
            ' The margin is restored only together with a truthy grommet size. Otherwise both
            ' fields take the defaults.
            grommetSize.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetSize", 1)
            marginFromPage.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("marginFromPage", 1)
        Else
            grommetSize.Text = defaultGrommetSize
            marginFromPage.Text = defaultMarginSize
        End If
        '
        If CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("distributionPerSide", 1) Then
            ' Both distribution flags are checked one after the other. If both are stored, the
            ' spacing block runs last and its radio is set after this one.
            grommetsPerSideRadio.IsChecked = True
            numOfGrommetsVertical.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("numOfGrommetsVertical", 1)
            numOfGrommetsHorizontal.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("numOfGrommetsHorizontal", 1)
        End If
        '
        If CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("distributionSpacing", 1) Then
            grommetsSpacingRadio.IsChecked = True
            grommetSpacingVertical.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetSpacingVertical", 1)
            grommetSpacingHorizontal.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetSpacingHorizontal", 1)
        End If
        '
        If CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInCornersPressed", 1) Then
            ' For each side, the stored pressed state is copied back and the button is
            ' highlighted. updateGrommets is then called with that button's name, in the order
            ' corners, top, bottom, left, right.
            grommetsInCornersPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInCornersPressed", 1)
            grommetsInCorners.Background = Brushes.White
            updateGrommets("grommetsInCorners")
        End If
        If CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInTopPressed", 1) Then
            grommetsInTopPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInTopPressed", 1)
            grommetsInTop.Background = Brushes.White
            updateGrommets("grommetsInTop")
        End If
        If CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInBottomPressed", 1) Then
            grommetsInBottomPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInBottomPressed", 1)
            grommetsInBottom.Background = Brushes.White
            updateGrommets("grommetsInBottom")
        End If
        If CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInLeftPressed", 1) Then
            grommetsInLeftPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInLeftPressed", 1)
            grommetsInLeft.Background = Brushes.White
            updateGrommets("grommetsInLeft")
        End If
        If CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInRightPressed", 1) Then
            grommetsInRightPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).Properties.Item("grommetsInRightPressed", 1)
            grommetsInRight.Background = Brushes.White
            updateGrommets("grommetsInRight")
        End If

        ' The return value is always True and carries no status.
        Return True
    End Function
    '----- Radio button extension -------------------------------------------------------------------------------
    Private Sub sourceAreaPageRadio_Click(sender As Object, e As RoutedEventArgs) Handles sourceAreaPageRadio.Click
        ' Switching to the page disables the selection radio and measures from the page with no
        ' offset. showpreview(True) then reloads the image exported to image.png.
        SelectionIsValid = False
        sourceAreaSelectionRadio.IsEnabled = False
        actualPageSizeWidth = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeWidth, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits)
        startPreviewWidth = 0
        actualPageSizeHeight = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeHeight, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits)
        startPreviewHeight = 0
        ''page
        If actualPageSizeHeight >= actualPageSizeWidth Then
            ' The ratio is taken against the longer side: the height for portrait or square areas,
            ' the width for landscape.
            calculateRatio(preViewPageSizePortrait, CorelDraw.ActivePage.SizeHeight)
        Else
            calculateRatio(preViewPageSizeLandscape, CorelDraw.ActivePage.SizeWidth)
        End If
        ' The preview size must be shown before the image is loaded.
        showPreviewPageSize()
        showpreview(True)
    End Sub
    Private Sub sourceAreaSelectionRadio_Click(sender As Object, e As RoutedEventArgs) Handles sourceAreaSelectionRadio.Click
        ' The mirror of the page handler. It measures the current selection, disables the page
        ' radio, and shows imageSelection.png.
        SelectionIsValid = True
        sourceAreaPageRadio.IsEnabled = False
        actualPageSizeWidth = CorelDraw.ConvertUnits(currentActiveSelection.SizeWidth, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits)
        startPreviewWidth = 0
        actualPageSizeHeight = CorelDraw.ConvertUnits(currentActiveSelection.SizeHeight, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits)
        startPreviewHeight = 0
        ''selection
        If actualPageSizeHeight >= actualPageSizeWidth Then
            calculateRatio(preViewPageSizePortrait, currentActiveSelection.SizeHeight)
        Else
            calculateRatio(preViewPageSizeLandscape, currentActiveSelection.SizeWidth)
        End If
        showPreviewPageSize()
        showpreview(False)
    End Sub
    '------ Progress Indicator -----------------------------------------------------------------------------
    Public Function showProgressInUI(ByVal Increment As Integer, ByVal Completed As Boolean)
        ' The page capture adds 7+1+4+2+6+7+8 = 35 along the way and then 55 with Completed set.
        ' The final call sets Maximum directly, whatever the running total is.
        loadProgressBar.Value += Increment
        ' Completion forces the bar to full and hides the indicator, whatever the running total
        ' is.
        If Completed Then
            loadProgressBar.Value = loadProgressBar.Maximum
            loadProgressIndicators.Visibility = Visibility.Hidden
        End If
        Return True
    End Function
    '------ Backround Worker Methods -----------------------------------------------------------------------
    Private Sub bw_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' A cancel requested before the worker starts skips all drawing and export.
        If (Me.bw.CancellationPending = True) Then
            e.Cancel = True
            Exit Sub
        End If
        '
        Dim tempLayer As Corel.Interop.VGCore.Layer
        Dim imageRectangle As Corel.Interop.VGCore.Shape
        '
        If processSelectionPreview = False Then
            ' Every edit below goes into one command group, named by
            ' Border_and_Grommet_title.Item(0), ahead of the Undo call at the end.
            CorelDraw.ActiveDocument.BeginCommandGroup(Border_and_Grommet_title.Item(0))
            'make a temp layer so the export gives a transparent bg
            tempLayer = CorelDraw.ActivePage.CreateLayer("TempLayer")
            tempLayer.Activate()
            ' Setting e.Cancel here does not stop the following steps. It only skips this progress
            ' report and marks the result as cancelled. Every later check works the same way.
            If (Me.bw.CancellationPending = True) Then
                e.Cancel = True
            Else : Me.Dispatcher.Invoke(Function()
                                            showProgressInUI(7, False)
                                            Return True
                                        End Function)
            End If
            'move the "Border and grommets" layer to top
            For i As Integer = CorelDraw.ActivePage.Layers.Count To 0 Step -1
                ' Guide layers are skipped. When the layer with the dialog's name is found, it is
                ' moved above the temporary layer so its shapes stay on top.
                If Not CorelDraw.ActivePage.Layers(i).IsGuidesLayer Then
                    If CorelDraw.ActivePage.Layers(i).Name = Border_and_Grommet_title.Item(3) Then
                        CorelDraw.ActivePage.Layers(Border_and_Grommet_title.Item(3)).MoveAbove(tempLayer)
                    End If
                End If
            Next
            If (Me.bw.CancellationPending = True) Then
                e.Cancel = True
            Else : Me.Dispatcher.Invoke(Function()
                                            showProgressInUI(1, False)
                                            Return True
                                        End Function)
            End If
            ' Optimization stays on while the rectangle is built and exported, and is switched off
            ' right after the export.
            CorelDraw.Optimization = True
            'create a lateral rectangle with a magnify lens
            imageRectangle = CorelDraw.ActiveLayer.CreateRectangle(startPreviewWidth, pageSizeHeightNative + startPreviewHeight, pageSizeWidthNative + startPreviewWidth, startPreviewHeight, 0, 0, 0, 0)
            If (Me.bw.CancellationPending = True) Then
                e.Cancel = True
            Else : Me.Dispatcher.Invoke(Function()
                                            showProgressInUI(4, False)
                                            Return True
                                        End Function)
            End If
            imageRectangle.Fill.ApplyNoFill()
            If (Me.bw.CancellationPending = True) Then
                e.Cancel = True
            Else : Me.Dispatcher.Invoke(Function()
                                            showProgressInUI(2, False)
                                            Return True
                                        End Function)
            End If
            imageRectangle.Outline.SetNoOutline()
            If (Me.bw.CancellationPending = True) Then
                e.Cancel = True
            Else : Me.Dispatcher.Invoke(Function()
                                            showProgressInUI(6, False)
                                            Return True
                                        End Function)
            End If
            ' A magnify lens at factor 1.0 shows what lies beneath at actual size. RemoveFace set
            ' to False and Freeze fix those contents into the rectangle before export.
            Dim magnifyLens As Corel.Interop.VGCore.EffectLens = imageRectangle.CreateLens(Corel.Interop.VGCore.cdrLensType.cdrLensMagnify, 1.0, Nothing, Nothing, Corel.Interop.VGCore.cdrFountainFillBlendType.cdrDirectFountainFillBlend).Lens
            magnifyLens.RemoveFace = False
            magnifyLens.Freeze()
            magnifyLens = Nothing
            If (Me.bw.CancellationPending = True) Then
                e.Cancel = True
            Else : Me.Dispatcher.Invoke(Function()
                                            showProgressInUI(7, False)
                                            Return True
                                        End Function)
            End If
            ' Exports the selection range as an RGB PNG to image.png in the temp folder, with
            ' width and height 0 and resolution 25 by 25. Finish completes the export before
            ' Optimization is switched off.
            CorelDraw.ActiveDocument.ExportBitmap(Path.GetTempPath & "image.png", Corel.Interop.VGCore.cdrFilter.cdrPNG, Corel.Interop.VGCore.cdrExportRange.cdrSelection, Corel.Interop.VGCore.cdrImageType.cdrRGBColorImage, 0, 0, 25, 25, Corel.Interop.VGCore.cdrAntiAliasingType.cdrNoAntiAliasing, 0, 0, 0, 0, Corel.Interop.VGCore.cdrCompressionType.cdrCompressionJPEG, Nothing).Finish()
            CorelDraw.Optimization = False
            If (Me.bw.CancellationPending = True) Then
                e.Cancel = True
            Else : Me.Dispatcher.Invoke(Function()
                                            showProgressInUI(8, False)
                                            Return True
                                        End Function)
            End If
            ' The rectangle is removed after export, and the final report sets the bar to its
            ' maximum.
            imageRectangle.Delete()
            Me.Dispatcher.Invoke(Function()
                                     showProgressInUI(55, True)
                                     Return True
                                 End Function)
            ' The group is closed before the Undo call, so that call applies to the grouped edits
            ' as one command.
            CorelDraw.ActiveDocument.EndCommandGroup()
            CorelDraw.ActiveDocument.Undo(0)
        Else
            ' Selection mode draws the same lens rectangle, but over the stored bounds of the
            ' current selection. Nothing from this branch reaches the progress bar.
            CorelDraw.ActiveDocument.BeginCommandGroup(Border_and_Grommet_title.Item(0))
            CorelDraw.Optimization = True
            'create a lateral rectangle with a magnify lens
            Dim tempRectangle As Corel.Interop.VGCore.Shape
            ' A white rectangle of the same bounds is placed behind the selection to give the
            ' capture a white background.
            tempRectangle = CorelDraw.ActiveLayer.CreateRectangle(currentActiveSelectionLeft, currentActiveSelectionTop, currentActiveSelectionRight, currentActiveSelectionBottom, 0, 0, 0, 0)
            tempRectangle.Fill.UniformColor.RGBAssign(255, 255, 255)
            tempRectangle.Outline.SetNoOutline()
            ' Keeps the selection in front of the white backing rectangle.
            currentActiveSelection.OrderFrontOf(tempRectangle)
            imageRectangle = CorelDraw.ActiveLayer.CreateRectangle(currentActiveSelectionLeft, currentActiveSelectionTop, currentActiveSelectionRight, currentActiveSelectionBottom, 0, 0, 0, 0)
            imageRectangle.Fill.ApplyNoFill()
            imageRectangle.Outline.SetNoOutline()
            Dim magnifyLens As Corel.Interop.VGCore.EffectLens = imageRectangle.CreateLens(Corel.Interop.VGCore.cdrLensType.cdrLensMagnify, 1.0, Nothing, Nothing, Corel.Interop.VGCore.cdrFountainFillBlendType.cdrDirectFountainFillBlend).Lens
            magnifyLens.RemoveFace = False
            magnifyLens.Freeze()
            magnifyLens = Nothing
            ' The white backing is deleted after the lens is frozen and before the export.
            tempRectangle.Delete()
            ' Written to a different file from the page capture, so both previews can exist side
            ' by side in the temp folder.
            CorelDraw.ActiveDocument.ExportBitmap(Path.GetTempPath & "imageSelection.png", Corel.Interop.VGCore.cdrFilter.cdrPNG, Corel.Interop.VGCore.cdrExportRange.cdrSelection, Corel.Interop.VGCore.cdrImageType.cdrRGBColorImage, 0, 0, 25, 25, Corel.Interop.VGCore.cdrAntiAliasingType.cdrNoAntiAliasing, 0, 0, 0, 0, Corel.Interop.VGCore.cdrCompressionType.cdrCompressionJPEG, Nothing).Finish()
            CorelDraw.Optimization = False
            imageRectangle.Delete()
            CorelDraw.ActiveDocument.EndCommandGroup()
            CorelDraw.ActiveDocument.Undo(0)
        End If
    End Sub
    ''' <summary>
    ''' Called on the UI thread after a selection export has finished. It lets the user switch to
    ''' the selection source.
    ''' </summary>
    Public Function setSelectionReady()
        sourceAreaSelectionRadio.IsEnabled = True
        selectionIsReady = True
        Return True
    End Function
    ''' <summary>
    ''' Cancellation is only requested. bw_DoWork checks the flag between its steps.
    ''' </summary>
    Private Sub cancelPreview_Click(sender As Object, e As RoutedEventArgs)
        If Me.bw.IsBusy = True Then
            Me.bw.CancelAsync()
        End If
    End Sub
    ''' <summary>
    ''' A cancelled or failed run shows nothing, and the preview image is left as it was.
    ''' </summary>
    Private Sub bw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If e.Cancelled = True Then
        ElseIf e.Error IsNot Nothing Then
            ''Do nothing
        Else
            ' Whenever a page preview was requested, the page image is shown first. A pending
            ' selection run is chained from showpreview.
            If runPagePreview And runSelectionPreview Then
                Me.Dispatcher.Invoke(Function()
                                         showpreview(True)
                                         Return True
                                     End Function)
            ElseIf runPagePreview Then
                Me.Dispatcher.Invoke(Function()
                                         showpreview(True)
                                         Return True
                                     End Function)
            Else
                ' Only a selection run reaches this branch. It marks the selection ready, shows
                ' its image, and clears the pending flag.
                Me.Dispatcher.Invoke(Function()
                                         setSelectionReady()
                                         showpreview(False)
                                         Return True
                                     End Function)
                runSelectionPreview = False
            End If
        End If
    End Sub
    Private Sub bw_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)

    End Sub

    '---------------------------------------------------------------------------------------------------------
    Public Function showpreview(page As Boolean) As Object
        ''
        Dim img = New BitmapImage()
        ' The image is read from the file named by the page argument, and the stream is rewound
        ' before it is decoded.
        Dim imageStream As MemoryStream = New MemoryStream
        ''
        If (EnableBorder.IsChecked = True) Then
            ' Showing a new preview switches off the border and grommet overlays, so they must be
            ' turned on again afterwards.
            EnableBorder.IsChecked = False
            disableBorderFunction()
        End If
        ''
        If (EnableGrommets.IsChecked = True) Then
            EnableGrommets.IsChecked = False
            disableGrommetsFunction()
        End If

        If page = True Then
            imageStream = createStream(Path.GetTempPath & "image.png")
        Else
            imageStream = createStream(Path.GetTempPath & "imageSelection.png")
        End If
        imageStream.Seek(0, SeekOrigin.Begin)
        imageStream.Position = 0

        With img
            '
            .BeginInit()
            .StreamSource = imageStream
            ' OnLoad decodes the whole image during EndInit, so the bitmap does not depend on the
            ' stream later.
            .CacheOption = BitmapCacheOption.OnLoad
            .EndInit()
            '
        End With

        previewImageHolder.Source = img
        ' Uniform scaling keeps the exported aspect ratio inside the preview holder.
        previewImageHolder.Stretch = Stretch.Uniform
        GridDialog.Cursor = Cursors.Arrow
        ''solve enable or disable radio buttons, only when selection is ready!
        If currentActiveSelection IsNot Nothing Then
            'check if selection is ready!
            If selectionIsReady = True Then
                ' Both radios are enabled only once a selection exists and its export has
                ' finished. With no selection, both stay disabled.
                sourceAreaPageRadio.IsEnabled = True
                sourceAreaSelectionRadio.IsEnabled = True
            End If
        Else
            sourceAreaPageRadio.IsEnabled = False
            sourceAreaSelectionRadio.IsEnabled = False
        End If
        'refresh values for page or selection. Auto dimentions for the grommets.
        If SelectionIsValid Then
            ' While the selection is the source, the sizes are taken from the selection again.
            actualPageSizeWidth = CorelDraw.ConvertUnits(currentActiveSelection.SizeWidth, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits)
            actualPageSizeHeight = CorelDraw.ConvertUnits(currentActiveSelection.SizeHeight, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits)
        End If

        ' Once the page preview has been shown, a pending selection export starts on the worker in
        ' selection mode, but only if the worker is idle.
        If runPagePreview Then
            runPagePreview = False
            If runSelectionPreview = True Then
                If bw.IsBusy <> True Then
                    processSelectionPreview = True
                    bw.RunWorkerAsync()
                End If
            End If
        End If

        ' The return value is always True.
        Return True
    End Function
End Class
End Namespace
