''' <summary>
''' A form that gathers files dragged onto it and moves them into the folder named in TextBox1.
''' Dropped files are kept only if their extension matches TextBox2, and dropped folders are
''' searched through every level of subfolder. If a name is already taken in the target, the moved
''' file gets a numbered suffix. When CheckBox1 is ticked, folders left empty are then removed.
''' TextBox1 can be filled from a folder dialog or by dropping a folder on it, and both DragEnter
''' handlers accept only file drops.
''' </summary>
Public Class Main
    Private Sub Main_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim Paths() As String
        Dim name As String
        Dim ext As String
        Dim i, number As Long
        Dim NewPath As String
        Dim files As ArrayList
        Dim extension As Object

        Try
            files = New ArrayList

            '拡張子を持つ文字列の取得
            extension = StrConv(Replace(TextBox2.Text, ".", ""), vbLowerCase)
            ' The target is checked before anything is collected, so nothing is moved when it is
            ' missing.
            If Not System.IO.Directory.Exists(TextBox1.Text) Then
                MsgBox("ディレクトリが存在しません", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            End If

            '複数のファイル・フォルダを持った配列の作成
            ReDim Paths(UBound(e.Data.GetData(DataFormats.FileDrop)))
            For i = 0 To UBound(Paths)
                Paths(i) = e.Data.GetData(DataFormats.FileDrop)(i)
            Next

            '既存のすべてのファイルを取得
            For i = 0 To UBound(Paths)
                'ファイルであるか処理する。
                If IO.File.Exists(Paths(i)) Then
                    If extension <> "*" Then
                        ' GetExtension keeps the leading dot and both sides are lowercased, so
                        ' "photo.JPG" gives ".jpg", which matches "jpg".
                        If StrConv(System.IO.Path.GetExtension(Paths(i)), vbLowerCase) = "." + extension Then
                            files.Add(Paths(i))
                        End If
                    Else
                        files.Add(Paths(i))
                    End If

                    'フォルダであるか処理する
                ElseIf IO.Directory.Exists(Paths(i)) Then
                    ' Folder contents are filtered by the GetFiles search pattern rather than the
                    ' comparison above; with "*" the pattern becomes "*.*".
                    GetAllFile(Paths(i), files, "*." + extension)
                End If
            Next

            '作成したリストからファイルを処理する。
            For i = 0 To files.Count - 1

                name = System.IO.Path.GetFileNameWithoutExtension(files.Item(i))
                ext = System.IO.Path.GetExtension(files.Item(i))
                number = 0
                ' The unchanged name is tried first; only a collision switches to suffixed names.
                NewPath = System.IO.Path.Combine(TextBox1.Text, name + ext)

                '新しいファイルパスを作成する。同じ名前があれば連番を付ける。
                Do Until Not System.IO.File.Exists(NewPath)
                    ' The path is built before the counter is incremented, so the first suffix is
                    ' 0: if "a.txt" exists the file tries "a_0.txt", then "a_1.txt", and so on.
                    NewPath = System.IO.Path.Combine(TextBox1.Text, name + "_" + number.ToString + ext)
                    number += 1
                Loop

                '作成した新しいファイルパスに移動する。
                System.IO.File.Move(files.Item(i), NewPath)

            Next

            '空フォルダの削除
            If CheckBox1.Checked = True Then
                For i = 0 To UBound(Paths)
                    If System.IO.Directory.Exists(Paths(i)) Then
                        EraseFolder(Paths(i))
                    End If
                Next
            End If

            ' Reached only when every file moved without an exception.
            MsgBox("終了", vbInformation, "集中")
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Main_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        'ドラッグ中のマウスカーソルの表示の変化を受け入れる
        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                'ドラッグされているデータがファイルとしてをカーソルがウィンドウに入った時
                e.Effect = DragDropEffects.Copy
            Else
                'ファイル以外は受け付けない
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '保存先フォルダを選択する
        Try
            With FolderBrowserDialog1
                ' The dialog opens at the current target, and the text box only changes when the
                ' chosen path exists, so cancelling leaves it as it was.
                .SelectedPath = TextBox1.Text
                .Description = "コピー先フォルダの取得"
                .ShowNewFolderButton = True
                .ShowDialog()
                If IO.Directory.Exists(.SelectedPath) Then
                    TextBox1.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Files are appended to the caller's list without clearing it: first the folder's own files,
    ''' then those of each descendant in the order GetSubFolder lists them.
    ''' </summary>
    Sub GetAllFile(ByVal Folder As String, ByRef FileList As ArrayList, ByVal Ext As String)
        'ファイルすべてを取得する
        Dim file() As String
        Dim SubFolder As ArrayList
        Dim i As Long
        Dim pp As Long
        Try
            SubFolder = New ArrayList

            'ルートディレクトリとして存在すれば処理する。
            If System.IO.Directory.Exists(Folder) Then

                'サブフォルダを列挙する
                GetSubFolder(Folder, SubFolder)

                'フォルダにあるすべてのファイルを取得
                file = System.IO.Directory.GetFiles(Folder, Ext)

                'ファイル名を取得し、FileListに追加する
                For i = 0 To UBound(file)
                    FileList.Add(file(i))
                Next

                'サブフォルダにあるすべてのファイルを取得
                For i = 0 To SubFolder.Count - 1
                    file = System.IO.Directory.GetFiles(SubFolder.Item(i), Ext)

                    'すべてのパスを取得し、FileListに追加する
                    For pp = 0 To UBound(file)
                        FileList.Add(file(pp))
                    Next
                Next
            End If

        Catch ex As Exception
            ' A folder that can't be read ends the drop in the caller, not with 終了.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The list is filled depth first, with each folder added before its own subfolders, so every
    ''' parent comes ahead of its descendants.
    ''' </summary>
    Sub GetSubFolder(ByVal Folder As String, ByRef SubFol As ArrayList)
        'サブフォルダをすべて取得する（再帰呼び出し）
        Dim subf As String
        For Each subf In System.IO.Directory.GetDirectories(Folder)
            SubFol.Add(subf)
            GetSubFolder(subf, SubFol)
        Next
    End Sub
    Public Sub EraseFolder(ByVal DoPath As String)
        '空フォルダ削除の処理
        Dim Path() As String
        Dim flag As Boolean
        Dim i As Long
        Dim Folders As ArrayList
        Dim Path2() As String
        Try
            Folders = New ArrayList

            'フォルダの列挙
            Do
                ' The whole tree is listed again on each pass because deletions change which
                ' folders are empty.
                Folders.Clear()
                'フォルダ内のすべてのフォルダを取得
                flag = False
                GetSubFolder(DoPath, Folders)

                'フォルダにファイルがあるのか、サブフォルダがあるのか探す
                For i = 0 To Folders.Count - 1
                    Path = IO.Directory.GetFiles(Folders.Item(i), "*.*") 'ファイル列挙
                    Path2 = IO.Directory.GetDirectories(Folders.Item(i)) 'サブフォルダ

                    ' A parent is checked before its children in the same pass, so it only looks
                    ' empty on a later pass. For A\B with B empty, pass one deletes B, pass two
                    ' deletes A, and pass three deletes nothing and ends the loop.
                    If Path.Length = 0 And Path2.Length = 0 Then
                        IO.Directory.Delete(Folders.Item(i)) '削除
                        flag = True
                    End If
                Next

                If flag = False Then Exit Do
            Loop

            '接続元フォルダが削除できるか？
            Path = IO.Directory.GetFiles(DoPath, "*.*")
            Path2 = IO.Directory.GetDirectories(DoPath)

            ' The dropped folder itself is removed only when the passes have left it with no files
            ' and no subfolders.
            If Path.Length = 0 And Path2.Length = 0 Then
                IO.Directory.Delete(DoPath)
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub TextBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragDrop
        Dim Path As String
        'ドロップされたファイルを受け取る
        Try
            ' Only the first dropped item is considered, and it is accepted only when it is a
            ' directory.
            Path = e.Data.GetData(DataFormats.FileDrop)(0)

            'それがディレクトリがどうか調べる
            If IO.Directory.Exists(Path) Then
                TextBox1.Text = Path
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TextBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragEnter
        'ドラッグ中のマウスカーソルの表示の変化を受け入れる
        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                'ドラッグされているデータがファイルとしてをカーソルがウィンドウに入った時
                e.Effect = DragDropEffects.Copy
            Else
                'ファイル以外は受け付けない
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
