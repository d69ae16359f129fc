''' <summary>
''' A shown Form1 and a folder of files for each test; closes the message boxes that a test's action opens.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly form As New Form1
    Protected ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Protected Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>Runs action and closes every form that it opens as soon as it shows; returns them.</summary>
    Public Shared Function Closing(action As Action) As List(Of Form)
        Dim before = Application.OpenForms.Cast(Of Form).ToList()
        Dim closed As New List(Of Form)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each opened In Application.OpenForms.Cast(Of Form).Except(before).ToList()
                                           closed.Add(opened)
                                           opened.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return closed
    End Function

    ''' <summary>Calls a control's protected On... method, which raises the event that Form1 handles.</summary>
    Protected Shared Sub Raise(control As Control, method As String, args As EventArgs)
        GetType(Control).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {args})
    End Sub

    Protected Function NewFile(name As String, content As String) As String
        Dim file = Path.Combine(folder, name)
        IO.File.WriteAllText(file, content)
        Return file
    End Function

    Protected Function Drop(ParamArray files() As String) As List(Of Form)
        Dim args As New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
        Raise(form.lstFiles, "OnDragEnter", args)
        Assert.Equal(DragDropEffects.Copy, args.Effect)
        Return Closing(Sub() Raise(form.lstFiles, "OnDragDrop", args))
    End Function

    Protected Function ListedFiles() As String()
        Return form.lstFiles.Items.Cast(Of ListViewItem).Select(Function(item) item.Text).ToArray()
    End Function
End Class
