Imports DevComponents.AdvTree

' The SQL Explorer pane in the running program (no SQL Server and no SQL Server tools here).
<Collection("App")>
Public Class SQLExplorerAppTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    ' Job: connect SQL servers. Set up as after the welcome wizard, the pane lists the servers of
    ' SQLExplorer.XML and opens its own runspace; Connect first loads the SQL Server module, and
    ' without it the pane reports the connection failure and the server stays disconnected.
    <Fact>
    Public Sub ConnectWithoutTheSqlServerToolsReportsTheFailure()
        Dim sqlx As UserControlSQLExplorer = _app.Ui(Function()
                                                         Dim s As New UserControlSQLExplorerSetup
                                                         s.xmlfilename = Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorer), "Internal\SQLExplorer.XML")
                                                         s.loadXML()
                                                         RemoteTests.Answer(Sub() s.AddServer(), Sub(f)
                                                                                                     CType(f, FormSQLServerWizard).ServerInstance = "HOST\SQLEXPRESS"
                                                                                                     CType(f, FormSQLServerWizard).ButtonOK.PerformClick()
                                                                                                 End Sub)
                                                         s.SaveXML()
                                                         _app.App.SystemExplorer.UserControlSQLExplorer1.setupsqlrs()
                                                         Return _app.App.SystemExplorer.UserControlSQLExplorer1
                                                     End Function)
        Dim until As Date = Date.Now.AddSeconds(60)
        While Not sqlx.sqlrs.TimerDo.Enabled AndAlso Date.Now < until
            Threading.Thread.Sleep(100)
        End While
        Assert.True(sqlx.sqlrs.TimerDo.Enabled)
        Dim server As Node = _app.Ui(Function() sqlx.AdvTreeObject.Nodes.Cast(Of Node).Single(Function(n) n.Text = "HOST\SQLEXPRESS"))
        Assert.True(_app.Ui(Function() sqlx.ButtonItemConnect.Enabled))

        Dim seen = _app.Ui(Function() RemoteTests.Answer(Sub()
                                                             sqlx.AdvTreeObject.SelectedNode = server
                                                             RemoteTests.Click(sqlx, "ButtonItemConnect_Click")
                                                             ' The failure message is posted from the pane's runspace thread.
                                                             Dim wait As Date = Date.Now.AddSeconds(2)
                                                             While Date.Now < wait
                                                                 Application.DoEvents()
                                                                 Threading.Thread.Sleep(20)
                                                             End While
                                                         End Sub))
        Assert.Equal({"SQL Server Connection Failure"}, seen.ToArray)
        Assert.False(_app.Ui(Function() CType(server.Tag, SQLServerNodeProperties)._connected))
        Assert.True(_app.Ui(Function() sqlx.AdvTreeObject.Enabled AndAlso sqlx.ButtonItemConfiguration.Enabled))
    End Sub
End Class
