Imports System.IO

Public Class Test_SevenZip

    ''' <summary>
    ''' Each type is checked by the archive type and a method name in 7z's technical listing; the
    ''' colon keeps LZMA: from matching an LZMA2 entry.
    ''' </summary>
    <Theory>
    <InlineData(SevenZip.SevinZipType.通常, "Type = zip", "Deflate")>
    <InlineData(SevenZip.SevinZipType.無圧縮, "Type = zip", "Store")>
    <InlineData(SevenZip.SevinZipType.高速7z, "Type = 7z", "LZMA:")>
    <InlineData(SevenZip.SevinZipType.高圧縮率7z, "Type = 7z", "LZMA2:")>
    Public Sub Compress7Zは種類ごとの形式でパスワード付きの書庫を作る(ByVal 種類 As SevenZip.SevinZipType, ByVal 形式 As String, ByVal 方式 As String)
        Dim CF_フォルダ As String = 作業フォルダ()
        Dim CF_ファイル As String = ファイル作成(CF_フォルダ, "a.txt", New String("a"c, 1000))

        ' Both values of the fifth argument must give the same archive; each archive is named
        ' after the Boolean's text, e.g. False.arc.
        For Each CF_メッセージなし As Boolean In {False, True}
            Dim CF_書庫 As String = Path.Combine(CF_フォルダ, CF_メッセージなし & ".arc")

            Assert.True(SevenZip.Compress7Z(CF_書庫, CF_ファイル, "", "pw", CF_メッセージなし, True, 種類))

            ' -slt prints one property per line; -ppw lets 7z read an archive whose headers are
            ' encrypted without prompting.
            Dim CF_一覧 As String = 七z("l", "-slt", "-ppw", CF_書庫).Item2
            Assert.Contains(形式, CF_一覧)
            Assert.Contains(方式, CF_一覧)
            ' -so writes the extracted file to standard output, which 七z returns as Item2.
            Assert.Equal(New String("a"c, 1000), 七z("x", "-ppw", "-so", CF_書庫).Item2)
        Next
    End Sub

    <Fact>
    Public Sub deCompress7Zは解凍して書庫の中身の名前を返す()
        Dim CF_フォルダ As String = 作業フォルダ()
        ファイル作成(CF_フォルダ, "d/a.txt", "a")
        ファイル作成(CF_フォルダ, "d/b.txt", "bb")
        Dim CF_zip As String = Path.Combine(CF_フォルダ, "d.zip")
        Assert.True(SevenZip.Compress7Z(CF_zip, Path.Combine(CF_フォルダ, "d"), "", "pw", False, True, SevenZip.SevinZipType.通常))
        Dim CF_解凍先 As String = Directory.CreateDirectory(Path.Combine(CF_フォルダ, "out")).FullName
        Dim CF_名前() As String = Nothing

        ' The last argument receives the archive's entry names.
        Assert.True(SevenZip.deCompress7Z(Nothing, CF_zip, CF_解凍先, "pw", True, CF_名前))

        ' The folder entry d is listed alongside its files; ordinal sorting makes the comparison
        ' independent of archive order.
        Assert.Equal({"d", "d/a.txt", "d/b.txt"}, CF_名前.OrderBy(Function(s) s, StringComparer.Ordinal).ToArray())
        Assert.Equal("bb", File.ReadAllText(Path.Combine(CF_解凍先, "d", "b.txt")))
    End Sub

    <Fact>
    Public Sub 解凍や圧縮ができないときはFalseを返す()
        Dim CF_フォルダ As String = 作業フォルダ()
        Dim CF_ファイル As String = ファイル作成(CF_フォルダ, "a.txt", "a")
        Dim CF_zip As String = Path.Combine(CF_フォルダ, "a.zip")
        Assert.True(SevenZip.Compress7Z(CF_zip, CF_ファイル, "", "pw", False, True, SevenZip.SevinZipType.通常))
        Dim CF_解凍先 As String = Directory.CreateDirectory(Path.Combine(CF_フォルダ, "out")).FullName
        Dim CF_壊れた書庫 As String = ファイル作成(CF_フォルダ, "broken.zip", "not an archive")

        ' A wrong password, a file that is not an archive, a missing archive and a missing source
        ' each give False and throw nothing.
        Assert.False(SevenZip.deCompress7Z(Nothing, CF_zip, CF_解凍先, "wrong", True))
        Assert.False(SevenZip.deCompress7Z(Nothing, CF_壊れた書庫, CF_解凍先, "pw", True))
        Assert.False(SevenZip.deCompress7Z(Nothing, Path.Combine(CF_フォルダ, "none.zip"), CF_解凍先, "pw", True))
        Assert.False(SevenZip.Compress7Z(Nothing, Path.Combine(CF_フォルダ, "b.zip"), Path.Combine(CF_フォルダ, "none.txt"), "", "pw", True))
    End Sub

    <Fact>
    Public Sub 共有フォルダのパスで圧縮して解凍できる()
        Dim CF_フォルダ As String = 作業フォルダ()
        ファイル作成(CF_フォルダ, "a.txt", "on a share")
        ' Makes a UNC-style path: /tmp/fzp_test_x becomes \tmp\fzp_test_x, and the added backslash
        ' gives \\tmp\fzp_test_x.
        Dim CF_共有 As String = "\" & CF_フォルダ.Replace("/"c, "\"c)

        Assert.True(SevenZip.Compress7Z(Nothing, CF_共有 & "\a.zip", CF_共有 & "\a.txt", "", "pw", True))
        File.Delete(Path.Combine(CF_フォルダ, "a.txt"))
        Assert.True(SevenZip.deCompress7Z(Nothing, CF_共有 & "\a.zip", CF_共有, "pw", True))

        ' Only the restored file and the zip remain; nothing else is written beside them.
        Assert.Equal({"a.txt", "a.zip"}, ファイル一覧(CF_フォルダ))
        Assert.Equal("on a share", File.ReadAllText(Path.Combine(CF_フォルダ, "a.txt")))
    End Sub

    <Fact>
    Public Sub 届かない共有フォルダのパスはFalseを返す()
        Dim CF_フォルダ As String = 作業フォルダ()

        ' An unreachable host fails in both directions.
        Assert.False(SevenZip.Compress7Z(Nothing, Path.Combine(CF_フォルダ, "c.zip"), "\\nohost\share\c.txt", "", "pw", True))
        Assert.False(SevenZip.deCompress7Z(Nothing, "\\nohost\share\c.zip", CF_フォルダ, "pw", True))

        ' Neither failure leaves a partial archive or an extracted file in the folder.
        Assert.Empty(Directory.GetFileSystemEntries(CF_フォルダ))
    End Sub

End Class
