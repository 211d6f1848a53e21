' Provides shared helpers for a Windows Forms app: saving a date-derived key file, folder and file
' pickers, a digit-scaling function, a selection sort, shell command runners and reading BIOS and
' OS serial numbers. The key routine feeds today's month and day through 桁調整and乱数化 twice per half.
' The serial-number readers run wmic through コマンド実行_同期式 and exchange its output through a
' temporary file in the current directory. Every catch block shows a message box only while
' エラーメッセージ有無 is True, then returns a neutral value ("", 0 or False).
Imports System.Text

Public Class Class_Standard

#Region "共通変数"

    Public ConfigFileName_拡張子付_実行タスク一覧 As String = "ExecTaskList.xml"

    Public ConfigFileName_拡張子付_タスクDB As String = "TaskDB.xml"

    ''' <summary>
    ''' Checked in every catch block of this class; set it False to fail silently with the neutral
    ''' return value.
    ''' </summary>
    Public エラーメッセージ有無 As Boolean = True

    Public PG名 As String = "FileZipper"

    Public 改行 As String = Environment.NewLine

#End Region

#Region "プログラム起動キー"

    Public Sub プログラム起動キー保存()

        Try

            ' Month and day only, e.g. 25 December gives 1225; early months lose the leading zero
            ' (5 January gives 105), which 桁調整and乱数化 later scales back up.
            Dim 現在年月日 As Integer = CInt(Format(Now, "MMdd"))

            ' Each half is scaled to 10 digits, then cut to 4. For 1225 the left half becomes
            ' 1225·11⁶ = 2170162225, then dividing by 13 with rounding gives 5845.
            Dim キー以外_左 As UInt64 = CType(現在年月日, UInt64)
            キー以外_左 = 桁調整and乱数化(キー以外_左, 10, 11)
            キー以外_左 = 桁調整and乱数化(キー以外_左, 04, 13)

            ' Same steps with 17 and 19: 1225·17⁵ = 1739324825, then dividing by 19 five times
            ' ends at 702, and the fix-up loop makes it 7020.
            Dim キー以外_右 As UInt64 = CType(現在年月日, UInt64)
            キー以外_右 = 桁調整and乱数化(キー以外_右, 10, 17)
            キー以外_右 = 桁調整and乱数化(キー以外_右, 04, 19)


            Dim キー以外_左_int As Integer = Integer.Parse(キー以外_左.ToString)
            Dim キー以外_右_int As Integer = Integer.Parse(キー以外_右.ToString)

            ' Both halves have 4 digits, so the key has 8 characters, e.g. "58457020" for 1225.
            Dim キー以外 = キー以外_左_int.ToString & キー以外_右_int.ToString

            '保存
            Dim 保存先 As String = System.IO.Directory.GetCurrentDirectory & "\" & "ExecKey.plc"
            ' The file is ExecKey.plc in the process's current directory, written in Shift_JIS;
            ' the False argument overwrites any earlier key.
            Dim 保存用データ As String = String.Empty
            保存用データ &= "ProgramExecKey" & Environment.NewLine
            保存用データ = キー以外 & Environment.NewLine
            Dim sw As New System.IO.StreamWriter(保存先, False, System.Text.Encoding.GetEncoding("shift_jis"))
            sw.Write(保存用データ)
            sw.Close()

        Catch ex As Exception
            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
        Finally

        End Try

    End Sub

#End Region

#Region "ダイアログ"

    ''' <param name="初期パス">未設定の場合、実行ファイルの存在するパスが設定される。</param>
    Public Function フォルダブラウザダイアログ展開(ByVal objForm As Form, Optional ByVal 初期パス As String = "") As String

        Try

            Dim fbd As New FolderBrowserDialog()

            'ダイアログの説明文字列を設定する
            fbd.Description = "フォルダを指定してください。"
            'ルートフォルダを指定する
            'デフォルトでデスクトップ
            fbd.RootFolder = Environment.SpecialFolder.Desktop
            ' An empty 初期パス falls back to the current working directory; callers get "" both on
            ' cancel and on error, so the two cannot be told apart.
            If 初期パス = "" Then
                Dim 実行ファイルの存在するパス = System.IO.Directory.GetCurrentDirectory()
                fbd.SelectedPath = 実行ファイルの存在するパス
            Else
                'デフォルトの ダイアログパスの表示
                fbd.SelectedPath = 初期パス
            End If

            '「新しいフォルダを作成する」
            fbd.ShowNewFolderButton = True
            'ダイアログを表示する
            If fbd.ShowDialog(objForm) = DialogResult.OK Then

                Return fbd.SelectedPath
            Else
                Return ""
            End If


        Catch ex As Exception
            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
            Return ""
        End Try

    End Function

    Public Function オープンファイルダイアログ展開(ByVal objForm As Form, Optional ByVal 初期パス As String = "") As String

        Try

            Dim obj_オープンファイルダイアログ As New OpenFileDialog()

            obj_オープンファイルダイアログ.Title = "実行するファイルを選択してください"
            obj_オープンファイルダイアログ.FileName = ""
            obj_オープンファイルダイアログ.InitialDirectory = 初期パス
            obj_オープンファイルダイアログ.Filter = _
            "バッチファイル(*.bat)|*.bat|実行ファイル(*.exe)|*.exe|すべてのファイル(*.*)|*.*"
            ' FilterIndex is 1-based, so 3 preselects the "すべてのファイル(*.*)" entry.
            obj_オープンファイルダイアログ.FilterIndex = 3
            ' Puts the current directory back after the dialog closes; other methods here build
            ' paths from GetCurrentDirectory and rely on it.
            obj_オープンファイルダイアログ.RestoreDirectory = True
            obj_オープンファイルダイアログ.CheckFileExists = True
            obj_オープンファイルダイアログ.CheckPathExists = True


            If obj_オープンファイルダイアログ.ShowDialog() = DialogResult.OK Then
                Return obj_オープンファイルダイアログ.FileName
            Else
                Return ""
            End If

        Catch ex As Exception
            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
            Return ""
        End Try

    End Function

#End Region

#Region "数値操作"      '特徴：数値が得られる。

    ''' <summary>
    ''' Scales a positive number to exactly 変換後_桁数 digits. It multiplies by the seed until long
    ''' enough, or divides by it until short enough. A zero seed or zero input returns 0, and an
    ''' exception also returns 0.
    ''' </summary>
    Public Function 桁調整and乱数化(ByVal 変換前_数字列 As UInt64, ByVal 変換後_桁数 As Integer, ByVal 種となる素数 As Integer) As UInt64

        Try

            Dim 同値 As UInt64 = 変換前_数字列

            ' 数値の文字数を取得
            Dim 桁数 As Integer = 変換前_数字列.ToString.Length

            If 種となる素数 = 0 Then Return 0


            ' ０、もしくは入力値が数値以外なら処理を中断
            If 桁数 = 0 Then Return 0
            If 変換前_数字列 = 0 Then Return 0

            ' すでに目標桁数と等しいなら何もしない
            If 桁数 = 変換後_桁数 Then Return 変換前_数字列

            ' 指定された桁数まで素数を掛ける
            If 桁数 < 変換後_桁数 Then
                ' Multiplication can overshoot: 1225 times 11 repeatedly goes from 9 to 10 digits
                ' only at 2170162225.
                Do While 同値.ToString.Length < 変換後_桁数
                    同値 = 同値 * 種となる素数
                Loop
            End If

            ' 指定された桁数まで素数で割る
            If 桁数 > 変換後_桁数 Then
                ' The division yields a Double and CType rounds it to nearest, e.g. 75983/13 =
                ' 5844.8 becomes 5845.
                Do While 同値.ToString.Length > 変換後_桁数
                    同値 = CType(同値 / 種となる素数, UInt64)
                Loop
            End If

            ' 再度桁数
            ' 上記の処理で桁溢れした場合は冗長処理
            Dim 再度桁数 As Integer = 同値.ToString.Length

            ' Corrects the digit count when a division step jumps past the target. For example,
            ' 13346/19 rounds to 702, three digits, so it is multiplied by 10 to 7020.
            Do While 再度桁数 <> 変換後_桁数
                If 再度桁数 < 変換後_桁数 Then 同値 = 同値 * 10
                If 再度桁数 > 変換後_桁数 Then 同値 = CType((同値 / 10), UInt64)
                再度桁数 = 同値.ToString.Length
            Loop

            Return 同値

        Catch ex As Exception
            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
            Return 0

        End Try
    End Function

    ''' <summary>
    ''' 単純選択法 accepts only 昇順 and 降順; 整列しない is treated as invalid.
    ''' </summary>
    Public Enum Enum_整列種類

        整列しない = 0
        昇順 = 1
        降順 = 2

    End Enum

    ''' <summary>
    ''' Selection sort in place: each pass finds the smallest (昇順) or largest (降順) remaining element
    ''' and swaps it to position i. It returns True on success. Any other 整列種類 jumps to catch_処理 on
    ''' the first comparison, before any swap, and returns False with the array untouched. Arrays of
    ''' length 0 or 1 never compare and return True.
    ''' </summary>
    Public Function 単純選択法(ByRef 整列対象配列 As Integer(), ByVal 整列種類 As Enum_整列種類) As Boolean
        
        Try

            Dim i As Integer
            Dim j As Integer
            Dim Tmp As Integer
            Dim MinNum As Integer
            For i = 0 To 整列対象配列.Length - 1
                MinNum = i

                For j = i + 1 To 整列対象配列.Length - 1

                    Select Case 整列種類

                        Case Is = Enum_整列種類.昇順
                            If 整列対象配列(MinNum) > 整列対象配列(j) Then MinNum = j
                        Case Is = Enum_整列種類.降順
                            If 整列対象配列(MinNum) < 整列対象配列(j) Then MinNum = j
                        Case Else
                            GoTo catch_処理
                    End Select

                Next
                Tmp = 整列対象配列(i)
                整列対象配列(i) = 整列対象配列(MinNum)
                整列対象配列(MinNum) = Tmp
            Next

            Return True


        Catch ex As Exception
            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
        End Try

' Reached from the invalid-order GoTo and after a caught exception.
catch_処理:
        Return False


    End Function

#End Region

#Region "コマンド実行"
    ''' <summary>
    ''' 処理完了まで待機します。
    ''' </summary>
    Public Function コマンド実行_同期式(ByVal コマンド As String) As Boolean

        ' Returns True once the command exits, whatever its exit code, and its output is read but
        ' discarded. False means only that starting or reading failed.
        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


            Dim objプロセス = New System.Diagnostics.Process()

            ' ComSpec names the command interpreter, so /c lets the command use redirection such
            ' as the > in the serial-number readers.
            objプロセス.StartInfo.FileName = Environment.GetEnvironmentVariable("ComSpec")


            objプロセス.StartInfo.UseShellExecute = False


            objプロセス.StartInfo.RedirectStandardOutput = True


            objプロセス.StartInfo.RedirectStandardInput = False


            objプロセス.StartInfo.CreateNoWindow = True


            objプロセス.StartInfo.Arguments = "/c " + コマンド


            objプロセス.Start()


            ' Reading all output before WaitForExit keeps a full output pipe from blocking the
            ' child while this thread waits for it.
            Dim outStr As String = objプロセス.StandardOutput.ReadToEnd()


            objプロセス.WaitForExit()


            objプロセス.Close()


            Return True

        Catch ex As Exception

            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
            Return False

        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        End Try

    End Function
    ''' <summary>
    ''' 画面上、非同期で処理します。
    ''' </summary>
    Public Function コマンド実行_非同期式(ByVal コマンド As String) As Boolean

        ' Starts the command and returns without waiting for it to finish; output is read line by
        ' line in the background.
        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


            Dim objプロセス = New System.Diagnostics.Process()


            objプロセス.StartInfo.FileName = Environment.GetEnvironmentVariable("ComSpec")


            objプロセス.StartInfo.UseShellExecute = False


            objプロセス.StartInfo.RedirectStandardOutput = True


            objプロセス.StartInfo.RedirectStandardInput = False


            objプロセス.StartInfo.CreateNoWindow = True


            objプロセス.StartInfo.Arguments = "/c " + コマンド


            objプロセス.Start()


            objプロセス.BeginOutputReadLine()


            ' Close frees this Process object and its output pipe once the command has ended, so
            ' the command can write its output to the end.
            objプロセス.EnableRaisingEvents = True
            AddHandler objプロセス.Exited, Sub() objプロセス.Close()
            'キーが押されるまで待機する
            Console.ReadLine()


            Return True


        Catch ex As Exception

            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
            Return False
        Finally

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        End Try


    End Function


#End Region

#Region "パソコン情報取得"


    ''' <summary>
    ''' BIOS_シリアル取得
    ''' </summary>
    Public Function 取得_BIOS_シリアル番号() As String

        ' Runs wmic with its output redirected to BIOS_serialnumber.plc, reads that file back and
        ' deletes it. It then strips the "SerialNumber" header, line breaks and spaces, so
        ' "SerialNumber  \r\nABC123  \r\n" becomes "ABC123". It returns "" on error.
        Try

            Dim シリアル番号 As String = CStr(0)

            Dim 保存先フォルダ As String = System.IO.Directory.GetCurrentDirectory
            Dim コマンド As String = String.Empty
            コマンド = "wmic BIOS get serialnumber > """ & 保存先フォルダ & "\" & "BIOS_serialnumber.plc"""
            コマンド実行_同期式(コマンド)

            Dim 読み込み_PlcFilePath As String = 保存先フォルダ & "\" & "BIOS_serialnumber.plc"
            Dim sr As New System.IO.StreamReader(読み込み_PlcFilePath, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim シリアル取得結果 As String = sr.ReadToEnd()
            sr.Close()

            ' Removed right after reading so the next call starts without a stale file.
            System.IO.File.Delete(読み込み_PlcFilePath)

            Dim パースするもの As String
            パースするもの = シリアル取得結果

            パースするもの = パースするもの.Replace("SerialNumber", "")
            パースするもの = パースするもの.Replace(Environment.NewLine, "")
            パースするもの = パースするもの.Replace(" ", "")

            シリアル番号 = パースするもの

            Return シリアル番号

        Catch ex As Exception

            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
            Return ""

        End Try


    End Function

    ''' <summary>
    ''' OS_シリアル取得
    ''' </summary>
    Public Function 取得_OS_シリアル番号() As String

        ' Same steps as 取得_BIOS_シリアル番号, but queries the OS class and uses OS_serialnumber.plc.
        Try

            Dim シリアル番号 As String = CStr(0)

            Dim 保存先フォルダ As String = System.IO.Directory.GetCurrentDirectory
            Dim コマンド As String = String.Empty
            コマンド = "wmic OS get serialnumber > """ & 保存先フォルダ & "\" & "OS_serialnumber.plc"""
            コマンド実行_同期式(コマンド)

            Dim 読み込み_PlcFilePath As String = 保存先フォルダ & "\" & "OS_serialnumber.plc"
            Dim sr As New System.IO.StreamReader(読み込み_PlcFilePath, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim シリアル取得結果 As String = sr.ReadToEnd()
            sr.Close()

            System.IO.File.Delete(読み込み_PlcFilePath)

            Dim パースするもの As String
            パースするもの = シリアル取得結果

            パースするもの = パースするもの.Replace("SerialNumber", "")
            パースするもの = パースするもの.Replace(Environment.NewLine, "")
            パースするもの = パースするもの.Replace(" ", "")

            シリアル番号 = パースするもの

            Return シリアル番号

        Catch ex As Exception

            If エラーメッセージ有無 = True Then MessageBox.Show("エラー：" & ex.Message)
            Return ""

        End Try


    End Function

#End Region


    ''' <summary>
    ''' ini操作
    ''' </summary>
    Public Class IniFileHandler

        ''' <summary>
        ''' The ANSI Win32 INI reader: it copies at most nSize characters of the value, or lpDefault
        ''' if the key is missing, into lpReturnedString and returns the number of characters
        ''' copied.
        ''' </summary>
        Public Declare Ansi Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" ( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String _
        ) As Integer

        ''' <summary>
        ''' Writes or replaces a key in the INI file and returns nonzero on success.
        ''' </summary>
        Public Declare Ansi Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" ( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String _
        ) As Integer

    End Class

    Public Enum Enum_引数種類
        引数なし = -1
    End Enum

    Public Enum Enum_検索結果
        返却値なし = -1
        返却値あり = 0
    End Enum

End Class
