''' <summary>
''' Reads a whole file as text; any failure returns an empty string, with a message box while
''' エラーメッセージ有無 is True.
''' </summary>
Public Class Class_FileReadWrite

    Public エラーメッセージ有無 As Boolean = True

    Public Function ファイル読み込み(ByVal ファイルパス As String) As String

        Try

            Return System.IO.File.ReadAllText(ファイルパス)

        Catch ex As Exception
            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
            Return ""
        End Try

    End Function

End Class
