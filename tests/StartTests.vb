Imports System.IO

Public Class StartTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    <Fact>
    Public Sub StartsOnTheSampleCompanyAndGoesHome()
        Dim Main As MainForm = AppHost.Start()
        Assert.Equal("OBTELIN - " & Services.Model.Company.Name, Main.Text)
        Assert.NotEqual("", Services.Model.Company.Name)
        AppHost.Run("GoHome")
        Assert.Contains(Main.MdiChildren, Function(F) TypeOf F Is HomeView)
    End Sub
End Class
