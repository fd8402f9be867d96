Public Class BeldeLiaTests

    <Fact>
    Public Sub Main_WaitsTheDelayThenReturns()
        Dim watch = Diagnostics.Stopwatch.StartNew()
        BeldeLia.ServiceGuardian.Main(New String() {})
        Assert.True(watch.ElapsedMilliseconds < 1000)

        watch.Restart()
        ' Sous Mono, ServiceController lève NotImplementedException : Main l'absorbe et rend la main.
        BeldeLia.ServiceGuardian.Main(New String() {"B1AutoPriceLists_Test", "2"})
        Assert.InRange(watch.ElapsedMilliseconds, 1900, 9000)
    End Sub
End Class
