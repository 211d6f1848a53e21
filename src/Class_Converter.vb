''' <summary>
''' Parses trimmed text as a ULong; any failure returns 0, with a message box while エラーメッセージ有無 is
''' True.
''' </summary>
Public Class Class_Converter

    Public エラーメッセージ有無 As Boolean = True

    Public Function 型変換_toULng(ByVal 変換前 As String) As ULong

        Try

            Return CULng(変換前.Trim())

        Catch ex As Exception
            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
            Return 0
        End Try

    End Function

End Class
