''' <summary>
''' Checks how Form1's file list accepts dropped files, shows their sizes and removes rows. Each
''' test drops files created in the test folder through Drop and reads the rows back with
''' ListedFiles.
''' </summary>
Public Class ListTests
    Inherits FormTest

    <Fact>
    Public Sub DroppedXmlFilesAreListedWithTheirSizeInKb()
        Dim first = NewFile("a.xml", New String("x"c, 1500))
        Dim second = NewFile("b.XML", New String("x"c, 2048))

        Assert.Empty(Drop(first, second))

        Assert.Equal({first, second}, ListedFiles())
        Assert.Equal(2, form.lstFiles.Columns.Count)
        ' 1500 / 1024 is about 1.465, shown as 1.46; 2048 gives exactly 2, shown without trailing
        ' zeros.
        Assert.Equal("1.46 kb", form.lstFiles.Items(0).SubItems(1).Text)
        Assert.Equal("2 kb", form.lstFiles.Items(1).SubItems(1).Text)
    End Sub

    <Fact>
    Public Sub ANonXmlFileWarnsAndEndsTheDrop()
        Dim before = NewFile("a.xml", "x")

        ' Only a.xml is listed: b.txt shows one warning, and c.xml, which comes after it, is never
        ' added.
        Dim boxes = Drop(before, NewFile("b.txt", "x"), NewFile("c.xml", "x"))

        Assert.Single(boxes)
        Assert.Equal({before}, ListedFiles())
    End Sub

    <Fact>
    Public Sub DeleteRemovesEverySelectedRow()
        Dim files = {"a", "b", "c", "d"}.Select(Function(name) NewFile(name & ".xml", "x")).ToArray()
        Drop(files)
        form.lstFiles.Items(0).Selected = True
        form.lstFiles.Items(2).Selected = True
        form.lstFiles.Items(3).Selected = True

        Raise(form.lstFiles, "OnKeyDown", New KeyEventArgs(Keys.Delete))

        Assert.Equal({files(1)}, ListedFiles())
    End Sub

    <Fact>
    Public Sub PulisciEmptiesTheList()
        Drop(NewFile("a.xml", "x"), NewFile("b.xml", "x"))

        form.btnClear.PerformClick()

        Assert.Empty(form.lstFiles.Items)
    End Sub
End Class
