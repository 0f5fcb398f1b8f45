' Keeps the dialog's preview of a page border and grommet markers in step with the border and
' grommet inputs. Text-changed and check handlers first clean and check the typed value with
' validateDecimalNumber or validateNumOfGrommets, then scale it by calculatedRatio into preview
' sizes (previewborderSize, previewMarginValue, previewGrommetSize). Those sizes drive the sizes
' of borderOutline, grommetsHolder and borderContainer. The handlers then hand off to
' updateGrommets, showPreviewPageSize, validGrommetsOn and turnOKOnOff. The border types in
' borderTypeComboBox switch between no fill, a picked solid color, and eight copies of the source
' image that are flipped, or flipped and stretched, around the preview.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Text.RegularExpressions

Namespace BorderAndGrommet
Partial Public Class DrawDialog
    Inherits UserControl

    ''' <summary>
    ''' Lays out numOfGrommets ellipses in a column by giving each a top margin of verticalGap times
    ''' its index. targetName must hold at least numOfGrommets slots. At least two grommets are
    ''' needed so the divisor is not zero; validateNumOfGrommets only accepts counts above 1.
    ''' Example: a 300 high outline, 10 grommets wide, margin 5 and 5 grommets give (300 - 10 - 10)
    ''' / 4 = 70, so the tops sit at 0, 70, 140, 210 and 280. The last one then ends at 290, which
    ''' is the outline height less both margins. That is the height grommetsHolder gets elsewhere in
    ''' this file.
    ''' </summary>
    Public Function addGrommetMarkersVertical(target As Canvas, targetName As Ellipse(), numOfGrommets As Integer, sizeOfGrommet As Double)
        Dim verticalGap As Double

        ' The spacing is measured against the outer border outline when grommets sit in the
        ' border, and against the image preview otherwise. The same choice sizes grommetsHolder in
        ' the check handlers below.
        If grommetsInBorder.IsChecked Then
            verticalGap = (borderOutline.ActualHeight - sizeOfGrommet - (previewMarginValue * 2)) / (numOfGrommets - 1)
        Else
            verticalGap = (previewImageHolder.ActualHeight - sizeOfGrommet - (previewMarginValue * 2)) / (numOfGrommets - 1)
        End If

        For i As Integer = 0 To numOfGrommets - 1
            ' Each slot gets a new Ellipse that is added to the canvas. Ellipses from an earlier
            ' call stay in target.Children unless the caller removes them.
            targetName(i) = New Ellipse()
            targetName(i).Fill = CType(FindResource("grommetCenter"), SolidColorBrush)
            targetName(i).Stroke = CType(FindResource("GrommetOutline"), SolidColorBrush)
            targetName(i).Height = sizeOfGrommet
            targetName(i).Width = sizeOfGrommet
            targetName(i).Visibility = Visibility.Visible
            targetName(i).Margin = New Thickness(0, verticalGap * i, 0, 0)
            target.Children.Add(targetName(i))
        Next


        Return True

    End Function

    ''' <summary>
    ''' Works like addGrommetMarkersVertical, but spreads the ellipses along the width using left
    ''' margins. Example: a 400 wide image, 10 grommets wide, margin 5 and 3 grommets give (400 - 10
    ''' - 10) / 2 = 190, so the left offsets are 0, 190 and 380. The same preconditions hold: the
    ''' array must be large enough, and there must be more than one grommet.
    ''' </summary>
    Public Function addGrommetMarkersHorizontal(target As Canvas, targetName As Ellipse(), numOfGrommets As Integer, sizeOfGrommet As Double)

        Dim horizontalGap As Double
        If grommetsInBorder.IsChecked Then
            horizontalGap = (borderOutline.ActualWidth - sizeOfGrommet - (previewMarginValue * 2)) / (numOfGrommets - 1)
        Else
            horizontalGap = (previewImageHolder.ActualWidth - sizeOfGrommet - (previewMarginValue * 2)) / (numOfGrommets - 1)
        End If


        For i As Integer = 0 To numOfGrommets - 1
            targetName(i) = New Ellipse()
            targetName(i).Fill = CType(FindResource("grommetCenter"), SolidColorBrush)
            targetName(i).Stroke = CType(FindResource("GrommetOutline"), SolidColorBrush)
            targetName(i).Height = sizeOfGrommet
            targetName(i).Width = sizeOfGrommet
            targetName(i).Visibility = Visibility.Visible
            targetName(i).VerticalAlignment = Windows.VerticalAlignment.Bottom
            targetName(i).Margin = New Thickness(horizontalGap * i, 0, 0, 0)
            target.Children.Add(targetName(i))
        Next

        Return True

    End Function

    ''' <summary>
    ''' Each side button is a two-state toggle. The matching Pressed field holds the state, and a
    ''' white background marks it as pressed. updateGrommets runs before the flag flips, and
    ''' validGrommetsOn runs after it.
    ''' </summary>
    Private Sub grommetsInCorners_Click(sender As Object, e As RoutedEventArgs)
        updateGrommets("grommetsInCorners")
        If grommetsInCornersPressed = True Then
            grommetsInCorners.Background = originalBackgroundButtonColor
            grommetsInCornersPressed = False
        Else
            grommetsInCorners.Background = Brushes.White
            grommetsInCornersPressed = True
        End If
        validGrommetsOn()
    End Sub

    ''' <summary>
    ''' Same toggle pattern as grommetsInCorners_Click, for the top row of grommets.
    ''' </summary>
    Private Sub grommetsInTop_Click(sender As Object, e As RoutedEventArgs)
        updateGrommets("grommetsInTop")
        If grommetsInTopPressed = True Then
            grommetsInTop.Background = originalBackgroundButtonColor
            grommetsInTopPressed = False
        Else
            grommetsInTop.Background = Brushes.White
            grommetsInTopPressed = True
        End If
        validGrommetsOn()
    End Sub

    ''' <summary>
    ''' Same toggle pattern, for the bottom row.
    ''' </summary>
    Private Sub grommetsInBottom_Click(sender As Object, e As RoutedEventArgs)
        updateGrommets("grommetsInBottom")
        If grommetsInBottomPressed = True Then
            grommetsInBottom.Background = originalBackgroundButtonColor
            grommetsInBottomPressed = False
        Else
            grommetsInBottom.Background = Brushes.White
            grommetsInBottomPressed = True
        End If
        validGrommetsOn()
    End Sub

    ''' <summary>
    ''' Same toggle pattern, for the left column.
    ''' </summary>
    Private Sub grommetsInLeft_Click(sender As Object, e As RoutedEventArgs)
        updateGrommets("grommetsInLeft")
        If grommetsInLeftPressed = True Then
            grommetsInLeft.Background = originalBackgroundButtonColor
            grommetsInLeftPressed = False
        Else
            grommetsInLeft.Background = Brushes.White
            grommetsInLeftPressed = True
        End If
        validGrommetsOn()
    End Sub
    ''' <summary>
    ''' Same toggle pattern, for the right column.
    ''' </summary>
    Private Sub grommetsInRight_Click(sender As Object, e As RoutedEventArgs)
        updateGrommets("grommetsInRight")
        If grommetsInRightPressed = True Then
            grommetsInRight.Background = originalBackgroundButtonColor
            grommetsInRightPressed = False
        Else
            grommetsInRight.Background = Brushes.White
            grommetsInRightPressed = True
        End If
        validGrommetsOn()
    End Sub

    ''' <summary>
    ''' Shows the border in the preview. It also runs when the border is switched on.
    ''' </summary>
    Public Function EnableBorderFunction()
        ' A failed check or empty text falls back to defaultBorderSize, so CDbl below always gets
        ' text to convert.
        If Not validateDecimalNumber(borderSize) Then
            borderSize.Text = defaultBorderSize
        End If

        If borderSize.Text.Length < 1 Then
            borderSize.Text = defaultBorderSize
        End If

        ' The border width is scaled into preview units. Example: a border of 2 with
        ' calculatedRatio 10 gives 20, so the outline becomes 40 larger than the image in each
        ' direction.
        previewborderSize = CDbl(borderSize.Text) * calculatedRatio

        borderOutline.Height = previewImageHolder.ActualHeight + (previewborderSize * 2)
        borderOutline.Width = previewImageHolder.ActualWidth + (previewborderSize * 2)

        borderSize.IsEnabled = True
        borderTypeComboBox.IsEnabled = True

        ' Grommets can only be placed in the border while grommets themselves are enabled.
        If EnableGrommets.IsChecked Then
            grommetsInBorder.IsEnabled = True
        End If

        ' Index 1 is the solid color type. Its fill is rebuilt from borderColorHex, which
        ' borderTypeComboBox_DropDownClosed stores when a color is picked. All other types leave
        ' the outline unfilled.
        If borderTypeComboBox.SelectedIndex = 1 Then
            Dim converter As BrushConverter
            converter = New BrushConverter()
            Dim colorValue As SolidColorBrush = CType(converter.ConvertFrom(borderColorHex), SolidColorBrush)
            borderOutline.Fill = colorValue
        Else
            borderOutline.Fill = Nothing

        End If
        showPreviewPageSize()
        borderContainer.Visibility = Visibility.Visible

        ' The image-based types 2 and 3 rebuild their eight image pieces. The container is sized
        ' from the image plus the new border, the same size the outline was just given.
        If borderTypeComboBox.SelectedIndex = 3 Or borderTypeComboBox.SelectedIndex = 2 Then
            generatePreviewMirrorStretch()
            borderContainer.Height = previewImageHolder.ActualHeight + (previewborderSize * 2)
            borderContainer.Width = previewImageHolder.ActualWidth + (previewborderSize * 2)
        End If

        turnOKOnOff()

        If EnableGrommets.IsChecked Then
            validGrommetsOn()
        End If

        Return True
    End Function

    Private Sub Enableborder_Checked(sender As Object, e As RoutedEventArgs) Handles EnableBorder.Checked
        EnableBorderFunction()
    End Sub

    ''' <summary>
    ''' Hides the border. The border size text is still cleaned so that a later EnableBorderFunction
    ''' finds a usable value.
    ''' </summary>
    Public Function disableBorderFunction()

        If Not validateDecimalNumber(borderSize) Then
            borderSize.Text = defaultBorderSize
        End If

        If borderSize.Text.Length < 1 Then
            borderSize.Text = defaultBorderSize
        End If


        ' The outline shrinks back to exactly the image size, which removes the border area from
        ' the preview.
        borderOutline.Height = previewImageHolder.ActualHeight
        borderOutline.Width = previewImageHolder.ActualWidth
        borderSize.IsEnabled = False
        borderTypeComboBox.IsEnabled = False

        ' Grommets cannot stay in a border that no longer shows. Unchecking here also raises
        ' grommetsInborder_Unchecked, which resizes grommetsHolder to the image. After that,
        ' updateGrommets runs once more.
        If grommetsInBorder.IsChecked Then
            grommetsInBorder.IsChecked = False
            updateGrommets("Enableborder_Unchecked")
        End If

        If grommetsInBorder.IsEnabled Then
            grommetsInBorder.IsEnabled = False
        End If

        showPreviewPageSize()
        borderContainer.Visibility = Visibility.Hidden

        turnOKOnOff()

        validGrommetsOn()

        Return True
    End Function


    Private Sub Enableborder_Unchecked(sender As Object, e As RoutedEventArgs) Handles EnableBorder.Unchecked
        disableBorderFunction()
    End Sub

    ''' <summary>
    ''' Loads the current source image into one Image control, sized to the image preview. The file
    ''' read is imageSelection.png in the temp folder when SelectionIsValid is set, and image.png
    ''' there otherwise.
    ''' </summary>
    Public Function loadBorderImage(targetGridHolder As System.Windows.Controls.Image)
        Dim myStream As System.IO.MemoryStream
        Dim myBitmap As New System.Windows.Media.Imaging.BitmapImage
        myStream = New IO.MemoryStream

        If SelectionIsValid Then
            myStream = createStream(IO.Path.GetTempPath() & "imageSelection.png")

        Else
            myStream = createStream(IO.Path.GetTempPath() & "image.png")
        End If

        ' The stream is rewound so BitmapImage reads the PNG from its first byte.
        myStream.Seek(0, IO.SeekOrigin.Begin)
        myStream.Position = 0

        With myBitmap
            .BeginInit()
            .StreamSource = myStream
            ' OnLoad decodes the whole image during EndInit. The bitmap therefore no longer
            ' depends on the stream once the local reference is dropped.
            .CacheOption = Windows.Media.Imaging.BitmapCacheOption.OnLoad
            .EndInit()
        End With

        myStream = Nothing

        targetGridHolder.Source = myBitmap
        targetGridHolder.Stretch = Stretch.Uniform
        targetGridHolder.Width = previewImageHolder.ActualWidth
        targetGridHolder.Height = previewImageHolder.ActualHeight

        Return True
    End Function

    ''' <summary>
    ''' Fills all eight border pieces with the source image. It then gives each piece a
    ''' ScaleTransform for the selected border type. For any other index the transforms already on
    ''' the pieces are left unchanged.
    ''' </summary>
    Public Function generatePreviewMirrorStretch()
        loadBorderImage(borderLeftImageHolder)
        loadBorderImage(borderRightImageHolder)
        loadBorderImage(borderTopImageHolder)
        loadBorderImage(borderBottomImageHolder)
        loadBorderImage(borderTopLeftImageHolder)
        loadBorderImage(borderTopRightImageHolder)
        loadBorderImage(borderBottomLeftImageHolder)
        loadBorderImage(borderBottomRightImageHolder)

        ' For the stretch type (index 2), each piece is flipped like in the mirror type and also
        ' scaled 15 times along the axes it flips. For example, the left and right pieces get
        ' (-15, 1), and the corner pieces get (-15, -15).
        Dim stretchScale As Double = 15

        If borderTypeComboBox.SelectedIndex = 2 Then
            ' Each piece gets its own ScaleTransform instance rather than sharing one object.
            Dim stretchValue As New System.Windows.Media.ScaleTransform(-stretchScale, 1)
            borderLeftImageHolder.RenderTransform = stretchValue
            stretchValue = New System.Windows.Media.ScaleTransform(-stretchScale, 1)
            borderRightImageHolder.RenderTransform = stretchValue
            stretchValue = New System.Windows.Media.ScaleTransform(1, -stretchScale)
            borderTopImageHolder.RenderTransform = stretchValue
            stretchValue = New System.Windows.Media.ScaleTransform(1, -stretchScale)
            borderBottomImageHolder.RenderTransform = stretchValue
            stretchValue = New System.Windows.Media.ScaleTransform(-stretchScale, -stretchScale)
            borderTopLeftImageHolder.RenderTransform = stretchValue
            stretchValue = New System.Windows.Media.ScaleTransform(-stretchScale, -stretchScale)
            borderTopRightImageHolder.RenderTransform = stretchValue
            stretchValue = New System.Windows.Media.ScaleTransform(-stretchScale, -stretchScale)
            borderBottomLeftImageHolder.RenderTransform = stretchValue
            stretchValue = New System.Windows.Media.ScaleTransform(-stretchScale, -stretchScale)
            borderBottomRightImageHolder.RenderTransform = stretchValue
        End If
        ' For the mirror type (index 3), the side pieces flip across one axis and the corners flip
        ' across both. None of them changes size.
        If borderTypeComboBox.SelectedIndex = 3 Then
            Dim mirroredValue As New System.Windows.Media.ScaleTransform(-1, 1)
            borderLeftImageHolder.RenderTransform = mirroredValue
            mirroredValue = New System.Windows.Media.ScaleTransform(-1, 1)
            borderRightImageHolder.RenderTransform = mirroredValue
            mirroredValue = New System.Windows.Media.ScaleTransform(1, -1)
            borderTopImageHolder.RenderTransform = mirroredValue
            mirroredValue = New System.Windows.Media.ScaleTransform(1, -1)
            borderBottomImageHolder.RenderTransform = mirroredValue
            mirroredValue = New System.Windows.Media.ScaleTransform(-1, -1)
            borderTopLeftImageHolder.RenderTransform = mirroredValue
            mirroredValue = New System.Windows.Media.ScaleTransform(-1, -1)
            borderTopRightImageHolder.RenderTransform = mirroredValue
            mirroredValue = New System.Windows.Media.ScaleTransform(-1, -1)
            borderBottomLeftImageHolder.RenderTransform = mirroredValue
            mirroredValue = New System.Windows.Media.ScaleTransform(-1, -1)
            borderBottomRightImageHolder.RenderTransform = mirroredValue
        End If

        Return True
    End Function

    ''' <summary>
    ''' Shows or hides all eight image pieces together. Hidden keeps their layout space, unlike
    ''' Collapsed.
    ''' </summary>
    Public Function showHideMirrorAndStretchBorders(show As Boolean)
        If show = True Then
            borderLeft.Visibility = Visibility.Visible
            borderRight.Visibility = Visibility.Visible
            borderTop.Visibility = Visibility.Visible
            borderBottom.Visibility = Visibility.Visible
            borderTopLeft.Visibility = Visibility.Visible
            borderTopRight.Visibility = Visibility.Visible
            borderBottomLeft.Visibility = Visibility.Visible
            borderBottomRight.Visibility = Visibility.Visible
        Else
            borderLeft.Visibility = Visibility.Hidden
            borderRight.Visibility = Visibility.Hidden
            borderTop.Visibility = Visibility.Hidden
            borderBottom.Visibility = Visibility.Hidden
            borderTopLeft.Visibility = Visibility.Hidden
            borderTopRight.Visibility = Visibility.Hidden
            borderBottomLeft.Visibility = Visibility.Hidden
            borderBottomRight.Visibility = Visibility.Hidden
        End If

        Return True
    End Function

    ''' <summary>
    ''' Applies the chosen border type once the list closes. Index 0 is none, 1 is a solid color, 2
    ''' is stretch and 3 is mirror. Each branch also sets the tooltip for that type.
    ''' </summary>
    Private Sub borderTypeComboBox_DropDownClosed(sender As Object, e As EventArgs) Handles borderTypeComboBox.DropDownClosed
        If borderTypeComboBox.SelectedIndex = 0 Then
            borderOutline.Fill = Nothing
            borderTypeComboBox.ToolTip = Border_and_Grommet_Tooltip(9)
            showHideMirrorAndStretchBorders(False)

        ElseIf borderTypeComboBox.SelectedIndex = 1 Then

            ' For the solid color type, a color dialog is shown through the interop Color object.
            ' Only when UserAssignEx returns True is the chosen color's HexValue used.
            Dim newColor As Corel.Interop.VGCore.Color
            newColor = New Corel.Interop.VGCore.Color

            showHideMirrorAndStretchBorders(False)

            If newColor.UserAssignEx = True Then

                newColor.SetName(Border_and_Grommet_title(0))

                Dim converter As BrushConverter
                converter = New BrushConverter()

                Dim colorValue As SolidColorBrush = CType(converter.ConvertFrom(newColor.HexValue), SolidColorBrush)
                ' Storing the hex lets EnableBorderFunction refill the outline later without
                ' asking again. myNewColor keeps the picked Color object.
                borderColorHex = newColor.HexValue
                borderOutline.Fill = colorValue
                myNewColor = newColor
                borderTypeComboBox.ToolTip = Border_and_Grommet_Tooltip(10)
            Else
                ' A cancelled pick falls back to no border, so the list never shows the color type
                ' without a fill.
                borderTypeComboBox.SelectedIndex = 0
                borderOutline.Fill = Nothing
                borderTypeComboBox.ToolTip = Border_and_Grommet_Tooltip(9)
            End If
        ElseIf borderTypeComboBox.SelectedIndex = 2 Then
            borderOutline.Fill = Nothing
            borderTypeComboBox.ToolTip = Border_and_Grommet_Tooltip(11)
            showHideMirrorAndStretchBorders(True)
            generatePreviewMirrorStretch()
            ' ActualHeight and ActualWidth give the outline size from the last layout pass, which
            ' already includes the current border.
            borderContainer.Height = borderOutline.ActualHeight
            borderContainer.Width = borderOutline.ActualWidth
        ElseIf borderTypeComboBox.SelectedIndex = 3 Then
            borderOutline.Fill = Nothing
            showHideMirrorAndStretchBorders(True)
            borderTypeComboBox.ToolTip = Border_and_Grommet_Tooltip(12)
            generatePreviewMirrorStretch()
            borderContainer.Height = borderOutline.ActualHeight
            borderContainer.Width = borderOutline.ActualWidth

        Else
            borderOutline.Fill = Nothing
        End If

    End Sub

    ''' <summary>
    ''' With grommets in the border, grommetsHolder covers the whole outline less the page margin on
    ''' both sides. Example: a 300 by 400 outline with margin 5 gives a 290 by 390 holder.
    ''' </summary>
    Private Sub grommetsInborder_Checked(sender As Object, e As RoutedEventArgs) Handles grommetsInBorder.Checked
        grommetsHolder.Height = borderOutline.ActualHeight - (previewMarginValue * 2)
        grommetsHolder.Width = borderOutline.ActualWidth - (previewMarginValue * 2)
        updateGrommets("grommetsInborder")
    End Sub

    ''' <summary>
    ''' Without the border, the holder shrinks to the image preview less the same margins.
    ''' </summary>
    Private Sub grommetsInborder_Unchecked(sender As Object, e As RoutedEventArgs) Handles grommetsInBorder.Unchecked
        grommetsHolder.Height = previewImageHolder.ActualHeight - (previewMarginValue * 2)
        grommetsHolder.Width = previewImageHolder.ActualWidth - (previewMarginValue * 2)
        updateGrommets("grommetsInborder")
    End Sub

    ''' <summary>
    ''' Checks a grommet count and cleans it in the text box. The count must be a whole number
    ''' greater than 1 and smaller than the larger side of the active page. Valid text is shown dark
    ''' gray on black, and a rejected count is shown in red.
    ''' </summary>
    Public Function validateNumOfGrommets(textData As TextBox)
        If textData.Text.Length > 0 Then

            ' At most six characters are kept, so the digits left afterwards always fit in an
            ' Integer.
            If textData.Text.Length > 6 Then
                textData.Text = textData.Text.Substring(0, 6)
            End If

            If Regex.Match(textData.Text, "\d").Success Then
                ' The class [^\d] keeps the digits and drops everything else. Assigning Text moves
                ' the caret to the start, so it is put back at the end.
                textData.Text = Integer.Parse(Regex.Replace(textData.Text, "[^\d]", ""))
                textData.[Select](textData.Text.Length, 0)

                If CDbl(textData.Text) > 1 Then
                    Dim maxVal As Integer = 10
                    ' The upper limit is the longer page side, converted with CInt. Example: on a
                    ' 24 by 36 page the limit is 36, so 35 passes and 36 is shown red. The
                    ' starting value of 10 is always replaced.
                    If CorelDraw.ActivePage.SizeHeight > CorelDraw.ActivePage.SizeWidth Then
                        maxVal = CInt(CorelDraw.ActivePage.SizeHeight)
                    Else
                        maxVal = CInt(CorelDraw.ActivePage.SizeWidth)
                    End If

                    If CDbl(textData.Text) < maxVal Then
                        textData.BorderBrush = Brushes.DarkGray
                        textData.Foreground = Brushes.Black
                        validateNumOfGrommets = True
                        Return True
                    Else
                        textData.BorderBrush = Brushes.Red
                        textData.Foreground = Brushes.Red
                    End If
                Else
                    textData.BorderBrush = Brushes.Red
                    textData.Foreground = Brushes.Red
                End If

            Else
                ' Text with no digits at all is cleared. The red marking is then applied on the
                ' next call, through the empty-text branch.
                textData.Text = ""
            End If

        Else
            textData.BorderBrush = Brushes.Red
            textData.Foreground = Brushes.Red
        End If

        Return False
    End Function

    ''' <summary>
    ''' Cleans a text box down to one number and returns whether it is usable, coloring the box as
    ''' it goes. A decimal with a point is tried first, then one with a comma, and then plain
    ''' digits. The caret is moved to the end after each rewrite.
    ''' </summary>
    Public Function validateDecimalNumber(textData As TextBox, Optional noZero As Boolean = False)

        If textData.Text.Length > 0 Then
            If Regex.Match(textData.Text, "\d").Success Then

                ' The first run of the form digits-point-digits is kept and any other characters
                ' are dropped. Example: 12.5cm becomes 12.5, and .5 stays .5.
                If Regex.Match(textData.Text, "\d*\.\d+").Success Then
                    textData.Text = Regex.Match(textData.Text, "\d*\.\d+").ToString
                    textData.[Select](textData.Text.Length, 0)

                    If IsNumeric(textData.Text) = True Then
                        textData.BorderBrush = Brushes.DarkGray
                        textData.Foreground = Brushes.Black
                        Return True
                    Else
                        textData.BorderBrush = Brushes.Red
                        textData.Foreground = Brushes.Red
                        Return False
                    End If

                Else
                    ' The same rule applies with a comma as the decimal separator. Example: 3,25
                    ' mm becomes 3,25.
                    If Regex.Match(textData.Text, "\d*,\d+").Success Then
                        textData.Text = Regex.Match(textData.Text, "\d*,\d+").ToString
                        textData.[Select](textData.Text.Length, 0)

                        If IsNumeric(textData.Text) = True Then
                            textData.BorderBrush = Brushes.DarkGray
                            textData.Foreground = Brushes.Black
                            Return True
                        Else
                            textData.BorderBrush = Brushes.Red
                            textData.Foreground = Brushes.Red
                            Return False
                        End If
                    Else
                        ' A point or comma with no digits after it, as in 5. while typing, is left
                        ' as typed in neutral colors but reported as not usable.
                        If Regex.Match(textData.Text, "\.").Success Then
                            textData.BorderBrush = Brushes.DarkGray
                            textData.Foreground = Brushes.Black
                            Return False
                        ElseIf Regex.Match(textData.Text, ",").Success Then
                            textData.BorderBrush = Brushes.DarkGray
                            textData.Foreground = Brushes.Black
                            Return False
                        Else
                            ' Digits alone are kept. noZero only applies in this branch, so 0 is
                            ' refused when it is set, while a decimal such as 0.0 returns True
                            ' from the branches above.
                            If Regex.Match(textData.Text, "\d*").Success Then
                                textData.Text = Regex.Match(textData.Text, "\d*").ToString
                                textData.[Select](textData.Text.Length, 0)

                                If IsNumeric(textData.Text) = True Then
                                    If noZero = True Then
                                        If CDbl(textData.Text) > 0 Then
                                            textData.BorderBrush = Brushes.DarkGray
                                            textData.Foreground = Brushes.Black
                                            Return True
                                        Else
                                            textData.BorderBrush = Brushes.Red
                                            textData.Foreground = Brushes.Red
                                            Return False
                                        End If
                                    Else
                                        textData.BorderBrush = Brushes.DarkGray
                                        textData.Foreground = Brushes.Black
                                        Return True
                                    End If


                                Else
                                    textData.BorderBrush = Brushes.Red
                                    textData.Foreground = Brushes.Red
                                    Return False
                                End If
                            End If
                        End If

                    End If

                End If
            Else
                ' A lone point without digits stays as typed. Any other text without digits is
                ' cleared and marked red.
                If Regex.Match(textData.Text, "\.").Success Then
                    textData.BorderBrush = Brushes.DarkGray
                    textData.Foreground = Brushes.Black
                    Return False
                Else
                    textData.Text = ""
                    textData.BorderBrush = Brushes.Red
                    textData.Foreground = Brushes.Red
                    Return False
                End If
            End If

        Else
            textData.BorderBrush = Brushes.Red
            textData.Foreground = Brushes.Red
            Return False
        End If

        Return False

    End Function

    ''' <summary>
    ''' Checks the page margin against a quarter of the page's shorter side. Example: a 24 by 36
    ''' page allows up to 6. It needs marginFromPage to hold text that CDbl can convert, which
    ''' marginFromPage_TextChanged ensures by calling validateDecimalNumber first.
    ''' </summary>
    Public Function validateMinMarginValue()

        If actualPageSizeHeight > actualPageSizeWidth Then
            maxMarginValue = actualPageSizeWidth / 4
        Else
            maxMarginValue = actualPageSizeHeight / 4
        End If

        If CDbl(marginFromPage.Text) <= maxMarginValue Then
            marginFromPage.BorderBrush = Brushes.DarkGray
            marginFromPage.Foreground = Brushes.Black

            ' The accepted margin is scaled into preview units. It is then taken off both sides of
            ' grommetsHolder, using the outline or the image depending on where the grommets sit.
            previewMarginValue = CDbl(marginFromPage.Text) * calculatedRatio
            If grommetsInBorder.IsChecked Then
                grommetsHolder.Height = borderOutline.ActualHeight - (previewMarginValue * 2)
                grommetsHolder.Width = borderOutline.ActualWidth - (previewMarginValue * 2)
                updateGrommets("marginFromPage")

                marginFromPageValid = True
            Else
                grommetsHolder.Height = previewImageHolder.ActualHeight - (previewMarginValue * 2)
                grommetsHolder.Width = previewImageHolder.ActualWidth - (previewMarginValue * 2)
                updateGrommets("marginFromPage")

                marginFromPageValid = True
            End If


            validateMinMarginValue = True
            Return True
        Else
            marginFromPage.BorderBrush = Brushes.Red
            marginFromPage.Foreground = Brushes.Red
            marginFromPageValid = False
        End If

        Return False

    End Function

    ''' <summary>
    ''' Margin edits count only while grommets are enabled. A format error or an out-of-range value
    ''' turns OK off at once. Otherwise turnOKOnOff settles the OK state.
    ''' </summary>
    Private Sub marginFromPage_TextChanged(sender As Object, e As TextChangedEventArgs) Handles marginFromPage.TextChanged
        If EnableGrommets.IsChecked Then
            If Not validateDecimalNumber(marginFromPage, False) Then
                DataSource.enableDisableOKBt(False)
            Else
                If Not validateMinMarginValue() Then
                    DataSource.enableDisableOKBt(False)
                Else
                    turnOKOnOff()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a valid grommet size into the preview size and redraws the grommets. turnOKOnOff runs
    ''' even when the size is refused.
    ''' </summary>
    Private Sub grommetSize_TextChanged(sender As Object, e As TextChangedEventArgs) Handles grommetSize.TextChanged
        If EnableGrommets.IsChecked Then
            If validateDecimalNumber(grommetSize, True) Then
                ' This second check catches 0.0, which validateDecimalNumber accepts even with
                ' noZero set.
                If CDbl(grommetSize.Text) > 0 Then
                    grommetSize.BorderBrush = Brushes.DarkGray
                    grommetSize.Foreground = Brushes.Black
                    ' On pages whose longer side is over 48, the preview size is doubled. Example:
                    ' a size of 0.5 with ratio 10 gives 10 on a 60 by 40 page and 5 on a 30 by 20
                    ' page.
                    If CorelDraw.ActivePage.SizeHeight > CorelDraw.ActivePage.SizeWidth Then
                        If CorelDraw.ActivePage.SizeHeight > 48 Then
                            previewGrommetSize = (CDbl(grommetSize.Text) * calculatedRatio) * 2
                        Else
                            previewGrommetSize = CDbl(grommetSize.Text) * calculatedRatio
                        End If
                    Else
                        If CorelDraw.ActivePage.SizeWidth > 48 Then
                            previewGrommetSize = (CDbl(grommetSize.Text) * calculatedRatio) * 2
                        Else
                            previewGrommetSize = CDbl(grommetSize.Text) * calculatedRatio
                        End If
                    End If

                    updateGrommets("grommetSize")
                Else
                    grommetSize.BorderBrush = Brushes.Red
                    grommetSize.Foreground = Brushes.Red
                End If
            End If

            turnOKOnOff()
        End If
    End Sub

    ''' <summary>
    ''' Resizes the preview while the border is enabled. An invalid size leaves the last preview in
    ''' place but still updates the OK button.
    ''' </summary>
    Private Sub borderSize_TextChanged(sender As Object, e As TextChangedEventArgs) Handles borderSize.TextChanged
        If EnableBorder.IsChecked Then
            If validateDecimalNumber(borderSize) Then

                previewborderSize = CDbl(borderSize.Text) * calculatedRatio
                If grommetsInBorder.IsChecked Then
                    ' The holder is worked out from the image plus the new border, not from
                    ' borderOutline.ActualHeight, which would still hold the size from before this
                    ' change until the next layout pass.
                    grommetsHolder.Height = previewImageHolder.ActualHeight + (previewborderSize * 2) - (previewMarginValue * 2)
                    grommetsHolder.Width = previewImageHolder.ActualWidth + (previewborderSize * 2) - (previewMarginValue * 2)

                    borderOutline.Height = previewImageHolder.ActualHeight + (previewborderSize * 2)
                    borderOutline.Width = previewImageHolder.ActualWidth + (previewborderSize * 2)
                    updateGrommets("borderSizeTextChanged")
                    showPreviewPageSize()
                Else
                    borderOutline.Height = previewImageHolder.ActualHeight + (previewborderSize * 2)
                    borderOutline.Width = previewImageHolder.ActualWidth + (previewborderSize * 2)
                    updateGrommets("borderSizeTextChanged")
                    showPreviewPageSize()
                End If

                ' The image-based border types rebuild their pieces and size the container to the
                ' new outline, just as EnableBorderFunction does.
                If borderTypeComboBox.SelectedIndex = 3 Or borderTypeComboBox.SelectedIndex = 2 Then
                    generatePreviewMirrorStretch()
                    borderContainer.Height = previewImageHolder.ActualHeight + (previewborderSize * 2)
                    borderContainer.Width = previewImageHolder.ActualWidth + (previewborderSize * 2)
                End If
            End If

            turnOKOnOff()
        End If
    End Sub

End Class
End Namespace
