''' <summary>
''' Drives the program's own form Main as a user would: drops go through IDropTarget, and the
''' dialogs it opens are answered by a timer that notes their captions.
''' </summary>
Public Class MainTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh instance, so every test works in its own uniquely named temp tree,
    ''' which Dispose deletes recursively.
    ''' </summary>
    Private ReadOnly root As String = IO.Path.Combine(IO.Path.GetTempPath(), "syutyu-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly dest As String = IO.Path.Combine(root, "dest")
    Private ReadOnly form As New syutyu.Main
    ''' <summary>
    ''' A Windows Forms timer ticks through the message loop, so its handler still runs while a
    ''' modal dialog blocks the test; Answer replaces this one.
    ''' </summary>
    Private dialogs As New Timer

    Public Sub New()
        ' Creating dest also creates root, so MakeFile and Dispose can rely on both existing.
        IO.Directory.CreateDirectory(dest)
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        dialogs.Dispose()
        form.Dispose()
        IO.Directory.Delete(root, True)
    End Sub

    Private Function MakeFile(name As String) As String
        Dim path = IO.Path.Combine(root, name)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        ' Each file holds its own relative name, so the tests can read a moved file to tell which
        ' source it came from.
        IO.File.WriteAllText(path, name)
        Return path
    End Function

    Private Function Moved() As String()
        ' Ordinal order sorts uppercase before lowercase: "Y.TXT" (0x59) comes before "k.txt"
        ' (0x6B).
        Return IO.Directory.GetFiles(dest).Select(Function(p) IO.Path.GetFileName(p)).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>Answers each dialog with the button named, after choosing the folder pick in a folder browser.</summary>
    Private Function Answer(button As String, Optional pick As String = Nothing) As List(Of String)
        Dim captions As New List(Of String)
        ' The old timer is disposed first so that only one handler answers dialogs, and it answers
        ' with the newest button and pick.
        dialogs.Dispose()
        dialogs = New Timer With {.Interval = 200}
        AddHandler dialogs.Tick,
            Sub()
                ' Every open form other than the main one counts as a dialog. The list is
                ' snapshotted because clicking closes the dialog and changes OpenForms.
                For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(o) o IsNot form).ToList()
                    ' Captions are recorded before clicking. The returned list fills in by
                    ' reference after Answer has already returned.
                    captions.Add(dialog.Text)
                    Dim tree = dialog.Controls.OfType(Of TreeView)().FirstOrDefault()
                    If tree IsNot Nothing Then tree.SelectedNode = FindNode(tree.Nodes, pick)
                    dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
                Next
            End Sub
        dialogs.Start()
        Return captions
    End Function

    Private Shared Function FindNode(nodes As TreeNodeCollection, path As String) As TreeNode
        For Each node As TreeNode In nodes
            Dim tag As String = node.Tag
            If tag = path Then Return node
            ' A node is expanded and searched only if its tag contains "://" or is an ancestor of
            ' the path on a folder boundary. For example, tag "/tmp/" matches
            ' "/tmp/syutyu-x/dest/", while tag "/tmp/syutyu-xy" does not.
            If tag.Contains("://") OrElse (path & "/").StartsWith(tag.TrimEnd("/"c) & "/") Then
                node.Expand()
                Dim found = FindNode(node.Nodes, path)
                If found IsNot Nothing Then Return found
            End If
        Next
        Return Nothing
    End Function

    Private Function Drop(target As IDropTarget, ParamArray paths() As String) As DragDropEffects
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        target.OnDragEnter(e)
        ' The drop happens only if DragEnter accepted it as Copy. The effect is returned so
        ' callers can assert acceptance.
        If e.Effect = DragDropEffects.Copy Then target.OnDragDrop(e)
        Return e.Effect
    End Function

    Private Function Gather(ParamArray paths() As String) As List(Of String)
        ' Dialogs are armed before the drop because OnDragDrop returns only after the dialogs it
        ' opens are closed.
        Dim captions = Answer("OK")
        Assert.Equal(DragDropEffects.Copy, Drop(form, paths))
        Return captions
    End Function

    <Fact>
    Public Sub StartOpensTheMainWindow()
        ' A start counts as failed if the process exits within 5 seconds. The assertions after
        ' Kill read the in-process form's defaults, not the launched process.
        Dim program = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "syutyu.exe") & """") With {.UseShellExecute = False, .RedirectStandardError = True})
        If program.WaitForExit(5000) Then Assert.Fail("the program ended at its start: " & program.StandardError.ReadToEnd())
        program.Kill()
        Assert.Equal("集中！", form.Text)
        Assert.Equal("", form.TextBox1.Text)
        Assert.Equal("*", form.TextBox2.Text)
        Assert.True(form.CheckBox1.Checked)
    End Sub

    <Fact>
    Public Sub ButtonPicksAFolderWithOkAndKeepsItOnCancel()
        Dim other = IO.Directory.CreateDirectory(IO.Path.Combine(root, "other")).FullName
        form.TextBox1.Text = root
        ' Answer must be armed first because PerformClick returns only once the folder dialog
        ' closes.
        Answer("OK", dest)
        form.Button1.PerformClick()
        Assert.Equal(dest, form.TextBox1.Text)
        Dim captions = Answer("Cancel", other)
        form.Button1.PerformClick()
        Assert.Equal(dest, form.TextBox1.Text)
        ' Cancel left the text at dest, and exactly one dialog opened during the second click.
        Assert.Equal(1, captions.Count)
    End Sub

    <Fact>
    Public Sub DestinationBoxTakesADroppedFolderAndIgnoresAFile()
        ' A folder listed first is accepted and becomes the destination.
        Assert.Equal(DragDropEffects.Copy, Drop(form.TextBox1, dest, MakeFile("a.txt")))
        Assert.Equal(dest, form.TextBox1.Text)
        ' With a file listed first, the box keeps dest even though a folder follows.
        Drop(form.TextBox1, MakeFile("b.txt"), root)
        Assert.Equal(dest, form.TextBox1.Text)
        ' Data that is not a file drop gets no effect.
        Dim text As New DragEventArgs(New DataObject("text"), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        CType(form.TextBox1, IDropTarget).OnDragEnter(text)
        Assert.Equal(DragDropEffects.None, text.Effect)
    End Sub

    <Fact>
    Public Sub GatherMovesDroppedFilesAndEveryFileInDroppedFolders()
        form.TextBox1.Text = dest
        MakeFile("in/a.txt")
        MakeFile("in/sub/b.dat")
        MakeFile("in/sub/deep/c")
        ' Nested files are flattened into dest, and the content check confirms c came from
        ' in/sub/deep. Exactly one dialog opens.
        Dim captions = Gather(IO.Path.Combine(root, "in"), MakeFile("d.log"))
        Assert.Equal({"a.txt", "b.dat", "c", "d.log"}, Moved())
        Assert.Equal("in/sub/deep/c", IO.File.ReadAllText(IO.Path.Combine(dest, "c")))
        Assert.Equal({"集中"}, captions)

        ' A subfolder named in Shift_JIS (集) can't be read under Mono: the drop ends with no 終了.
        Dim unreadable = Sub(command As String) Process.Start("bash", "-c """ & command & " " & IO.Path.Combine(root, "bad") & "/$'\x8f\x57'""").WaitForExit()
        MakeFile("bad/e.txt")
        unreadable("mkdir")
        ' The drop is still accepted as Copy, but no dialog opens.
        Assert.Empty(Gather(IO.Path.Combine(root, "bad")))
        unreadable("rmdir")
        Assert.True(IO.File.Exists(IO.Path.Combine(root, "bad/e.txt")))
    End Sub

    <Fact>
    Public Sub ExtensionBoxDropsATypedDotAndIgnoresCaseForDroppedFiles()
        form.TextBox1.Text = dest
        ' The leading dot and the case are ignored, so x.txt, Y.TXT and in/k.txt match, while
        ' z.txtx and the .log files stay.
        form.TextBox2.Text = ".TXT"
        MakeFile("in/k.txt")
        MakeFile("in/k.log")
        Gather(MakeFile("x.txt"), MakeFile("Y.TXT"), MakeFile("z.txtx"), MakeFile("w.log"), IO.Path.Combine(root, "in"))
        Assert.Equal({"Y.TXT", "k.txt", "x.txt"}, Moved())
        Assert.True(IO.File.Exists(IO.Path.Combine(root, "z.txtx")))
        Assert.True(IO.File.Exists(IO.Path.Combine(root, "in/k.log")))
    End Sub

    <Fact>
    Public Sub TakenNamesAreNumberedFromZero()
        form.TextBox1.Text = dest
        MakeFile("dest/a.txt")
        Gather(MakeFile("one/a.txt"), MakeFile("two/a.txt"))
        ' The existing a.txt keeps its name, and clashes take _0 and then _1 in drop order.
        Assert.Equal({"a.txt", "a_0.txt", "a_1.txt"}, Moved())
        Assert.Equal("one/a.txt", IO.File.ReadAllText(IO.Path.Combine(dest, "a_0.txt")))
        Assert.Equal("two/a.txt", IO.File.ReadAllText(IO.Path.Combine(dest, "a_1.txt")))
    End Sub

    <Fact>
    Public Sub EmptiedFoldersAreRemovedOnlyWhenChecked()
        form.TextBox1.Text = dest
        MakeFile("gone/sub/deep/a.txt")
        MakeFile("kept/sub/deep/b.txt")
        ' CheckBox1 starts checked, so the whole emptied chain under gone is removed.
        Gather(IO.Path.Combine(root, "gone"))
        Assert.False(IO.Directory.Exists(IO.Path.Combine(root, "gone")))
        form.CheckBox1.Checked = False
        Gather(IO.Path.Combine(root, "kept"))
        Assert.True(IO.Directory.Exists(IO.Path.Combine(root, "kept/sub/deep")))
        Assert.Equal({"a.txt", "b.txt"}, Moved())
    End Sub

    <Fact>
    Public Sub AFolderStillHoldingAFileIsKept()
        form.TextBox1.Text = dest
        form.TextBox2.Text = "txt"
        MakeFile("in/empty/a.txt")
        MakeFile("in/full/deep/b.log")
        ' empty is removed once a.txt moves out, while b.log fails the txt filter and keeps
        ' full/deep in place.
        Gather(IO.Path.Combine(root, "in"))
        Assert.False(IO.Directory.Exists(IO.Path.Combine(root, "in/empty")))
        Assert.True(IO.File.Exists(IO.Path.Combine(root, "in/full/deep/b.log")))
    End Sub

    <Fact>
    Public Sub AMissingDestinationIsRefusedAndNothingMoves()
        Dim file = MakeFile("in/a.txt")
        ' TextBox1 starts empty, so there is no destination. The drop is still accepted, but only
        ' one dialog opens with the caption asserted below, and nothing moves.
        Dim captions = Gather(IO.Path.Combine(root, "in"), file)
        Assert.Equal({"エラー"}, captions)
        Assert.True(IO.File.Exists(file))
    End Sub
End Class
