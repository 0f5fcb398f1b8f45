Public Class AddonTests
    ''' <summary>
    ''' The host constructs the add-on with its application; the add-on registers its own factory.
    ''' </summary>
    <Fact>
    Public Sub LoadRegistersTheDataSourceFactory()
        Dim app As New Corel.Interop.VGCore.Application()

        Dim addon As New CGS.Addon(app)

        Assert.IsType(Of CGS.PrepAndStretchDatasourceFactory)(app.DataSourceFactories("PrepAndStretchDatasource"))
    End Sub
End Class
