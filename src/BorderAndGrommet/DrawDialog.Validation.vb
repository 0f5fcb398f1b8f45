' The code keeps the dialog's OK button in step with the border and grommet inputs, and switches
' the grommet layout between a fixed spacing and a count per side. Each text-change handler checks
' its own box, redraws the preview through updateGrommets when the value passes, and then calls
' turnOKOnOff, which reruns validateAll. validateAll picks its checks from the two enable
' checkboxes and sets the OK button itself through DataSource.enableDisableOKBt.
' numOfGrommetsBasedOnDistance converts the margin and border size from the ruler units to inches,
' then turns a spacing into a grommet count for one side.
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports System.Windows.Interop
Imports Corel.Interop.VGCore

Namespace BorderAndGrommet
Partial Public Class DrawDialog
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' Four cases, chosen by the checkboxes. With border and grommets, the grommet size, margin,
    ''' per-side spacing and a border above zero must all pass. With border only, just the border
    ''' above zero must pass. With grommets only, the border box is ignored. With neither, the
    ''' result is False. The result is both returned and pushed to the OK button.
    ''' </summary>
    Public Function validateAll()

        'first validate the numbers
        If (EnableBorder.IsChecked) Then

            If (EnableGrommets.IsChecked) Then
                'Validate all parameters when both border and grommets are enabled

                ' The border size is compared with zero only once it has passed as a number.
                If (validateDecimalNumber(grommetSize, True) And
                validateDecimalNumber(marginFromPage, False) And PersideSpacingValid() _
                   And validateDecimalNumber(borderSize, False) AndAlso borderSize.Text > 0) Then

                    ' As with grommets alone, a margin out of range blocks OK.
                    If Not marginFromPageValid Then
                        ' Only the margin box is painted red here, so the user can see that this
                        ' box, not a number format, is what blocks OK.
                        DataSource.enableDisableOKBt(False)
                        marginFromPage.BorderBrush = Brushes.Red
                        marginFromPage.Foreground = Brushes.Red

                        Return False
                    End If

                    DataSource.enableDisableOKBt(True)
                    Return True
                Else
                    DataSource.enableDisableOKBt(False)
                    Return False
                End If

            Else

                ' A border of "0" parses as a number but fails the test against zero, so OK stays
                ' off.
                If (validateDecimalNumber(borderSize, False) AndAlso borderSize.Text > 0) Then
                    DataSource.enableDisableOKBt(True)
                    Return True
                Else
                    DataSource.enableDisableOKBt(False)
                    Return False
                End If

            End If

        Else ' Only grommets are enabled

            If (EnableGrommets.IsChecked) Then

                If (EnableBorder.IsChecked) Then
                    'Validate all parameters when both border and grommets are enabled

                    If (validateDecimalNumber(grommetSize, True) And
                    validateDecimalNumber(marginFromPage, False) And PersideSpacingValid() _
                       And validateDecimalNumber(borderSize, False)) Then

                        If Not marginFromPageValid Then
                            DataSource.enableDisableOKBt(False)
                            marginFromPage.BorderBrush = Brushes.Red
                            marginFromPage.Foreground = Brushes.Red

                            Return False
                        End If

                        DataSource.enableDisableOKBt(True)
                        Return True
                    Else
                        DataSource.enableDisableOKBt(False)
                        Return False
                    End If

                Else

                    ' Grommets-only mode never checks borderSize, so a bad value left in the
                    ' disabled border box does not block OK.
                    If (validateDecimalNumber(grommetSize, True) And
                    validateDecimalNumber(marginFromPage, False) And PersideSpacingValid()) Then

                        If Not marginFromPageValid Then
                            DataSource.enableDisableOKBt(False)
                            marginFromPage.BorderBrush = Brushes.Red
                            marginFromPage.Foreground = Brushes.Red

                            Return False
                        End If

                        DataSource.enableDisableOKBt(True)
                        Return True
                    Else
                        DataSource.enableDisableOKBt(False)
                        Return False
                    End If

                End If

            Else

                ' With nothing enabled there is nothing to draw, so OK is always off in this case.
                DataSource.enableDisableOKBt(False)
                Return False
            End If

        End If

    End Function

    ''' <summary>
    ''' validateAll has already set the button, and this applies the same result again. The return
    ''' value is always True, so callers cannot use it to learn whether the inputs are valid.
    ''' </summary>
    Public Function turnOKOnOff()
        If validateAll() Then
            DataSource.enableDisableOKBt(True)
        Else
            DataSource.enableDisableOKBt(False)
        End If
        Return True
    End Function

    Private Sub GridDialog_KeyDown(ByVal sender As System.Object,
                                   ByVal e As System.Windows.Input.KeyEventArgs) Handles GridDialog.KeyDown
        If e.Key = Key.Enter Then
            Dim x = DataSource.OKButtonEnabled
        End If
    End Sub

    ''' <summary>
    ''' Spacing mode hides and disables the per-side count boxes and their labels. It then shows the
    ''' vertical and horizontal spacing boxes with their labels and unit captions.
    ''' </summary>
    Public Function grommetsSpacingRadioFunction()

        'Disable the following parameters
        numOfGrommetsVertical.IsEnabled = False 'grommets on the side
        numOfGrommetsHorizontal.IsEnabled = False
        numOfGrommetsVertical.Visibility = Visibility.Hidden
        numOfGrommetsHorizontal.Visibility = Visibility.Hidden
        numOfGrommetsVerticalLabel.Visibility = Visibility.Hidden
        numOfGrommetsHorizontalLabel.Visibility = Visibility.Hidden

        'Enable the following parameters
        grommetSpacingVertical.IsEnabled = True
        grommetSpacingVertical.Visibility = Visibility.Visible

        grommetSpacingVerticalLabel.Visibility = Visibility.Visible
        grommetSpacingVerticalUnits.Visibility = Visibility.Visible

        grommetSpacingHorizontal.IsEnabled = True
        grommetSpacingHorizontal.Visibility = Visibility.Visible

        grommetSpacingHorizontalLabel.Visibility = Visibility.Visible
        grommetSpacingHorizontalUnits.Visibility = Visibility.Visible

        ' Unlike per-side mode, the preview is redrawn here without first validating the boxes.
        ' The OK state is refreshed either way.
        updateGrommets("grommetsSpacingRadioFunction")

        turnOKOnOff()

        Return True
    End Function

    ''' <summary>
    ''' This mirrors grommetsSpacingRadioFunction. The spacing boxes are hidden and the count boxes
    ''' are shown, but here the preview is redrawn only when both counts are usable.
    ''' </summary>
    Public Function grommetsPerSideRadioFunction()
        'Disable the following parameters
        grommetSpacingVertical.IsEnabled = False 'grommets on the side
        grommetSpacingVertical.Visibility = Visibility.Hidden

        grommetSpacingVerticalLabel.Visibility = Visibility.Hidden
        grommetSpacingVerticalUnits.Visibility = Visibility.Hidden

        grommetSpacingHorizontal.IsEnabled = False
        grommetSpacingHorizontal.Visibility = Visibility.Hidden

        grommetSpacingHorizontalLabel.Visibility = Visibility.Hidden
        grommetSpacingHorizontalUnits.Visibility = Visibility.Hidden

        'Enable the following parameters
        numOfGrommetsVertical.IsEnabled = True
        numOfGrommetsHorizontal.IsEnabled = True
        numOfGrommetsVertical.Visibility = Visibility.Visible
        numOfGrommetsHorizontal.Visibility = Visibility.Visible
        numOfGrommetsVerticalLabel.Visibility = Visibility.Visible
        numOfGrommetsHorizontalLabel.Visibility = Visibility.Visible

        ' Both counts must parse, and each must be above zero. For example, a horizontal count of
        ' "0" skips the redraw, but the OK state is still refreshed.
        If validateDecimalNumber(numOfGrommetsVertical, False) And
            validateDecimalNumber(numOfGrommetsHorizontal, False) Then
            If numOfGrommetsVertical.Text > 0 And numOfGrommetsHorizontal.Text > 0 Then
                updateGrommets("grommetsPerSideRadioFunction")
            End If

        End If

        turnOKOnOff()
        Return True

    End Function

    Private Sub grommetsPerSideRadio_Click(sender As Object, e As RoutedEventArgs)
        grommetsPerSideRadioFunction()
    End Sub

    Private Sub grommetsSpacingRadio_Click(sender As Object, e As RoutedEventArgs)
        grommetsSpacingRadioFunction()
    End Sub

    ''' <summary>
    ''' Margin and border are converted to inches before they are combined with pageSideSize, so
    ''' pageSideSize and distanceNative must also be in inches. The result is 0 whenever fewer than
    ''' two whole spacings fit on the side.
    ''' </summary>
    Public Function numOfGrommetsBasedOnDistance(ByVal distanceNative As Double, pageSideSize As Double)

        Dim result As Integer = 0
        Dim tempResult As Integer = 0
        Dim borderMargin As Double = 0.0
        Dim grommetIntoPageMargin As Double = 0.0
        Dim distance As Double = 0.0

        ' If the margin box does not hold a valid number, no margin is subtracted.
        If validateDecimalNumber(marginFromPage, False) Then

            grommetIntoPageMargin = CorelDraw.ConvertUnits(marginFromPage.Text, CorelDraw.ActiveDocument.Rulers.HUnits, cdrUnit.cdrInch) * 2 'keep in mind start and end of margin
        End If

        ' The border is added to the usable length only when grommets sit inside the border, and
        ' only when its size is a valid number.
        If grommetsInBorder.IsChecked Then
            'prepare the values in inches for use in the calculation
            If validateDecimalNumber(borderSize, False) Then

                borderMargin = CorelDraw.ConvertUnits(borderSize.Text, CorelDraw.ActiveDocument.Rulers.HUnits, cdrUnit.cdrInch) * 2 'as border mymetry is described um from innner most side of border

            End If
        End If

        ' For example, a 10 inch side with a 0.5 inch margin and no border gives 10 + 0 - 1 = 9
        ' inches.
        distance = pageSideSize + borderMargin - grommetIntoPageMargin

        If distance < distanceNative Then

            Return result

        Else

            ' Only whole intervals count, so the spacing is never below the one asked for. For
            ' example, 37 / 4 = 9.25 becomes 9, and 1.6 becomes 1.
            tempResult = Math.Floor(distance / distanceNative)

            ' With the 9 inch length and a spacing of 5, 9 / 5 = 1.8 floors to 1, so 0 is
            ' returned.
            If tempResult < 2 Then
                Return result

            Else

                'this step should return grommet per side
                result = tempResult + 1

            End If

        End If

        Return result

    End Function

    Private Sub numOfGrommetsVertical_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' Edits are ignored while grommets are disabled. When they are enabled,
        ' validateNumOfGrommets gates only the redraw, and the OK state is recomputed either way.
        If EnableGrommets.IsChecked Then
            If validateNumOfGrommets(numOfGrommetsVertical) Then
                updateGrommets("numOfGrommetsVertical")
            End If

            turnOKOnOff()

        End If
    End Sub

    Private Sub numOfGrommetsHorizontal_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' The handling is the same as for the vertical count, applied to the horizontal box.
        If EnableGrommets.IsChecked Then

            If validateNumOfGrommets(numOfGrommetsHorizontal) Then
                updateGrommets("numOfGrommetsHorizontal")
            End If

            turnOKOnOff()
        End If
    End Sub

    ''' <summary>
    ''' Spacing edits redraw the preview, and the OK button state is recomputed. A spacing that is
    ''' not a number above zero clears its valid flag.
    ''' </summary>
    Private Sub grommetSpacingVertical_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' While grommets are disabled, neither the preview nor the valid flag is touched.
        If EnableGrommets.IsChecked Then

            If validateDecimalNumber(grommetSpacingVertical, True) Then
                updateGrommets("grommetSpacingVertical")
            Else
                ' A passing value does not set this flag back to True in this method.
                spacingVerticalValid = False
            End If

            turnOKOnOff()
        End If

    End Sub

    Private Sub grommetSpacingHorizontal_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' The handling matches the vertical spacing handler, but uses spacingHorizontalValid.
        If EnableGrommets.IsChecked Then
            If validateDecimalNumber(grommetSpacingHorizontal, True) Then
                updateGrommets("grommetSpacingHorizontal")
            Else
                spacingHorizontalValid = False
            End If

            turnOKOnOff()
        End If
    End Sub

End Class
End Namespace
