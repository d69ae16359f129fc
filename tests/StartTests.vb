''' <summary>
''' Starting the application through Main opens exactly one window, a Form1.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainOpensForm1AsTheMainWindow()
        Dim opened = FormTest.Closing(Sub() Global.TextFileMerger.My.MyApplication.Main(New String() {}))

        Assert.IsType(Of Global.TextFileMerger.Form1)(Assert.Single(opened))
    End Sub
End Class
