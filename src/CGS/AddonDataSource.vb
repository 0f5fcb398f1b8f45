' Registers a data source with the CorelDRAW UI host and serves the state and button handlers its
' bound dialog uses. The host calls the factory, which wraps each supplied proxy in a new
' AddonDataSource. That object keeps dialog values in fields and reports each change both to the
' host, through the proxy's UpdateListeners, and to .NET subscribers, through PropertyChanged. It
' also publishes itself through the shared field BorderAndGrommet.DrawDialog.s_DSInstance. The OK
' and Reset handlers call into CustomControl, so that property must be assigned before those
' buttons fire.
Imports System
Imports System.ComponentModel
Imports System.IO

Namespace CGS
Public Class Addon
    Public Sub New(ByVal app As Corel.Interop.VGCore.ICUIApplication)
        ' The factory is registered under this name, so the host can create a data source later
        ' whenever a UI element refers to it.
        app.RegisterDataSource("PrepAndStretchDatasource", New PrepAndStretchDatasourceFactory())
    End Sub 'New
End Class 'Addon

Public Class PrepAndStretchDatasourceFactory
    Implements Corel.Interop.VGCore.ICUIDataSourceFactory
    Public Sub CreateDataSource(ByVal dataSourceName As String, ByVal proxy As Corel.Interop.VGCore.DataSourceProxy, ByRef ppVal As Object) Implements Corel.Interop.VGCore.ICUIDataSourceFactory.CreateDataSource
        ' The data source is passed back through the ByRef parameter. Each call builds a fresh
        ' instance bound to that call's proxy.
        ppVal = New AddonDataSource(proxy)
    End Sub 'CreateDataSource

End Class 'PrepAndStretchDatasourceFactory

<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), System.Runtime.InteropServices.ComVisible(True)> _
Public Class AddonDataSource
    Implements System.ComponentModel.INotifyPropertyChanged

    Private m_AppProxy As Corel.Interop.VGCore.DataSourceProxy

    Private m_App As Corel.Interop.VGCore.Application
    Public Sub New(ByVal proxy As Corel.Interop.VGCore.DataSourceProxy)
        m_AppProxy = proxy
        ' DirectCast throws InvalidCastException if the proxy's Application is not a VGCore
        ' Application.
        m_App = DirectCast(proxy.Application, Corel.Interop.VGCore.Application)

        ' This is a single shared slot, so each newly constructed data source replaces the
        ' previous one and the most recent instance wins.
        BorderAndGrommet.DrawDialog.s_DSInstance = Me
    End Sub

#Region "Interface INotifyPropertyChanged"
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Public Sub NotifyPropertyChanged(ByVal strProperty As String)
        ' The host's bindings are refreshed through the proxy, while .NET code is reached through
        ' the PropertyChanged event below; both receive the same property name.
        m_AppProxy.UpdateListeners(strProperty)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strProperty))
    End Sub

#End Region


#Region "Buttons"
    Dim _CustomControl As BorderAndGrommet.DrawDialog
    Public Property CustomControl() As BorderAndGrommet.DrawDialog
        Get
            Return _CustomControl
        End Get
        Set(ByVal value As BorderAndGrommet.DrawDialog)
            _CustomControl = value
        End Set
    End Property

    Public Sub OnShowDialog()
        m_App.FrameWork.ShowDialog("2a2fe5ee-dbb9-4c3d-9eb5-d42c19e4b9af")
    End Sub

    ''' <summary>
    ''' The setter raises no notification. Callers go through enableDisableOKBt, which tells the
    ''' host afterwards.
    ''' </summary>
    Dim _OKButtonEnabled As Boolean = False
    Public Property OKButtonEnabled() As Boolean
        Get
            Return _OKButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            _OKButtonEnabled = value
        End Set
    End Property

    Public Sub OnOKPress()
        ' The OK button is disabled before the control's work runs, so a second press cannot start
        ' it again; the dialog is hidden only after okFromOutside returns.
        Call enableDisableOKBt(False)
     
        CustomControl.okFromOutside()
       
        m_App.FrameWork.HideDialog("2a2fe5ee-dbb9-4c3d-9eb5-d42c19e4b9af")
    End Sub

    Public Sub enableDisableOKBt(ByVal enableit As Boolean)
        If enableit Then
            OKButtonEnabled = True
        Else
            OKButtonEnabled = False
        End If
        ' Only host listeners are refreshed here; no PropertyChanged event is raised for this
        ' property.
        m_AppProxy.UpdateListeners("OKButtonEnabled")
    End Sub
    Public Sub OnOkDialog()
        CustomControl.okFromOutside()
    End Sub
    Public Sub OnCancelDialog()

        ' Path.GetTempPath returns a path ending in a separator, so plain concatenation produces a
        ' valid file path.
        If File.Exists(Path.GetTempPath() + "image.png") Then
            File.Delete(Path.GetTempPath() + "image.png")
        End If
        If File.Exists(Path.GetTempPath() + "imageSelection.png") Then
            File.Delete(Path.GetTempPath() + "imageSelection.png")
        End If

        m_App.Optimization = False
    End Sub
    Public Sub OnReset()
        CustomControl.resetToPresets()
    End Sub
    Public Sub OnHelp()
    End Sub
#End Region

#Region "Public Properties"

    Dim m_borderSize As Double = 100
    Public Property borderSize() As Double
        Get
            Return m_borderSize
        End Get
        Set(ByVal value As Double)

            m_borderSize = value
            NotifyPropertyChanged("borderSize")
            ' The outline size is derived from the border size; for example, 100 gives 0.1. Its
            ' setter raises its own notification, so one assignment here produces two change
            ' notifications. Until borderSize is set, the outline keeps its initial value of 2.
            borderOutlineSize = m_borderSize / 1000
        End Set
    End Property
    Dim m_MinborderSize As Double = 1
    Public Property MinborderSize() As Double
        Get
            Return m_MinborderSize
        End Get
        Set(ByVal value As Double)

            m_MinborderSize = value
            NotifyPropertyChanged("MinborderSize")
        End Set
    End Property
    Dim m_MaxborderSize As Double = 1000000
    Public Property MaxborderSize() As Double
        Get
            Return m_MaxborderSize
        End Get
        Set(ByVal value As Double)

            m_MaxborderSize = value
            NotifyPropertyChanged("MaxborderSize")
        End Set
    End Property
    Dim m_Enableborder As Boolean
    Public Property Enableborder() As Boolean
        Get
            Return m_Enableborder
        End Get
        Set(ByVal value As Boolean)

            m_Enableborder = value
            NotifyPropertyChanged("Enableborder")
        End Set
    End Property


    Dim m_borderOutlineSize As Double = 2
    Public Property borderOutlineSize() As Double
        Get
            Return m_borderOutlineSize
        End Get
        Set(ByVal value As Double)

            m_borderOutlineSize = value
            NotifyPropertyChanged("borderOutlineSize")
        End Set
    End Property
#End Region
End Class 'AddonDataSource
End Namespace
