' Loads the dialog's controls from either settings stored on a special layer of the active page or
' built-in defaults, checks that the grommet inputs are usable, and builds the border and grommet
' artwork in CorelDRAW. resetToPresets reads the named layer's properties, and okFromOutside
' writes a new copy of that layer, so a page that was already processed can be reopened and
' rebuilt. Pressed-side state is shared through the grommetsIn*Pressed flags, which every routine
' here reads and changes together with the matching button backgrounds. okFromOutside switches the
' document to inches or millimetres while it works and puts the stored original units back at the
' end.
Imports System.IO
Imports System.Windows
Imports System
Imports System.Windows.Controls
Imports Microsoft.Win32
Imports Corel.Interop.VGCore
Imports System.Windows.Interop
Imports System.Windows.Media

Namespace BorderAndGrommet
Partial Public Class DrawDialog
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Returns True on every path; the result is only a completion signal, and the real effect is
    ''' the new state of the controls and the shared flags.
    ''' </summary>
    Public Function resetToPresets()

        ' A processed page is recognised by a layer named Border_and_Grommet_title(3) whose
        ' "pageProcessed" property is set; any other page falls through to the defaults branch.
        If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)) IsNot Nothing AndAlso CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("pageProcessed", 1) Then

            ' Each guard tests the stored value itself, so a zero or false value leaves the
            ' control or field as it was.
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("actualPageSizeWidth", 1) Then
                actualPageSizeWidth = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("actualPageSizeWidth", 1)
                ' The preview offset is half the difference between the current and the stored
                ' page size; a 12-unit-wide page with a stored width of 10 gives 1 on each side.
                startPreviewWidth = (CorelDraw.ActivePage.SizeWidth - actualPageSizeWidth) / 2
            End If
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("actualPageSizeHeight", 1) Then
                actualPageSizeHeight = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("actualPageSizeHeight", 1)
                startPreviewHeight = (CorelDraw.ActivePage.SizeHeight - actualPageSizeHeight) / 2
            End If

            ' The border colour is only restored together with the border type, because both sit
            ' under the same guard.
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("borderTypeComboBoxSelectedIndex", 1) Then
                borderTypeComboBox.SelectedIndex = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("borderTypeComboBoxSelectedIndex", 1)
                borderColorHex = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("borderColorHex", 1)
            End If
            ' The sizes and margin come back as the text the user typed, in the ruler units that
            ' were active when they were saved.
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("borderSize", 1) Then _
                borderSize.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("borderSize", 1)
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetSize", 1) Then _
                grommetSize.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetSize", 1)
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("marginFromPage", 1) Then _
                marginFromPage.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("marginFromPage", 1)
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("numOfGrommetsPerSide", 1) Then
            End If
            ' The spacing and count fields are copied without a guard, so whatever the layer
            ' holds, empty included, lands in the text boxes.
            grommetSpacingVertical.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetSpacingVertical", 1)
            grommetSpacingHorizontal.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetSpacingHorizontal", 1)
            numOfGrommetsVertical.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("numOfGrommetsVertical", 1)
            numOfGrommetsHorizontal.Text = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("numOfGrommetsHorizontal", 1)
            ' The stored "distributionSpacing" flag picks which radio mode is restored, and the
            ' matching radio function runs before the radio is checked.
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("distributionSpacing", 1) Then
                grommetsSpacingRadioFunction()
                grommetsSpacingRadio.IsChecked = True
            Else
                grommetsPerSideRadioFunction()
                grommetsPerSideRadio.IsChecked = True
            End If

            ' These fields are hidden after the radio function has run, so they end up hidden
            ' whichever mode was restored.
            grommetSpacingVertical.Visibility = Visibility.Hidden
            grommetSpacingHorizontal.Visibility = Visibility.Hidden
            grommetSpacingVerticalLabel.Visibility = Visibility.Hidden
            grommetSpacingHorizontalLabel.Visibility = Visibility.Hidden
            grommetSpacingVerticalUnits.Visibility = Visibility.Hidden
            grommetSpacingHorizontalUnits.Visibility = Visibility.Hidden
            numOfGrommetsVertical.Visibility = Visibility.Hidden
            numOfGrommetsHorizontal.Visibility = Visibility.Hidden
            numOfGrommetsVerticalLabel.Visibility = Visibility.Hidden
            numOfGrommetsHorizontalLabel.Visibility = Visibility.Hidden

            ' Every side that is pressed now is released first, with updateGrommets called for it
            ' and its button put back to the original colour, so the stored sides below are
            ' applied to a clean set.
            If grommetsInCornersPressed Then
                grommetsInCornersPressed = False
                Call updateGrommets("grommetsInCorners")
                grommetsInCorners.Background = originalBackgroundButtonColor
            End If
            If grommetsInLeftPressed Then
                Call updateGrommets("grommetsInLeft")
                grommetsInLeftPressed = False
                grommetsInLeft.Background = originalBackgroundButtonColor
            End If
            If grommetsInRightPressed Then
                Call updateGrommets("grommetsInRight")
                grommetsInRightPressed = False
                grommetsInRight.Background = originalBackgroundButtonColor
            End If
            If grommetsInTopPressed Then
                Call updateGrommets("grommetsInTop")
                grommetsInTopPressed = False
                grommetsInTop.Background = originalBackgroundButtonColor
            End If
            If grommetsInBottomPressed Then
                Call updateGrommets("grommetsInBottom")
                grommetsInBottomPressed = False
                grommetsInBottom.Background = originalBackgroundButtonColor
            End If

            ' Only sides stored as pressed are turned on again; a white background is how a
            ' pressed side button is shown.
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInCornersPressed", 1) Then
                grommetsInCornersPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInCornersPressed", 1)
                grommetsInCorners.Background = Brushes.White
                Call updateGrommets("grommetsInCorners")
            End If
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInTopPressed", 1) Then
                grommetsInTopPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInTopPressed", 1)
                grommetsInTop.Background = Brushes.White
                Call updateGrommets("grommetsInTop")
            End If
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInBottomPressed", 1) Then
                grommetsInBottomPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInBottomPressed", 1)
                grommetsInBottom.Background = Brushes.White
                Call updateGrommets("grommetsInBottom")
            End If
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInLeftPressed", 1) Then
                grommetsInLeftPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInLeftPressed", 1)
                grommetsInLeft.Background = Brushes.White
                Call updateGrommets("grommetsInLeft")
            End If
            If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInRightPressed", 1) Then
                grommetsInRightPressed = CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("grommetsInRightPressed", 1)
                grommetsInRight.Background = Brushes.White
                Call updateGrommets("grommetsInRight")
            End If

            ' Both features are switched off after loading, so the dialog opens with border and
            ' grommets disabled even for a processed page.
            If EnableBorder.IsChecked Then
                Call disableBorderFunction()
                EnableBorder.IsChecked = False
            End If
            If EnableGrommets.IsChecked Then
                Call disableGrommetsFunction()
                EnableGrommets.IsChecked = False
            End If
        Else
            ' Defaults branch: the controls are filled from the default constants, and the page is
            ' treated as not yet processed.
            borderTypeComboBox.SelectedIndex = defaultBorderType
            borderSize.Text = CStr(defaultBorderSize)
            grommetSize.Text = CStr(defaultGrommetSize)
            marginFromPage.Text = CStr(defaultMarginSize)
            ' If the default margin fails the minimum-margin check, the margin is set to
            ' maxMarginValue instead.
            If Not validateMinMarginValue() Then
                marginFromPage.Text = CStr(maxMarginValue)
            End If
            grommetSpacingVertical.Text = CStr(defaultGrommetSpacingVertical)
            grommetSpacingHorizontal.Text = CStr(defaultGrommetSpacingHorizontal)
            numOfGrommetsVertical.Text = CStr(defaultNumOfGrommetsVertical)
            numOfGrommetsHorizontal.Text = CStr(defaultNumOfGrommetsHorizontal)
            grommetsPerSideRadioFunction()
            grommetsPerSideRadio.IsChecked = True

            grommetSpacingVertical.Visibility = Visibility.Hidden
            grommetSpacingHorizontal.Visibility = Visibility.Hidden
            grommetSpacingVerticalLabel.Visibility = Visibility.Hidden
            grommetSpacingHorizontalLabel.Visibility = Visibility.Hidden
            grommetSpacingVerticalUnits.Visibility = Visibility.Hidden
            grommetSpacingHorizontalUnits.Visibility = Visibility.Hidden
            numOfGrommetsVertical.Visibility = Visibility.Hidden
            numOfGrommetsHorizontal.Visibility = Visibility.Hidden
            numOfGrommetsVerticalLabel.Visibility = Visibility.Hidden
            numOfGrommetsHorizontalLabel.Visibility = Visibility.Hidden


            ' By default only the corners are pressed: corners are switched on when off, and all
            ' four sides are released.
            If Not grommetsInCornersPressed Then
                grommetsInCornersPressed = True
                Call updateGrommets("grommetsInCorners")
                grommetsInCorners.Background = Brushes.White
            End If
            If grommetsInLeftPressed Then
                Call updateGrommets("grommetsInLeft")
                grommetsInLeftPressed = False
                grommetsInLeft.Background = originalBackgroundButtonColor
            End If
            If grommetsInRightPressed Then
                Call updateGrommets("grommetsInRight")
                grommetsInRightPressed = False
                grommetsInRight.Background = originalBackgroundButtonColor
            End If
            If grommetsInTopPressed Then
                Call updateGrommets("grommetsInTop")
                grommetsInTopPressed = False
                grommetsInTop.Background = originalBackgroundButtonColor
            End If
            If grommetsInBottomPressed Then
                Call updateGrommets("grommetsInBottom")
                grommetsInBottomPressed = False
                grommetsInBottom.Background = originalBackgroundButtonColor
            End If

            ' No stored page size exists here, so the preview starts with no offset.
            startPreviewWidth = 0
            startPreviewHeight = 0

            If EnableBorder.IsChecked Then
                Call disableBorderFunction()
                EnableBorder.IsChecked = False
            End If
            If EnableGrommets.IsChecked Then
                Call disableGrommetsFunction()
                EnableGrommets.IsChecked = False
            End If
        End If
        ' Optimisation is turned off before turnOKOnOff recalculates the OK button from the new
        ' values.
        CorelDraw.Optimization = False
        Call turnOKOnOff()
        Return True
    End Function
    ''' <summary>
    ''' True only when the active distribution mode has valid inputs: both count fields in per-side
    ''' mode, both spacing flags in spacing mode; with neither radio checked it returns False.
    ''' </summary>
    Public Function PersideSpacingValid()
        If grommetsPerSideRadio.IsChecked = True Then
            ' And does not short-circuit, so validateNumOfGrommets runs on both fields even when
            ' the first one fails.
            If validateNumOfGrommets(numOfGrommetsVertical) And validateNumOfGrommets(numOfGrommetsHorizontal) Then Return True
        End If
        If grommetsSpacingRadio.IsChecked = True Then
            If spacingVerticalValid = True And spacingHorizontalValid = True Then Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns True as soon as any side flag is set; only when no side is pressed does it disable
    ''' the OK button, and it never enables it.
    ''' </summary>
    Public Function validGrommetsOn()
        If grommetsInCornersPressed = True Then Return True
        If grommetsInTopPressed = True Then Return True
        If grommetsInBottomPressed = True Then Return True
        If grommetsInLeftPressed = True Then Return True
        If grommetsInRightPressed = True Then Return True

        DataSource.enableDisableOKBt(False)
        Return False
    End Function
    ''' <summary>
    ''' Builds the artwork on either a rebuilt layer of a processed page or a fresh copy of the
    ''' selection or page, then restores units and view; it returns True on every path.
    ''' </summary>
    Public Function okFromOutside()

        '##################################################################################
        '#THIS IS THE MAIN WORKER IT CREATES THE LAYOUTS ETC. 
        '#IT FIRST SEES IF THERE IS A PREVIOUS BORDER PRESENT
        '#IF IT IS IT DELETES EVERYTHING BORDER RELATED  AND RECREATES IT
        '#ELSE IT DECIDES IF SELECTED SOURCE WAS A SELECTION OR A PAGE
        '#PERFORMS WORK ACCORDINGLY
        '#AFTER THAT EACH ELEMENT IS CHECKED AND BUILD IT BUILDS IT
        '##################################################################################
        GridDialog.Cursor = System.Windows.Input.Cursors.Wait
        ' Set only when the page already carries the named layer with "pageProcessed"; it picks
        ' between rebuilding in place and starting from a new copy.
        Dim isThereABorderAlreadyCreated As Boolean = False
        Dim borderShape As Corel.Interop.VGCore.Shape
        Dim grommetShape As Corel.Interop.VGCore.Shape



        ' The local grommetSize hides the control of the same name in this method, which is why
        ' the control is reached through Me further down.
        Dim grommetSize, border, margin As Double
        Dim i As Integer
        ' Layers are searched from the highest index down, guide layers are skipped, and the
        ' search stops at the first layer whose name matches.
        For i = CorelDraw.ActivePage.Layers.Count To 0 Step -1
            If CorelDraw.ActivePage.Layers(i).IsGuidesLayer = True Then
                Continue For
            End If
            If CorelDraw.ActivePage.Layers(i).Name = Border_and_Grommet_title(3) Then
                If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("pageProcessed", 1) Then
                    isThereABorderAlreadyCreated = True
                End If
                Exit For
            End If
        Next



        ' Rebuild path: the old generated layers are removed and the named layer is recreated on
        ' the same page.
        If isThereABorderAlreadyCreated = True Then

            ' Everything up to EndCommandGroup near the end forms a single undo step; that call is
            ' made only when the layer is marked "reusedFile", which is set only on this path.
            CorelDraw.ActiveDocument.BeginCommandGroup(Border_and_Grommet_title(3))

            Dim z As Integer

            ' Each of the three loops deletes at most one layer, the first match found from the
            ' top, for titles 3, 0 and 1 in turn.
            For z = CorelDraw.ActivePage.Layers.Count To 0 Step -1
                If CorelDraw.ActivePage.Layers(z).IsGuidesLayer = True Then
                    Continue For
                End If
                If CorelDraw.ActivePage.Layers(z).Name = Border_and_Grommet_title(3) Then
                    CorelDraw.ActivePage.Layers(z).Delete()
                    Exit For
                End If
            Next


            For z = CorelDraw.ActivePage.Layers.Count To 0 Step -1
                If CorelDraw.ActivePage.Layers(z).IsGuidesLayer = True Then
                    Continue For
                End If
                If CorelDraw.ActivePage.Layers(z).Name = Border_and_Grommet_title(0) Then
                    CorelDraw.ActivePage.Layers(z).Delete()
                    Exit For
                End If
            Next
            For z = CorelDraw.ActivePage.Layers.Count To 0 Step -1
                If CorelDraw.ActivePage.Layers(z).IsGuidesLayer = True Then
                    Continue For
                End If
                If CorelDraw.ActivePage.Layers(z).Name = Border_and_Grommet_title(1) Then
                    CorelDraw.ActivePage.Layers(z).Delete()
                    Exit For
                End If
            Next


            ' The recreated layer gets "reusedFile" but not "pageProcessed" here.
            CorelDraw.ActivePage.CreateLayer(Border_and_Grommet_title(3))

            ' This flag later decides between ending the command group and clearing the undo list.
            CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("reusedFile", 1) = True
            Call resizePage(0)
        Else

            ' Selection source: a new document is made from the current selection, and its page is
            ' cut down to the artwork.
            If sourceAreaSelectionRadio.IsChecked = True Then

                currentActiveSelection.CreateDocumentFrom(False)
                Dim newGroup As Corel.Interop.VGCore.Shape
                ' All shapes are grouped so they can be centred on the page and the page set to
                ' their combined width and height before they are ungrouped again.
                newGroup = CorelDraw.ActivePage.Shapes.All.Group
                newGroup.CreateSelection()

                CorelDraw.ActiveSelection.AlignAndDistribute(cdrAlignDistributeH.cdrAlignDistributeHAlignCenter, cdrAlignDistributeV.cdrAlignDistributeVAlignCenter, cdrAlignShapesTo.cdrAlignShapesToCenterOfPage, cdrDistributeArea.cdrDistributeToSelection, False, cdrTextAlignOrigin.cdrTextAlignBoundingBox, 0, 0)
                CorelDraw.ActivePage.SizeHeight = CorelDraw.ActiveSelection.SizeHeight
                CorelDraw.ActivePage.SizeWidth = CorelDraw.ActiveSelection.SizeWidth
                CorelDraw.ActiveSelection.Ungroup()
                ' cdrTenthMicron in OriginalDocumentUnits means the original units are not
                ' restored here; any other value puts the document and ruler units back to the
                ' stored ones.
                If Not OriginalDocumentUnits = cdrUnit.cdrTenthMicron Then
                    CorelDraw.ActiveDocument.Unit = OriginalDocumentUnits
                    CorelDraw.ActiveDocument.Rulers.HUnits = OriginalDocumentRulerH
                    CorelDraw.ActiveDocument.Rulers.VUnits = OriginalDocumentRulerV
                End If
                CorelDraw.ActivePage.CreateLayer(Border_and_Grommet_title(3))
                CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("pageProcessed", 1) = True
            Else
                ' Page source: the current page's index and name are kept in shared fields before
                ' the document is duplicated.
                currentPageIndex = CorelDraw.ActivePage.Index
                currentPageName = CorelDraw.ActivePage.Name

                If Not OriginalDocumentUnits = cdrUnit.cdrTenthMicron Then
                    CorelDraw.ActiveDocument.Unit = OriginalDocumentUnits
                    CorelDraw.ActiveDocument.Rulers.HUnits = OriginalDocumentRulerH
                    CorelDraw.ActiveDocument.Rulers.VUnits = OriginalDocumentRulerV
                End If
                ' The active page is marked before the loop so that it alone survives the page
                ' deletions.
                CorelDraw.ActiveDocument.Duplicate()
                CorelDraw.ActivePage.Properties("pageProcessed", 1) = True
                CorelDraw.ActivePage.CreateLayer(Border_and_Grommet_title(3))
                CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("pageProcessed", 1) = True
                ' While more than one page is left, the first page is deleted unless it is the
                ' marked one, in which case the last page goes; with pages A, B (marked), C, A is
                ' deleted, then C, leaving B.
                If CorelDraw.ActiveDocument.Pages.Count > 1 Then
                    While CorelDraw.ActiveDocument.Pages.Count > 1
                        If CorelDraw.ActiveDocument.Pages.First.Properties("pageProcessed", 1) Then
                            CorelDraw.ActiveDocument.Pages.Last.Delete()
                        Else
                            CorelDraw.ActiveDocument.Pages.First.Delete()
                        End If
                    End While
                End If
                ' The page-level mark is only a loop marker and is cleared once the single page
                ' remains; the layer keeps its own mark.
                CorelDraw.ActivePage.Properties("pageProcessed", 1) = False

            End If
        End If
        ' Ruler units other than inch, millimetre or centimetre are replaced, with inches for a US
        ' English interface and millimetres otherwise, and the entered values are read in those
        ' units.
        If CorelDraw.ActiveDocument.Rulers.HUnits <> cdrUnit.cdrInch And CorelDraw.ActiveDocument.Rulers.HUnits <> cdrUnit.cdrMillimeter And CorelDraw.ActiveDocument.Rulers.HUnits <> cdrUnit.cdrCentimeter Then
            '##check for what is the language of crdraw interface
            If CorelDraw.UILanguage = cdrTextLanguage.cdrEnglishUS Then
                CorelDraw.ActiveDocument.Unit = cdrUnit.cdrInch
                CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrInch
                CorelDraw.ActiveDocument.Rulers.VUnits = cdrUnit.cdrInch
            Else
                CorelDraw.ActiveDocument.Unit = cdrUnit.cdrMillimeter
                CorelDraw.ActiveDocument.Rulers.HUnits = cdrUnit.cdrMillimeter
                CorelDraw.ActiveDocument.Rulers.VUnits = cdrUnit.cdrMillimeter
            End If

        End If
        Call saveFileInfo()
        ' Text values are converted from the ruler unit to inches, so 25.4 typed in millimetres
        ' becomes 1; CDbl throws on text that is not a number.
        border = CorelDraw.ConvertUnits(CDbl(borderSize.Text), CorelDraw.ActiveDocument.Rulers.HUnits, cdrUnit.cdrInch)
        margin = CorelDraw.ConvertUnits(CDbl(marginFromPage.Text), CorelDraw.ActiveDocument.Rulers.HUnits, cdrUnit.cdrInch)

        ' Me is needed to reach the text box, because the local variable has the same name.
        grommetSize = CorelDraw.ConvertUnits(CDbl(Me.grommetSize.Text), CorelDraw.ActiveDocument.Rulers.HUnits, cdrUnit.cdrInch)

        ' When grommets go inside the border, the border is built first and then the grommets,
        ' each grouped and named with its own title.
        If grommetsInBorder.IsChecked = True And grommetsInBorder.IsEnabled Then
            If borderTypeComboBox.SelectedIndex = 0 Then
                Call createNoneborder(border)

            ElseIf borderTypeComboBox.SelectedIndex = 1 Then
                Call createColorborder(border)
            ElseIf borderTypeComboBox.SelectedIndex = 2 Then
                Call createborderStretch(border)
            ElseIf borderTypeComboBox.SelectedIndex = 3 Then
                Call createborderMirror(border)
            End If
            ' Every shape on the active layer goes into one group, so the layer active at this
            ' point must hold only the new border.
            CorelDraw.ActiveLayer.Shapes.All.CreateSelection()
            borderShape = CorelDraw.ActiveSelection.Group

            borderShape.Name = Border_and_Grommet_title(0)

            ' Grommet centres are placed half a grommet inside the margin; a 0.5-inch margin with
            ' 0.4-inch grommets gives 0.7 inches.
            Call placeGrommets(margin + grommetSize / 2, createGrommet(grommetSize))
            CorelDraw.ActiveLayer.Shapes.All.CreateSelection()
            grommetShape = CorelDraw.ActiveSelection.Group
            grommetShape.Name = Border_and_Grommet_title(1)
            ' The grommet shapes are moved onto the named layer and their own layer is deleted,
            ' which leaves border and grommets together.
            CorelDraw.ActivePage.Layers(Border_and_Grommet_title(1)).Shapes.All.MoveToLayer(CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)))
            CorelDraw.ActivePage.Layers(Border_and_Grommet_title(1)).Delete()

        Else
            ' Otherwise grommets are built first, and merged into the named layer right away only
            ' when no border follows.
            If EnableGrommets.IsChecked = True Then
                Call placeGrommets(margin + grommetSize / 2, createGrommet(grommetSize))
                CorelDraw.ActiveLayer.Shapes.All.CreateSelection()
                grommetShape = CorelDraw.ActiveSelection.Group
                grommetShape.Name = Border_and_Grommet_title(1)

                ' When a border follows, the grommet layer stays separate until the border is
                ' finished.
                If Not EnableBorder.IsChecked Then
                    CorelDraw.ActivePage.Layers(Border_and_Grommet_title(1)).Shapes.All.MoveToLayer(CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)))
                    CorelDraw.ActivePage.Layers(Border_and_Grommet_title(1)).Delete()
                End If
            End If


            ' The grommet layer is hidden while the border is built and shown again before it is
            ' merged.
            If EnableBorder.IsChecked = True Then
                If EnableGrommets.IsChecked = True Then
                    CorelDraw.ActivePage.Layers(Border_and_Grommet_title(1)).Visible = False
                End If
                If borderTypeComboBox.SelectedIndex = 0 Then
                    Call createNoneborder(border)
                ElseIf borderTypeComboBox.SelectedIndex = 1 Then
                    Call createColorborder(border)
                ElseIf borderTypeComboBox.SelectedIndex = 2 Then
                    Call createborderStretch(border)
                ElseIf borderTypeComboBox.SelectedIndex = 3 Then
                    Call createborderMirror(border)
                End If
                ' The border group is made from the active layer in the same way as in the
                ' grommets-in-border branch.
                CorelDraw.ActiveLayer.Shapes.All.CreateSelection()
                borderShape = CorelDraw.ActiveSelection.Group
                borderShape.Name = Border_and_Grommet_title(0)
                If EnableGrommets.IsChecked = True Then
                    CorelDraw.ActivePage.Layers(Border_and_Grommet_title(1)).Visible = True
                    CorelDraw.ActivePage.Layers(Border_and_Grommet_title(1)).Shapes.All.MoveToLayer(CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)))
                    CorelDraw.ActivePage.Layers(Border_and_Grommet_title(1)).Delete()
                End If

            End If
        End If


        ' Puts back the document's original units after the work in inches or millimetres, with
        ' the same cdrTenthMicron rule as earlier.
        If Not OriginalDocumentUnits = cdrUnit.cdrTenthMicron Then
            CorelDraw.ActiveDocument.Unit = OriginalDocumentUnits
            CorelDraw.ActiveDocument.Rulers.HUnits = OriginalDocumentRulerH
            CorelDraw.ActiveDocument.Rulers.VUnits = OriginalDocumentRulerV
        End If

        ' Fits the view to the page, activates the bottom layer and clears the selection, so no
        ' generated shape is left selected.
        CorelDraw.ActiveDocument.ActiveWindow.ActiveView.ToFitPage()
        CorelDraw.ActivePage.Layers.Bottom.Activate()

        CorelDraw.ActiveDocument.ClearSelection()
        ' The final page size is stored on the named layer next to the other settings.
        CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("stretchedPageSizeWidth", 1) = CorelDraw.ActivePage.SizeWidth
        CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("stretchedPageSizeHeight", 1) = CorelDraw.ActivePage.SizeHeight

        ' A new document has no earlier history worth keeping, so its undo list is cleared; a
        ' rebuilt page instead closes the command group opened at the start.
        If Not CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("reusedFile", 1) Then
            CorelDraw.ActiveDocument.ClearUndoList()
        Else
            CorelDraw.ActiveDocument.EndCommandGroup()
        End If

        ' Leftover preview images in the temp folder are deleted if they exist.
        If IO.File.Exists(IO.Path.GetTempPath & "image.png") Then
            IO.File.Delete(IO.Path.GetTempPath & "image.png")
        End If
        If IO.File.Exists(IO.Path.GetTempPath & "imageSelection.png") Then
            IO.File.Delete(IO.Path.GetTempPath & "imageSelection.png")
        End If
        ' Optimisation is turned off again before returning.
        CorelDraw.Optimization = False
        Return True
    End Function

End Class
End Namespace
