Imports System.IO

Public Class Test_起動とコマンドライン

    <Fact>
    Public Sub 引数なしで起動すると窓を開いたまま動き続ける()
        Dim CF_プロセス As Process = 起動("mono", Path.Combine(CF_EXEのフォルダ, "FileZipper.exe"))
        Try
            Dim CF_見える窓 As String = ""
            ' Polls up to 60 times, half a second apart, for a visible window titled exactly
            ' FileZipper; xdotool prints nothing until one appears.
            For i As Integer = 1 To 60
                Threading.Thread.Sleep(500)
                CF_見える窓 = 起動("xdotool", "search", "--onlyvisible", "--name", "^FileZipper$").StandardOutput.ReadToEnd()
                If CF_見える窓 <> "" Then Exit For
            Next
            Assert.NotEqual("", CF_見える窓)
            ' The process must still be running while its window is open.
            Assert.False(CF_プロセス.HasExited)
        Finally
            ' Killed in Finally so that a failed assertion leaves no process running.
            CF_プロセス.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub 引数1はファイルをパスワード付きで圧縮して終わる()
        Dim CF_フォルダ As String = 作業フォルダ()
        Dim CF_ファイル As String = ファイル作成(CF_フォルダ, "x.txt", "hello")

        ' The password holds spaces and characters a shell or 7z could read specially; 起動 quotes
        ' each argument, and the archive must open with the password unchanged.
        Assert.Equal(0, FileZipper実行("1", CF_ファイル, "p<w !*?[^~"))

        Dim CF_結果 = 七z("x", "-pp<w !*?[^~", "-so", CF_ファイル & ".zip")
        Assert.Equal(0, CF_結果.Item1)
        Assert.Equal("hello", CF_結果.Item2)
        ' A different password must fail, so the archive really is encrypted.
        Assert.NotEqual(0, 七z("t", "-pother", CF_ファイル & ".zip").Item1)
    End Sub

    <Fact>
    Public Sub 引数1はフォルダを圧縮する()
        Dim CF_フォルダ As String = 作業フォルダ()
        ファイル作成(CF_フォルダ, "d/a.txt", "a")
        ファイル作成(CF_フォルダ, "d/sub/b.txt", "b")

        Assert.Equal(0, FileZipper実行("1", Path.Combine(CF_フォルダ, "d"), "pw"))

        Dim CF_一覧 As String = 七z("l", "-ppw", Path.Combine(CF_フォルダ, "d.zip")).Item2
        Assert.Contains("d/a.txt", CF_一覧)
        Assert.Contains("d/sub/b.txt", CF_一覧)
    End Sub

    <Fact>
    Public Sub 引数2はzipと同じフォルダに解凍して終わる()
        Dim CF_フォルダ As String = 作業フォルダ()
        ファイル作成(CF_フォルダ, "src/y.txt", "world")
        Dim CF_zip As String = Path.Combine(CF_フォルダ, "y.zip")
        Assert.Equal(0, 七z("a", "-tzip", "-pp w", CF_zip, Path.Combine(CF_フォルダ, "src", "y.txt")).Item1)

        ' The child inherits this directory, so the relative name y.zip resolves to the zip made
        ' above.
        Environment.CurrentDirectory = CF_フォルダ

        Assert.Equal(0, FileZipper実行("2", "y.zip", "p w"))

        ' The file is extracted beside the zip, not into a src subfolder.
        Assert.Equal("world", File.ReadAllText(Path.Combine(CF_フォルダ, "y.txt")))
    End Sub

End Class
