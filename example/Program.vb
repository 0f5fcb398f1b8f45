' The start: does the host's part for the add-on with the host stand-in. It makes a document, loads
' the add-on, shows its dialog with the host's OK, Cancel, Reset and Help buttons, and prints the
' active document when the dialog has closed. Usage: Example [width height] (inches, 24 x 36).
Module Program
    ''' <summary>
    ''' Compared with the id passed to the framework's DialogShown and DialogHidden events, so
    ''' events for any other dialog are ignored.
    ''' </summary>
    Private Const DialogId As String = "2a2fe5ee-dbb9-4c3d-9eb5-d42c19e4b9af"

    ''' <summary>
    ''' WPF windows need a single-threaded apartment, so ShowDialog would fail without this
    ''' attribute.
    ''' </summary>
    <STAThread>
    Sub Main(ByVal args As String())
        Dim app As New Corel.Interop.VGCore.Application With {
            .LanguagePath = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Lang")}
        app.CreateDocument()
        ' A size is used only when both arguments are given, so a single argument still gives 24
        ' by 36. CDbl throws on text that is not a number.
        app.ActivePage.SetSize(If(args.Length > 1, CDbl(args(0)), 24), If(args.Length > 1, CDbl(args(1)), 36))
        app.ActiveLayer.CreateRectangle(0.5, 4, 6, 0.5).Name = "Logo"
        ' On the default 24 by 36 page this passes 2, 35.5, 22 and 31, which keeps the rectangle 2
        ' in from each side and 0.5 to 5 in below the top edge.
        app.ActiveLayer.CreateRectangle(2, app.ActivePage.SizeHeight - 0.5, app.ActivePage.SizeWidth - 2, app.ActivePage.SizeHeight - 5).Name = "Title"

        Dim addon As New CGS.Addon(app)
        Dim proxy As New Corel.Interop.VGCore.DataSourceProxy(app)
        Dim created As Object = Nothing
        ' The factory hands the new data source back through created. The dialog later listens on
        ' this same proxy for ListenersUpdated.
        app.DataSourceFactories("PrepAndStretchDatasource").CreateDataSource("PrepAndStretchDatasource", proxy, created)
        Dim dataSource = DirectCast(created, CGS.AddonDataSource)

        ' Stays Nothing until DialogShown runs for this id, so DialogHidden is expected to come
        ' after it.
        Dim dialog As Window = Nothing
        AddHandler app.FrameWork.DialogHidden, Sub(id) If id = DialogId Then dialog.Close()
        AddHandler app.FrameWork.DialogShown,
            Sub(id)
                If id <> DialogId Then Return
                dialog = DialogWindow(app, dataSource, proxy)
                ' ShowDialog blocks this handler until the window is closed, either by Cancel or
                ' by DialogHidden.
                dialog.ShowDialog()
            End Sub
        dataSource.OnShowDialog()

        ' Shows the document as it stands once OnShowDialog has returned.
        PrintDocument(app.ActiveDocument)
    End Sub

    ''' <summary>
    ''' The add-on's dialog over the host's buttons; OK follows OKButtonEnabled.
    ''' </summary>
    Private Function DialogWindow(ByVal app As Corel.Interop.VGCore.Application, ByVal dataSource As CGS.AddonDataSource, ByVal proxy As Corel.Interop.VGCore.DataSourceProxy) As Window
        Dim window As New Window With {.Title = "Border and Grommets", .SizeToContent = SizeToContent.WidthAndHeight}
        ' OK starts disabled and changes only when the proxy reports OKButtonEnabled.
        Dim ok As New Button With {.Content = "OK", .IsEnabled = False}
        Dim cancel As New Button With {.Content = "Cancel"}
        Dim reset As New Button With {.Content = "Reset"}
        Dim help As New Button With {.Content = "Help"}
        AddHandler ok.Click, Sub() dataSource.OnOKPress()
        ' Cancel closes the window itself, whereas the OK handler only notifies the data source.
        AddHandler cancel.Click, Sub()
                                     dataSource.OnCancelDialog()
                                     window.Close()
                                 End Sub
        AddHandler reset.Click, Sub() dataSource.OnReset()
        AddHandler help.Click, Sub() dataSource.OnHelp()
        ' The event carries just a name; the new state is read back from the data source.
        AddHandler proxy.ListenersUpdated, Sub(name) If name = "OKButtonEnabled" Then ok.IsEnabled = dataSource.OKButtonEnabled

        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
        ' Every button gets width 80 and margin 4, and they are added left to right as OK, Cancel,
        ' Reset, Help.
        For Each button In {ok, cancel, reset, help}
            button.Width = 80
            button.Margin = New Thickness(4)
            buttons.Children.Add(button)
        Next
        Dim panel As New DockPanel
        ' The button row is docked at the bottom and added first, so the DrawDialog added last
        ' fills the remaining space.
        DockPanel.SetDock(buttons, Dock.Bottom)
        panel.Children.Add(buttons)
        panel.Children.Add(New BorderAndGrommet.DrawDialog(app))
        window.Content = panel
        Return window
    End Function

    ''' <summary>
    ''' Page sizes, layers, and each shape's name and bounds (left, bottom, right, top).
    ''' </summary>
    Private Sub PrintDocument(ByVal doc As Corel.Interop.VGCore.Document)
        ' Pages and Shapes are read with indexes starting at 1.
        For p = 1 To doc.Pages.Count
            Dim page = doc.Pages(p)
            Console.WriteLine("Page {0}: {1} x {2} in", p, page.SizeWidth, page.SizeHeight)
            For l = 0 To page.Layers.Count
                Console.WriteLine("  Layer {0}: {1}", l, page.Layers(l).Name)
                For s = 1 To page.Layers(l).Shapes.Count
                    With page.Layers(l).Shapes(s)
                        ' 0.### prints up to three decimals and drops trailing zeros, so 35.5
                        ' prints as 35.5 and 2 prints as 2.
                        Console.WriteLine("    {0}: {1:0.###}, {2:0.###}, {3:0.###}, {4:0.###}", .Name, .LeftX, .BottomY, .RightX, .TopY)
                    End With
                Next
            Next
        Next
    End Sub
End Module
