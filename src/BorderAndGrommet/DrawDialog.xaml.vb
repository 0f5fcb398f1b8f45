' Partial code-behind of a WPF user control hosted in CorelDRAW that sets up a border-and-grommet
' dialog for the active page. The constructor ties the control to the shared add-on data source
' and wires a BackgroundWorker. It loads localized strings from an XML file into six lists, then
' fills the controls' captions and tooltips from those lists by index, so initUILang must run
' before any caption is read. It then looks for a layer named by the fourth title string to decide
' between loading saved settings and reading the page size. Finally it records the selection
' bounds, computes the preview ratio, starts the worker and shows the page size.
Imports System.Windows
Imports System.Windows.Input
Imports System.ComponentModel
Imports System.Xml

Namespace BorderAndGrommet
Partial Public Class DrawDialog
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Host application object, cast from the constructor argument; WithEvents lets Handles clauses
    ''' attach to its events.
    ''' </summary>
    Private WithEvents CorelDraw As Corel.Interop.VGCore.Application

    ''' <summary>
    ''' These three unit fields start as cdrTenthMicron and are not reassigned in the code shown
    ''' here.
    ''' </summary>
    Public OriginalDocumentUnits As Corel.Interop.VGCore.cdrUnit = Corel.Interop.VGCore.cdrUnit.cdrTenthMicron
    Public OriginalDocumentRulerH As Corel.Interop.VGCore.cdrUnit = Corel.Interop.VGCore.cdrUnit.cdrTenthMicron
    Public OriginalDocumentRulerV As Corel.Interop.VGCore.cdrUnit = Corel.Interop.VGCore.cdrUnit.cdrTenthMicron
    ''' <summary>
    ''' Toggle state of the five grommet placement buttons; when no saved settings are loaded, the
    ''' constructor turns on the corners button.
    ''' </summary>
    Public grommetsInCornersPressed As Boolean = False
    Public grommetsInTopPressed As Boolean = False
    Public grommetsInBottomPressed As Boolean = False
    Public grommetsInLeftPressed As Boolean = False
    Public grommetsInRightPressed As Boolean = False
    ''' <summary>
    ''' Replaced in the constructor by a #FFDDDDDD brush.
    ''' </summary>
    Public originalBackgroundButtonColor As New System.Windows.Media.SolidColorBrush
    ''' <summary>
    ''' Page size converted from inches into the document's ruler units; shown to the user by
    ''' showPreviewPageSize.
    ''' </summary>
    Public actualPageSizeHeight As Double = 0
    Public actualPageSizeWidth As Double = 0
    ''' <summary>
    ''' Page size exactly as ActivePage reports it, without conversion; used as the input to
    ''' calculateRatio.
    ''' </summary>
    Public pageSizeHeightNative As Double = 0
    Public pageSizeWidthNative As Double = 0
    Public startPreviewWidth As Double = 0
    Public startPreviewHeight As Double = 0
    Public currentPageIndex As Integer
    Public currentPageName As String
    Public borderColorHex As String = "#000000"
    ''' <summary>
    ''' Starts at 30 and is passed through calculateRatio in the constructor.
    ''' </summary>
    Public calculatedRatio As Double = 30
    Public currentMeasurementUnit As String = ""
    Public previewborderSize As Double = 2
    Public previewGrommetSize As Double = 0.25
    Public previewMarginValue As Double = 2
    ''' <summary>
    ''' Target preview length for portrait and landscape pages; the constructor picks one depending
    ''' on which page side is longer.
    ''' </summary>
    Public preViewPageSizePortrait As Double = 291
    Public preViewPageSizeLandscape As Double = 400
    Public defaultBorderType As Integer = 0
    Public defaultBorderSize As Double = 0
    Public defaultGrommetSize As Double = 0.25
    Public defaultMarginSize As Double = 0
    Public defaultGrommetSpacingVertical As Double = 0
    Public defaultGrommetSpacingHorizontal As Double = 0
    Public defaultNumOfGrommetsVertical As Integer = 0
    Public defaultNumOfGrommetsHorizontal As Integer = 0
    Public previewDisplayPageHeight As Double
    Public previewDisplayPageWidth As Double
    Private pathToLanguageFile As String = ""
    Public spacingVerticalValid As Boolean = True
    Public spacingHorizontalValid As Boolean = True
    Public numGrommetsVertical As Integer
    Public numGrommetsHorizontal As Integer
    Public marginFromPageValid As Boolean = True
    Public maxMarginValue As Double = 0.01
    ''' <summary>
    ''' Bounds of the selection captured in the constructor: left is PositionX, top is PositionY,
    ''' right adds the width and bottom subtracts the height because Y grows upward. For X=1, Y=10,
    ''' width 4, height 3: right 5, bottom 7.
    ''' </summary>
    Private currentActiveSelection As Corel.Interop.VGCore.ShapeRange
    Public currentActiveSelectionLeft As Double = 0
    Public currentActiveSelectionTop As Double = 0
    Public currentActiveSelectionRight As Double = 0
    Public currentActiveSelectionBottom As Double = 0
    Public SelectionIsValid As Boolean = False
    Public processSelectionPreview As Boolean = False
    Public processSelectionPreviewDone As Boolean = False
    Public selectionIsReady As Boolean = False


    ''' <summary>
    ''' Both preview flags are set in the constructor just before the background worker is started.
    ''' </summary>
    Public runSelectionPreview As Boolean = False
    Public runPagePreview As Boolean = False

    ''' <summary>
    ''' Fills the six string lists from StringData.xml under the application's language path. Each
    ''' category element whose key attribute matches one of six names has the value attributes of
    ''' its string elements appended to the list of that name, in file order, so every index used
    ''' elsewhere depends on that order. Lists are never cleared, so a second call appends
    ''' duplicates. If the file is missing, XmlReader.Create throws and the constructor fails.
    ''' Returns 0.
    ''' </summary>
    Public Function initUILang()

        pathToLanguageFile = CorelDraw.Application.LanguagePath + "\Components\BorderandGrommet\StringData.xml"

        '  Read in the language xml and build our strings from there

        Dim ssr As XmlReader

        'Think this needs to be within usings, 
        'so it's cleaned up properly afterwards
        Using xmlTree As System.Xml.XmlReader = System.Xml.XmlReader.Create(pathToLanguageFile)

            ' When no further category exists, ReadToFollowing leaves the reader at end of file,
            ' no key matches, and the next Read returns False to end the loop.
            While xmlTree.Read
                xmlTree.ReadToFollowing("category")
                If xmlTree.Item("key") = "Border_and_Grommet_title" Then

                    ' ReadSubtree confines reading to the current category element; closing it
                    ' moves the outer reader to that element's end, so the next search starts
                    ' after this category.
                    ssr = xmlTree.ReadSubtree
                    While ssr.Read
                        ssr.ReadToDescendant("string")

                        ' Nodes without a value attribute, such as end tags reached by Read, are
                        ' skipped so only string values are appended.
                        If ssr.Item("value") IsNot Nothing Then
                            Border_and_Grommet_title.Add(ssr.Item("value"))
                        End If

                    End While
                    ssr.Close()

                ElseIf xmlTree.Item("key") = "Border_and_Grommet_label" Then

                    ssr = xmlTree.ReadSubtree
                    While ssr.Read
                        ssr.ReadToDescendant("string")

                        If ssr.Item("value") IsNot Nothing Then
                            Border_and_Grommet_label.Add(ssr.Item("value"))
                        End If

                    End While
                    ssr.Close()
                ElseIf xmlTree.Item("key") = "Border_and_Grommet_Tooltip" Then

                    ssr = xmlTree.ReadSubtree
                    While ssr.Read
                        ssr.ReadToDescendant("string")

                        If ssr.Item("value") IsNot Nothing Then
                            Border_and_Grommet_Tooltip.Add(ssr.Item("value"))
                        End If

                    End While
                    ssr.Close()
                ElseIf xmlTree.Item("key") = "Border_and_Grommet_button" Then

                    ssr = xmlTree.ReadSubtree
                    While ssr.Read
                        ssr.ReadToDescendant("string")

                        If ssr.Item("value") IsNot Nothing Then
                            Border_and_Grommet_button.Add(ssr.Item("value"))
                        End If

                    End While
                    ssr.Close()

                ElseIf xmlTree.Item("key") = "Border_and_Grommet_Internals" Then

                    ssr = xmlTree.ReadSubtree
                    While ssr.Read
                        ssr.ReadToDescendant("string")

                        If ssr.Item("value") IsNot Nothing Then
                            Border_and_Grommet_Internals.Add(ssr.Item("value"))
                        End If

                    End While
                    ssr.Close()

                ElseIf xmlTree.Item("key") = "Border_and_Grommet_units" Then

                    ssr = xmlTree.ReadSubtree
                    While ssr.Read
                        ssr.ReadToDescendant("string")

                        If ssr.Item("value") IsNot Nothing Then
                            Border_and_Grommet_units.Add(ssr.Item("value"))
                        End If

                    End While
                    ssr.Close()

                End If

            End While

        End Using

        Return 0
    End Function

    Private Shared myNewColor As Corel.Interop.VGCore.Color = Nothing
    ''' <summary>
    ''' Shared instance the constructor copies into DataSource; it must be set before a DrawDialog
    ''' is built, or setting CustomControl fails on Nothing.
    ''' </summary>
    Public Shared s_DSInstance As CGS.AddonDataSource = Nothing

    ''' <summary>
    ''' Filled only by initUILang; an index beyond the number of strings read from the file throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Border_and_Grommet_title As List(Of String) = New List(Of String)
    Public Border_and_Grommet_label As List(Of String) = New List(Of String)
    Public Border_and_Grommet_Tooltip As List(Of String) = New List(Of String)
    Public Border_and_Grommet_button As List(Of String) = New List(Of String)
    Public Border_and_Grommet_Internals As List(Of String) = New List(Of String)
    Public Border_and_Grommet_units As List(Of String) = New List(Of String)

    Private bw As New BackgroundWorker()

    ''' <summary>
    ''' Backing dependency property for DataSource, registered with a default of Nothing.
    ''' </summary>
    Private Shared ReadOnly DataSourceProperty As DependencyProperty = DependencyProperty.Register("DataSource", GetType(CGS.AddonDataSource), GetType(DrawDialog), New PropertyMetadata(Nothing))
    Public Property DataSource() As CGS.AddonDataSource
        Get
            Return (DirectCast(GetValue(DataSourceProperty), CGS.AddonDataSource))
        End Get
        Set(value As CGS.AddonDataSource)
            SetValue(DataSourceProperty, value)
        End Set
    End Property

    '  The main call
    Public Sub New(ByVal draw As Object)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        GridDialog.Cursor = Cursors.Wait
        ' Links the data source and this control in both directions.
        DataSource = s_DSInstance
        DataSource.CustomControl = Me

        bw.WorkerReportsProgress = True
        bw.WorkerSupportsCancellation = True
        ' DoWork runs on a pool thread; ProgressChanged and RunWorkerCompleted run on the thread
        ' that started the worker, here the UI thread.
        AddHandler bw.DoWork, New System.ComponentModel.DoWorkEventHandler(AddressOf bw_DoWork)
        AddHandler bw.ProgressChanged, New System.ComponentModel.ProgressChangedEventHandler(AddressOf bw_ProgressChanged)
        AddHandler bw.RunWorkerCompleted, New System.ComponentModel.RunWorkerCompletedEventHandler(AddressOf bw_RunWorkerCompleted)
        CorelDraw = DirectCast(draw, Corel.Interop.VGCore.Application)

        originalBackgroundButtonColor = New System.Windows.Media.SolidColorBrush(DirectCast(System.Windows.Media.ColorConverter.ConvertFromString("#FFDDDDDD"), System.Windows.Media.Color))
        ' Turns CorelDRAW's Optimization setting off while the dialog is built.
        CorelDraw.Optimization = False

        ' Strings must be loaded before any caption or tooltip below is assigned, since all are
        ' read by list index.
        initUILang()

        setDocUnits()

        ' The four border types come from button strings 4 through 7, so combo index 0 to 3
        ' follows their order in the XML.
        borderTypeComboBox.Items.Add(Border_and_Grommet_button(4))
        borderTypeComboBox.Items.Add(Border_and_Grommet_button(5))
        borderTypeComboBox.Items.Add(Border_and_Grommet_button(6))
        borderTypeComboBox.Items.Add(Border_and_Grommet_button(7))

        borderTypeComboBox.SelectedIndex = 0
        borderLabel.Content = Border_and_Grommet_title(0)
        grommetLabel.Content = Border_and_Grommet_title(1)
        placementLabel.Content = Border_and_Grommet_title(2)

        sourceAreaLabel.Content = Border_and_Grommet_title(4)

        sourceAreaSelectionRadio.Content = Border_and_Grommet_label(13)
        sourceAreaPageRadio.Content = Border_and_Grommet_label(12)

        EnableBorder.Content = Border_and_Grommet_label(0)
        typeLabel.Content = Border_and_Grommet_label(1)
        sizeLabel.Content = Border_and_Grommet_label(2)
        EnableGrommets.Content = Border_and_Grommet_label(3)
        grommetsInBorder.Content = Border_and_Grommet_label(4)
        grommetsSizeLabel.Content = Border_and_Grommet_label(2)
        grommetsMarginLabel.Content = Border_and_Grommet_label(5)
        grommetsPerSideRadio.Content = Border_and_Grommet_label(9)
        grommetsSpacingRadio.Content = Border_and_Grommet_label(8)
        grommetSpacingVerticalLabel.Content = Border_and_Grommet_label(11)
        grommetSpacingHorizontalLabel.Content = Border_and_Grommet_label(10)
        numOfGrommetsVerticalLabel.Content = Border_and_Grommet_label(11)
        numOfGrommetsHorizontalLabel.Content = Border_and_Grommet_label(10)
        '  Set the ToolTips
        EnableBorder.ToolTip = Border_and_Grommet_Tooltip(0)

        typeLabel.ToolTip = Border_and_Grommet_Tooltip(1)

        sizeLabel.ToolTip = Border_and_Grommet_Tooltip(2)

        borderSize.ToolTip = Border_and_Grommet_Tooltip(2)

        EnableGrommets.ToolTip = Border_and_Grommet_Tooltip(3)

        grommetsInBorder.ToolTip = Border_and_Grommet_Tooltip(4)

        grommetsSizeLabel.ToolTip = Border_and_Grommet_Tooltip(5)
        grommetSize.ToolTip = Border_and_Grommet_Tooltip(5)

        grommetsMarginLabel.ToolTip = Border_and_Grommet_Tooltip(6)
        marginFromPage.ToolTip = Border_and_Grommet_Tooltip(6)

        grommetsPerSideRadio.ToolTip = Border_and_Grommet_Tooltip(7)

        grommetsSpacingRadio.ToolTip = Border_and_Grommet_Tooltip(18)

        sourceAreaSelectionRadio.ToolTip = Border_and_Grommet_Tooltip(19)
        sourceAreaPageRadio.ToolTip = Border_and_Grommet_Tooltip(20)
        ' SelectedIndex was just set to 0, so at construction only the first branch runs and the
        ' tooltip is Tooltip(9).
        If (borderTypeComboBox.SelectedIndex = 0) Then
            borderTypeComboBox.ToolTip = Border_and_Grommet_Tooltip(9)
        ElseIf (borderTypeComboBox.SelectedIndex = 1) Then
            borderTypeComboBox.ToolTip = Border_and_Grommet_Tooltip(10)
        ElseIf (borderTypeComboBox.SelectedIndex = 2) Then
            borderTypeComboBox.ToolTip = Border_and_Grommet_Tooltip(11)
        ElseIf (borderTypeComboBox.SelectedIndex = 3) Then
            borderTypeComboBox.ToolTip = Border_and_Grommet_Tooltip(12)
        End If
        ' Each placement button's tooltip joins a name from Internals with its description,
        ' separated by a newline.
        grommetsInCorners.ToolTip = Border_and_Grommet_Internals(0) + System.Environment.NewLine + Border_and_Grommet_Tooltip(13)

        grommetsInTop.ToolTip = Border_and_Grommet_Internals(1) + System.Environment.NewLine + Border_and_Grommet_Tooltip(14)

        grommetsInBottom.ToolTip = Border_and_Grommet_Internals(2) + System.Environment.NewLine + Border_and_Grommet_Tooltip(15)

        grommetsInLeft.ToolTip = Border_and_Grommet_Internals(3) + System.Environment.NewLine + Border_and_Grommet_Tooltip(16)

        grommetsInRight.ToolTip = Border_and_Grommet_Internals(4) + System.Environment.NewLine + Border_and_Grommet_Tooltip(17)
        '  Get the page size and base preview size from the page 
        Dim hasLayer As Boolean = False

        ' Scans layers from the highest index downward and stops at the first layer whose name
        ' equals Border_and_Grommet_title(3).
        Dim idx As Integer = CorelDraw.ActivePage.Layers.Count

        While idx >= 0

            If (CorelDraw.ActivePage.Layers(idx).Name = Border_and_Grommet_title(3)) Then

                ' A stored pageProcessed property on the matching layer sends control to
                ' loadSavedFileInfo; otherwise the page is set up fresh with corner grommets on.
                If CorelDraw.ActivePage.Layers(Border_and_Grommet_title(3)).Properties("pageProcessed", 1) Then
                    loadSavedFileInfo()
                Else
                    pageSizeHeightNative = CorelDraw.ActivePage.SizeHeight
                    pageSizeWidthNative = CorelDraw.ActivePage.SizeWidth
                    ' The page width is treated as inches and converted into the horizontal ruler
                    ' units; for example, 8.5 with the ruler in millimetres gives 215.9.
                    actualPageSizeWidth = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeWidth, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits)
                    startPreviewWidth = 0
                    actualPageSizeHeight = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeHeight, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits)
                    startPreviewHeight = 0
                    grommetsInCornersPressed = True
                    grommetsInCorners.Background = System.Windows.Media.Brushes.White()
                    updateGrommets("grommetsInCorners")
                End If

                ' hasLayer skips the fallback below whether saved settings were loaded or not.
                hasLayer = True
                Exit While

            End If
            idx = idx - 1

        End While

        ' Same fresh-page setup as above, for pages without the named layer.
        If Not hasLayer Then
            pageSizeHeightNative = CorelDraw.ActivePage.SizeHeight
            pageSizeWidthNative = CorelDraw.ActivePage.SizeWidth
            actualPageSizeWidth = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeWidth, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.HUnits)
            startPreviewWidth = 0
            actualPageSizeHeight = CorelDraw.ConvertUnits(CorelDraw.ActivePage.SizeHeight, Corel.Interop.VGCore.cdrUnit.cdrInch, CorelDraw.ActiveDocument.Rulers.VUnits)
            startPreviewHeight = 0
            grommetsInCornersPressed = True
            grommetsInCorners.Background = System.Windows.Media.Brushes.White()
            updateGrommets("grommetsInCorners")
        End If


        ' A zero-width selection counts as no selection, leaving the bounds at 0.
        If (CorelDraw.ActiveSelectionRange.SizeWidth > 0) Then
            currentActiveSelection = CorelDraw.ActiveSelectionRange()
            currentActiveSelectionLeft = currentActiveSelection.PositionX
            currentActiveSelectionTop = currentActiveSelection.PositionY
            currentActiveSelectionRight = currentActiveSelection.PositionX + currentActiveSelection.SizeWidth
            currentActiveSelectionBottom = currentActiveSelection.PositionY - currentActiveSelection.SizeHeight
        End If


        ' calculate the ratio for the preview 
        If actualPageSizeHeight >= actualPageSizeWidth Then
            calculateRatio(preViewPageSizePortrait, pageSizeHeightNative)
        Else
            calculateRatio(preViewPageSizeLandscape, pageSizeWidthNative)
        End If

        'Ensure the current page preview is generated after changing pages in CorelDRAW
        If CorelDraw.ActiveSelectionRange.SizeWidth > 0 Then
            runSelectionPreview = True
        End If

        runPagePreview = True

        ' RunWorkerAsync throws InvalidOperationException on a busy worker, so it is started only
        ' when idle, and the progress indicator is shown with it.
        If Not bw.IsBusy = True Then
            bw.RunWorkerAsync()
            loadProgressIndicators.Visibility = System.Windows.Visibility.Visible
        End If

        showPreviewPageSize()

    End Sub


    'Display the current page size
    Public Function showPreviewPageSize()

        ' Rounds to three decimals, with ties away from zero, before display; the label reads
        ' height first, then width, each followed by currentMeasurementUnit. Returns True.
        previewDisplayPageHeight = Math.Round(actualPageSizeHeight, 3, MidpointRounding.AwayFromZero)
        previewDisplayPageWidth = Math.Round(actualPageSizeWidth, 3, MidpointRounding.AwayFromZero)
        previewDisplay.Content = Border_and_Grommet_label(7) & " " & previewDisplayPageHeight & " " & currentMeasurementUnit & ", " & Border_and_Grommet_label(6) & " " & previewDisplayPageWidth & " " & currentMeasurementUnit

        Return True
    End Function

End Class

End Namespace
