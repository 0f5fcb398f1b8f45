Imports Corel.Interop.VGCore
Namespace BorderAndGrommet
Partial Public Class DrawDialog
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Each enabled side gets a row of grommets running from corner position to corner position,
    ''' Margin in from the page edges. The corner flags add four separate copies. The caller's
    ''' Grommet is deleted at the end, so it must not be used after this call. Always returns True.
    ''' </summary>
    Public Function placeGrommets(Margin As Double, Grommet As Shape)

        Dim GromCopy0, GromCopy1, GromCopy3, GromCopy4 As Shape
        Dim GromCopy2() As Shape
        Dim i, gVert, gHorz As Integer
        ' gHorz sets how many grommets go on the top and bottom rows, and gVert how many go on the
        ' left and right rows.
        gVert = numGrommetsVertical
        gHorz = numGrommetsHorizontal

        If grommetsInBottomPressed Then

            'Creating bottom grommets
            GromCopy0 = Grommet.Duplicate()
            ' The name must be set before the Shapes(name) lookup below, which finds this copy by
            ' that name to start the selection.
            GromCopy0.Name = "bottom"
            GromCopy0.CenterX = Margin
            GromCopy0.CenterY = Margin
            ' With 2 or fewer, only the two end grommets are placed. A count of 0 or 1 still gives
            ' two.
            If gHorz > 2 Then 'Check to see if more than two grommets in horizontal row are requested
                ' Indices 0 to gHorz - 2 hold gHorz - 1 copies. With GromCopy0 that makes gHorz
                ' grommets, for example 5 for gHorz = 5.
                ReDim GromCopy2(gHorz - 2) 'Redim the array to the number of grommets requested
                CorelDraw.ActiveLayer.Shapes(GromCopy0.Name).CreateSelection() 'Select the shape which will be duplicated so that it will be added to our selection
                For i = 0 To gHorz - 2
                    GromCopy2(i) = GromCopy0.Duplicate 'Make the duplicates
                    GromCopy2(i).AddToSelection()
                Next
                'The size for the Selection is created here, taking the size of the last grommet in the array. This fix is only necessary for the Distribute center functionality that follows. 
                GromCopy2.Last.CenterX = CorelDraw.ActivePage.SizeWidth - Margin
                GromCopy2.Last.CenterY = Margin
                ' Distribute-center spaces the centers evenly across the selection. For example,
                ' with width 100, Margin 2 and 5 grommets, the centers land at 2, 26, 50, 74 and
                ' 98.
                CorelDraw.ActiveSelection.AlignAndDistribute(cdrAlignDistributeH.cdrAlignDistributeHDistributeCenter, cdrAlignDistributeV.cdrAlignDistributeVNone, cdrAlignShapesTo.cdrAlignShapesToLastSelected, cdrDistributeArea.cdrDistributeToSelection, False, cdrTextAlignOrigin.cdrTextAlignBoundingBox, 0.0, 0.0)
            Else
                ' The bottom-right end grommet, paired with GromCopy0 at bottom-left.
                GromCopy1 = GromCopy0.Duplicate 'Creating bottom right grommet
                GromCopy1.CenterX = CorelDraw.ActivePage.SizeWidth - Margin
                GromCopy1.CenterY = Margin
                GromCopy1.AddToSelection()
                CorelDraw.ActiveSelection.AlignAndDistribute(cdrAlignDistributeH.cdrAlignDistributeHDistributeCenter, cdrAlignDistributeV.cdrAlignDistributeVNone, cdrAlignShapesTo.cdrAlignShapesToLastSelected, cdrDistributeArea.cdrDistributeToSelection, False, cdrTextAlignOrigin.cdrTextAlignBoundingBox, 0.0, 0.0)
            End If
        End If

        If grommetsInTopPressed Then

            'Creating top grommets
            GromCopy0 = Grommet.Duplicate ' make a copy of the grommet
            ' The name must be set before the Shapes(name) lookup below.
            GromCopy0.Name = "top"
            GromCopy0.CenterX = Margin
            GromCopy0.CenterY = CorelDraw.ActivePage.SizeHeight - Margin
            If gHorz > 2 Then 'Check to see if more than two grommets in horizontal row are requested
                ReDim GromCopy2(gHorz - 2) 'Redim the array to the number of grommets requested
                CorelDraw.ActiveLayer.Shapes(GromCopy0.Name).CreateSelection() 'Select the shape which will be duplicated so that it will be added to our selection
                For i = 0 To gHorz - 2
                    GromCopy2(i) = GromCopy0.Duplicate 'Make the duplicates
                    GromCopy2(i).AddToSelection()
                Next
                'The size for the Selection is created here, taking the size of the last grommet in the array. This fix is only necessary for the Distribute center functionality that follows. 
                GromCopy2.Last.CenterX = CorelDraw.ActivePage.SizeWidth - Margin
                GromCopy2.Last.CenterY = CorelDraw.ActivePage.SizeHeight - Margin
                CorelDraw.ActiveSelection.AlignAndDistribute(cdrAlignDistributeH.cdrAlignDistributeHDistributeCenter, cdrAlignDistributeV.cdrAlignDistributeVNone, cdrAlignShapesTo.cdrAlignShapesToLastSelected, cdrDistributeArea.cdrDistributeToSelection, False, cdrTextAlignOrigin.cdrTextAlignBoundingBox, 0.0, 0.0)
            Else
                'Creating top right grommet
                ' Only this row's two ends are selected, so no earlier row is distributed with them.
                GromCopy0.CreateSelection()
                GromCopy1 = GromCopy0.Duplicate
                GromCopy1.CenterX = CorelDraw.ActivePage.SizeWidth - Margin
                GromCopy1.CenterY = CorelDraw.ActivePage.SizeHeight - Margin
                GromCopy1.AddToSelection()
                CorelDraw.ActiveSelection.AlignAndDistribute(cdrAlignDistributeH.cdrAlignDistributeHDistributeCenter, cdrAlignDistributeV.cdrAlignDistributeVNone, cdrAlignShapesTo.cdrAlignShapesToLastSelected, cdrDistributeArea.cdrDistributeToSelection, False, cdrTextAlignOrigin.cdrTextAlignBoundingBox, 0.0, 0.0)
            End If
        End If

        If grommetsInLeftPressed Then

            'Creating left side grommets
            GromCopy0 = Grommet.Duplicate ' make a copy of the grommet
            ' The left row starts bottom-left and ends top-left. The name must be set before the
            ' lookup below.
            GromCopy0.Name = "Left"
            GromCopy0.CenterX = Margin
            GromCopy0.CenterY = Margin
            ' With 2 or fewer, only the bottom and top ends are placed.
            If gVert > 2 Then 'Check to see if more than two grommets in vertical row are requested
                ReDim GromCopy2(gVert - 2) 'Redim the array to the number of grommets requested
                CorelDraw.ActiveLayer.Shapes(GromCopy0.Name).CreateSelection() 'Select the shape which will be duplicated so that it will be added to our selection
                For i = 0 To gVert - 2
                    GromCopy2(i) = GromCopy0.Duplicate 'Make the duplicates
                    GromCopy2(i).AddToSelection()
                Next
                'The size for the Selection is created here, taking the size of the last grommet in the array. This fix is only necessary for the Distribute center functionality that follows. 
                GromCopy2.Last.CenterX = Margin
                GromCopy2.Last.CenterY = CorelDraw.ActivePage.SizeHeight - Margin
                ' Only the vertical centers are distributed, so every grommet keeps X = Margin.
                CorelDraw.ActiveSelection.AlignAndDistribute(cdrAlignDistributeH.cdrAlignDistributeHNone, cdrAlignDistributeV.cdrAlignDistributeVDistributeCenter, cdrAlignShapesTo.cdrAlignShapesToLastSelected, cdrDistributeArea.cdrDistributeToSelection, False, cdrTextAlignOrigin.cdrTextAlignBoundingBox, 0.0, 0.0)
            Else
                'Creating left grommet
                ' Only this row's two ends are selected, so no earlier row is distributed with them.
                GromCopy0.CreateSelection()
                GromCopy1 = GromCopy0.Duplicate
                GromCopy1.CenterX = Margin
                GromCopy1.CenterY = CorelDraw.ActivePage.SizeHeight - Margin
                GromCopy1.AddToSelection()
                CorelDraw.ActiveSelection.AlignAndDistribute(cdrAlignDistributeH.cdrAlignDistributeHNone, cdrAlignDistributeV.cdrAlignDistributeVDistributeCenter, cdrAlignShapesTo.cdrAlignShapesToLastSelected, cdrDistributeArea.cdrDistributeToSelection, False, cdrTextAlignOrigin.cdrTextAlignBoundingBox, 0.0, 0.0)
            End If
        End If

        If grommetsInRightPressed Then

            'Creating right side grommets
            GromCopy0 = Grommet.Duplicate ' make a copy of the grommet
            ' The right row runs from bottom-right to top-right at X = SizeWidth - Margin.
            GromCopy0.Name = "right"
            GromCopy0.CenterX = CorelDraw.ActivePage.SizeWidth - Margin
            GromCopy0.CenterY = Margin
            If gVert > 2 Then 'Check to see if more than two grommets in vertical row are requested
                ReDim GromCopy2(gVert - 2) 'Redim the array to the number of grommets requested
                CorelDraw.ActiveLayer.Shapes(GromCopy0.Name).CreateSelection() 'Select the shape which will be duplicated so that it will be added to our selection
                For i = 0 To gVert - 2
                    GromCopy2(i) = GromCopy0.Duplicate 'Make the duplicates
                    GromCopy2(i).AddToSelection()
                Next
                'The size for the Selection is created here, taking the size of the last grommet in the array. This fix is only necessary for the Distribute center functionality that follows. 
                GromCopy2.Last.CenterX = CorelDraw.ActivePage.SizeWidth - Margin
                GromCopy2.Last.CenterY = CorelDraw.ActivePage.SizeHeight - Margin
                CorelDraw.ActiveSelection.AlignAndDistribute(cdrAlignDistributeH.cdrAlignDistributeHNone, cdrAlignDistributeV.cdrAlignDistributeVDistributeCenter, cdrAlignShapesTo.cdrAlignShapesToLastSelected, cdrDistributeArea.cdrDistributeToSelection, False, cdrTextAlignOrigin.cdrTextAlignBoundingBox, 0.0, 0.0)
            Else
                'Creating right grommet
                ' Only this row's two ends are selected, so no earlier row is distributed with them.
                GromCopy0.CreateSelection()
                GromCopy1 = GromCopy0.Duplicate ' make a copy of the grommet
                GromCopy1.CenterX = CorelDraw.ActivePage.SizeWidth - Margin
                GromCopy1.CenterY = CorelDraw.ActivePage.SizeHeight - Margin
                GromCopy1.AddToSelection()
                CorelDraw.ActiveSelection.AlignAndDistribute(cdrAlignDistributeH.cdrAlignDistributeHNone, cdrAlignDistributeV.cdrAlignDistributeVDistributeCenter, cdrAlignShapesTo.cdrAlignShapesToLastSelected, cdrDistributeArea.cdrDistributeToSelection, False, cdrTextAlignOrigin.cdrTextAlignBoundingBox, 0.0, 0.0)
            End If
        End If

        ' Corner copies are placed directly and are not selected or distributed. Where a side row
        ' is also enabled, the row ends sit at these same four positions.
        If grommetsInCornersPressed Then

            'Creating top left grommet
            GromCopy0 = Grommet.Duplicate
            GromCopy0.Name = "corner"
            GromCopy0.CenterX = Margin
            GromCopy0.CenterY = CorelDraw.ActivePage.SizeHeight - Margin

            'Creating bottom left grommet
            GromCopy1 = Grommet.Duplicate
            GromCopy1.Name = "corner"
            GromCopy1.CenterX = Margin
            GromCopy1.CenterY = Margin

            'Creating top right grommet
            GromCopy3 = Grommet.Duplicate
            GromCopy3.Name = "corner"
            GromCopy3.CenterX = CorelDraw.ActivePage.SizeWidth - Margin
            GromCopy3.CenterY = CorelDraw.ActivePage.SizeHeight - Margin

            'Creating bottom right grommet
            GromCopy4 = Grommet.Duplicate
            GromCopy4.Name = "corner"
            GromCopy4.CenterX = CorelDraw.ActivePage.SizeWidth - Margin
            GromCopy4.CenterY = Margin
        End If

        'Delete the original grommet 
        Grommet.Delete()

        Return True
    End Function
    ''' <summary>
    ''' Writes the panel state to the page layer named by Border_and_Grommet_title.Item(3), so that
    ''' list needs at least four items and that layer must exist on the active page. Always returns
    ''' True.
    ''' </summary>
    Function saveFileInfo()

        'Adding dialog information to the file
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("actualPageSizeWidth", 1) = CorelDraw.ActivePage.SizeWidth
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("actualPageSizeHeight", 1) = CorelDraw.ActivePage.SizeHeight
        ' Records the ruler units the dialog values were entered in.
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("dialogUnits", 1) = CorelDraw.ActiveDocument.Rulers.HUnits
        'Border size and grommet size are stored in page units. When reopened the page size may not be the same as when first
        'drawn. Actual page size is used to calulate the correct values.
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("borderSize", 1) = borderSize.Text
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("grommetSize", 1) = grommetSize.Text
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("marginFromPage", 1) = marginFromPage.Text
        ' IsChecked is a nullable Boolean, so the stored value may be empty instead of True or
        ' False.
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("distributionPerSide", 1) = grommetsPerSideRadio.IsChecked
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("numOfGrommetsVertical", 1) = numOfGrommetsVertical.Text
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("numOfGrommetsHorizontal", 1) = numOfGrommetsHorizontal.Text
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("distributionSpacing", 1) = grommetsSpacingRadio.IsChecked
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("grommetSpacingVertical", 1) = grommetSpacingVertical.Text
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("grommetSpacingHorizontal", 1) = grommetSpacingHorizontal.Text
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("grommetsInCornersPressed", 1) = grommetsInCornersPressed
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("grommetsInTopPressed", 1) = grommetsInTopPressed
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("grommetsInBottomPressed", 1) = grommetsInBottomPressed
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("grommetsInLeftPressed", 1) = grommetsInLeftPressed
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("grommetsInRightPressed", 1) = grommetsInRightPressed
        ' Stores the index, not the item text, so reordering the combo box items changes what a
        ' saved page restores.
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("borderTypeComboBoxSelectedIndex", 1) = borderTypeComboBox.SelectedIndex
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("borderColorHex", 1) = borderColorHex
        ' This marker is written last, so it is set only if every earlier write succeeded.
        CorelDraw.ActivePage.Layers.Item(Border_and_Grommet_title.Item(3)).Properties("pageProcessed", 1) = True

        Return True
    End Function

End Class
End Namespace
