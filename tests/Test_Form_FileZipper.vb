Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>The window's jobs, through its own handlers on a form that is never shown.</summary>
Public Class Test_Form_FileZipper

    ''' <summary>
    ''' xUnit makes a new instance of this class for each test, so every test starts with a fresh
    ''' form and its default field values.
    ''' </summary>
    Private ReadOnly CF_画面 As New Form_FileZipper
    ''' <summary>
    ''' Each test also gets its own new temp folder, so the listings below show only the files that
    ''' test made.
    ''' </summary>
    Private ReadOnly CF_フォルダ As String = 作業フォルダ()

    Private Function ドロップ(ByVal パス As String) As List(Of String)
        ' Builds the event data a real drop carries: one path under the FileDrop format, with Copy
        ' allowed.
        Dim CF_引数 As New DragEventArgs(New DataObject(DataFormats.FileDrop, {パス}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        ' The drop handler is Private, so it is called by name; message boxes it raises are closed
        ' and their texts returned.
        Return 画面を操作しながら実行(Sub() 非公開(CF_画面, "Form_FileZipper_DragDrop", CF_画面, CF_引数))
    End Function

    Private Function 押す(ByVal ボタン As String, Optional ByVal 操作 As Action(Of Form) = Nothing) As List(Of String)
        ' Click handlers are found as the button name plus _Click; 操作 answers any dialog the click
        ' opens.
        Return 画面を操作しながら実行(Sub() 非公開(CF_画面, ボタン & "_Click", CF_画面, EventArgs.Empty), 操作)
    End Function

    Private Sub 入力(ByVal パス As String, ByVal パスワード As String)
        CF_画面.Controls("TXT_変換対象ファイルパス").Text = パス
        CF_画面.Controls("TXT_変換対象パスワード").Text = パスワード
        ' With the automatic-password box cleared, the typed password is the one used.
        CType(CF_画面.Controls("CKB_パスワードを自動化"), CheckBox).Checked = False
    End Sub

    <Fact>
    Public Sub ドロップしたファイルは自動パスワードで圧縮されそのzipのドロップで戻る()
        Dim CF_ファイル As String = ファイル作成(CF_フォルダ, "x.txt", "content")

        ' An empty list means the drop ended without any message box.
        Assert.Empty(ドロップ(CF_ファイル))

        ' Single also asserts that exactly one zip was made.
        Dim CF_zip As String = Directory.GetFiles(CF_フォルダ, "*.zip").Single()
        ' The zip name carries a four-digit seed, e.g. x.txt_fzp_1234.zip gives 1234, from which
        ' the password is rebuilt.
        Dim CF_種 As Match = Regex.Match(Path.GetFileName(CF_zip), "^x\.txt_fzp_(\d{4})\.zip$")
        Assert.True(CF_種.Success, CF_zip)
        ' 7z's t command tests the archive with that password; exit code 0 means it passed.
        Assert.Equal(0, 七z("t", "-p" & 自動パスワード(CF_画面, CULng(CF_種.Groups(1).Value)), CF_zip).Item1)

        File.Delete(CF_ファイル)
        ' With the original deleted, dropping its zip must recreate the file beside it.
        Assert.Empty(ドロップ(CF_zip))
        Assert.Equal("content", File.ReadAllText(CF_ファイル))
    End Sub

    <Fact>
    Public Sub 自動パスワードのないzipのドロップは知らせるだけで解凍しない()
        ファイル作成(CF_フォルダ, "src/y.txt", "y")
        Dim CF_zip As String = Path.Combine(CF_フォルダ, "y.zip")
        七z("a", "-tzip", CF_zip, Path.Combine(CF_フォルダ, "src", "y.txt"))

        Dim CF_メッセージ As List(Of String) = ドロップ(CF_zip)

        ' A zip not made with an automatic password gets a single notice.
        Assert.StartsWith("該当のファイルは、FileZipperによる", CF_メッセージ.Single())
        ' Nothing was extracted: in ordinal order the folder still holds only the source and the
        ' zip.
        Assert.Equal({"src/y.txt", "y.zip"}, ファイル一覧(CF_フォルダ))
    End Sub

    <Fact>
    Public Sub 自動化を外すと入力したパスワードで圧縮と解凍をする()
        Dim CF_ファイル As String = ファイル作成(CF_フォルダ, "x.txt", "typed")
        入力(CF_ファイル, "pw")

        Assert.Empty(押す("BTN_zip形式に圧縮"))
        ' Manual compression writes the archive as the file's path plus .zip.
        Assert.Equal(0, 七z("t", "-ppw", CF_ファイル & ".zip").Item1)

        File.Delete(CF_ファイル)
        入力(CF_ファイル & ".zip", "pw")
        Assert.Empty(押す("BTN_zip形式を解凍"))
        Assert.Equal("typed", File.ReadAllText(CF_ファイル))
    End Sub

    <Fact>
    Public Sub 解凍はパスが空か無いファイルなら知らせて何もしない()
        入力("", "pw")
        ' An empty path is refused before any existence check, so each case yields its own single
        ' message.
        Assert.Equal({"変換するファイルを指定してください。"}, 押す("BTN_zip形式を解凍"))

        入力(Path.Combine(CF_フォルダ, "none.zip"), "pw")
        Assert.Equal({"指定されたファイルは存在しません。"}, 押す("BTN_zip形式を解凍"))

        ' Neither refused attempt leaves a file behind.
        Assert.Empty(ファイル一覧(CF_フォルダ))
    End Sub

    <Fact>
    Public Sub 参照ボタンはファイルかフォルダを選ばせフォルダも圧縮できる()
        Dim CF_選ぶフォルダ As String = Directory.CreateDirectory(Path.Combine(CF_フォルダ, "d")).FullName
        ファイル作成(CF_選ぶフォルダ, "a.txt", "a")
        ' The file dialog opens in the current directory, so the bare name typed into it resolves
        ' inside the chosen folder.
        Environment.CurrentDirectory = CF_選ぶフォルダ

        押す("BTN_OFD_変換対象ファイルパス",
             Sub(ダイアログ As Form)
                 ダイアログ.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = "a.txt"
                 ダイアログ.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
             End Sub)
        ' The chosen name comes back as a full path.
        Assert.Equal(Path.Combine(CF_選ぶフォルダ, "a.txt"), CF_画面.Controls("TXT_変換対象ファイルパス").Text)

        ' With this box checked the same button opens a folder picker instead, and OK accepts its
        ' current folder.
        CType(CF_画面.Controls("CKB_ファイルではなくフォルダを圧縮解凍"), CheckBox).Checked = True
        押す("BTN_OFD_変換対象ファイルパス", Sub(ダイアログ As Form) ダイアログ.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick())
        Assert.Equal(CF_選ぶフォルダ, CF_画面.Controls("TXT_変換対象ファイルパス").Text)

        入力(CF_選ぶフォルダ, "pw")
        押す("BTN_zip形式に圧縮")
        ' Entries are listed under the folder's own name, so the folder itself is archived, not
        ' just its contents.
        Assert.Contains("d/a.txt", 七z("l", "-ppw", CF_選ぶフォルダ & ".zip").Item2)
    End Sub

    <Fact>
    Public Sub 一括圧縮は今のフォルダ以下の自分以外のzipでないファイルを圧縮して数える()
        ファイル作成(CF_フォルダ, "a.txt", "a")
        ファイル作成(CF_フォルダ, "sub/b.txt", "b")
        ファイル作成(CF_フォルダ, "c.zip", "c")
        ファイル作成(CF_フォルダ, "FileZipper.exe", "exe")
        ' Batch compression walks the current directory and its subfolders.
        Environment.CurrentDirectory = CF_フォルダ

        ' Of the four files, three are counted and two compressed; c.zip and FileZipper.exe stay
        ' as they are.
        Assert.Equal({"3件中2件のファイルを圧縮しました。"}, 押す("BTN_zip形式に一括圧縮"))

        Dim CF_一覧() As String = ファイル一覧(CF_フォルダ)
        ' Six files are the four originals plus one zip each for a.txt and sub/b.txt; ordinal
        ' order, with F before a, puts those zips at indexes 2 and 5.
        Assert.Equal(6, CF_一覧.Length)
        Assert.Matches("^a\.txt_fzp_\d{4}\.zip$", CF_一覧(2))
        Assert.Matches("^sub/b\.txt_fzp_\d{4}\.zip$", CF_一覧(5))
    End Sub

    <Fact>
    Public Sub 一括解凍は今のフォルダ以下の自動パスワードのzipを解凍して数える()
        ファイル作成(CF_フォルダ, "src/a.txt", "a")
        七z("a", "-tzip", "-p" & 自動パスワード(CF_画面, 1234), Path.Combine(CF_フォルダ, "sub", "a.txt_fzp_1234.zip"), Path.Combine(CF_フォルダ, "src", "a.txt"))
        七z("a", "-tzip", Path.Combine(CF_フォルダ, "plain.zip"), Path.Combine(CF_フォルダ, "src", "a.txt"))
        Environment.CurrentDirectory = CF_フォルダ

        ' Both zips are counted, but only the one named with a seed and encrypted with its
        ' password is extracted.
        Assert.Equal({"2件中1件のファイルを解凍しました。"}, 押す("BTN_zip形式を一括解凍"))

        Assert.Equal("a", File.ReadAllText(Path.Combine(CF_フォルダ, "sub", "a.txt")))
        ' It is extracted beside its zip in sub, not into the current directory.
        Assert.False(File.Exists(Path.Combine(CF_フォルダ, "a.txt")))
    End Sub

    <Fact>
    Public Sub ボタンはマウスが乗ると白く離れると灰色になる()
        For Each CF_名前 As String In {"BTN_OFD_変換対象ファイルパス", "BTN_zip形式に圧縮", "BTN_zip形式を解凍", "BTN_zip形式に一括圧縮", "BTN_zip形式を一括解凍"}
            Dim CF_ボタン As Control = CF_画面.Controls(CF_名前)
            非公開(CF_画面, "BTN_MouseEnter", CF_ボタン, EventArgs.Empty)
            ' BTN_MouseEnter and BTN_MouseLeave act on whichever button is the sender, so one pair
            ' serves all five.
            Assert.Equal(Color.White, CF_ボタン.BackColor)
            非公開(CF_画面, "BTN_MouseLeave", CF_ボタン, EventArgs.Empty)
            Assert.Equal(Color.Gray, CF_ボタン.BackColor)
        Next
    End Sub

End Class
