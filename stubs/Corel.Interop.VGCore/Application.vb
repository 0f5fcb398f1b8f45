' Stand-in for the host's interop library: the application that the host hands to the add-on, the
' data source plumbing and the dialog framework. Plain in-memory objects; the host program (the
' example) listens to their events.
Namespace Corel.Interop.VGCore

    ''' <summary>
    ''' The host's side of an add-on: it takes the add-on's data source factories.
    ''' </summary>
    Public Interface ICUIApplication
        Sub RegisterDataSource(ByVal DataSourceName As String, ByVal Factory As ICUIDataSourceFactory)
    End Interface

    ''' <summary>
    ''' Implemented by the add-on; the host asks it for a data source when a dialog needs one.
    ''' </summary>
    Public Interface ICUIDataSourceFactory
        Sub CreateDataSource(ByVal DataSourceName As String, ByVal Proxy As DataSourceProxy, ByRef ppVal As Object)
    End Interface

    Public Class Application
        Implements ICUIApplication

        ''' <summary>
        ''' The factories registered by the add-ons, by data source name.
        ''' </summary>
        Public ReadOnly DataSourceFactories As New Dictionary(Of String, ICUIDataSourceFactory)
        Public ReadOnly FrameWork As New FrameWork
        Public Property Optimization As Boolean
        Public Property LanguagePath As String = ""
        Public Property UILanguage As cdrTextLanguage = cdrTextLanguage.cdrEnglishUS
        Public Property ActiveDocument As Document
        Friend Clipboard As New List(Of Shape)

        Public Sub RegisterDataSource(ByVal DataSourceName As String, ByVal Factory As ICUIDataSourceFactory) Implements ICUIApplication.RegisterDataSource
            DataSourceFactories(DataSourceName) = Factory
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' A new document of one 8.5 x 11 inch page with one layer, which becomes the active one.
        ''' </summary>
        Public Function CreateDocument() As Document
            ActiveDocument = Document.Create(Me, 8.5, 11)
            Return ActiveDocument
        End Function

        Public ReadOnly Property ActivePage As Page
            Get
                Return ActiveDocument.ActivePage
            End Get
        End Property

        Public ReadOnly Property ActiveLayer As Layer
            Get
                Return ActiveDocument.ActiveLayer
            End Get
        End Property

        ''' <summary>
        ''' A shape that stands for the selected shapes.
        ''' </summary>
        Public ReadOnly Property ActiveSelection As Shape
            Get
                Return New Shape(ActiveDocument)
            End Get
        End Property

        Public ReadOnly Property ActiveSelectionRange As ShapeRange
            Get
                Return New ShapeRange(ActiveDocument, ActiveDocument.Selection)
            End Get
        End Property

        Public Function ConvertUnits(ByVal Value As Double, ByVal FromUnit As cdrUnit, ByVal ToUnit As cdrUnit) As Double
            Return Value / PerInch(FromUnit) * PerInch(ToUnit)
        End Function

        Private Shared Function PerInch(ByVal Unit As cdrUnit) As Double
            Select Case Unit
                Case cdrUnit.cdrMillimeter
                    Return 25.4
                Case cdrUnit.cdrCentimeter
                    Return 2.54
                Case cdrUnit.cdrTenthMicron
                    Return 254000
                Case cdrUnit.cdrPoint
                    Return 72
                Case Else
                    Return 1
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Hands the host's application to a data source and tells the host which property changed.
    ''' </summary>
    Public Class DataSourceProxy
        Public Event ListenersUpdated(ByVal PropertyName As String)
        Private ReadOnly m_Application As Application

        Public Sub New(ByVal App As Application)
            m_Application = App
        End Sub

        Public ReadOnly Property Application As Object
            Get
                Return m_Application
            End Get
        End Property

        Public Sub UpdateListeners(ByVal PropertyName As String)
            RaiseEvent ListenersUpdated(PropertyName)
        End Sub
    End Class

    ''' <summary>
    ''' Tells the host which dialog to show or hide; the host decides what that shows.
    ''' </summary>
    Public Class FrameWork
        Public Event DialogShown(ByVal Guid As String)
        Public Event DialogHidden(ByVal Guid As String)

        Public Sub ShowDialog(ByVal Guid As String)
            RaiseEvent DialogShown(Guid)
        End Sub

        Public Sub HideDialog(ByVal Guid As String)
            RaiseEvent DialogHidden(Guid)
        End Sub
    End Class

End Namespace
