Public Class StartTests

    <Fact>
    Public Sub MainOpensForm1AsTheMainWindow()
        Dim opened As Form = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   opened = Application.OpenForms(0)
                                   opened.Close()
                               End Sub
        timer.Start()
        Global.TextFileMerger.My.MyApplication.Main(New String() {})
        Assert.IsType(Of Global.TextFileMerger.Form1)(opened)
    End Sub
End Class
