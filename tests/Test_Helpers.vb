Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a folder of their own, FileZipper.exe started as a child process, Debian's
''' 7z to read what the program made, and the form's Private handlers.
''' </summary>
Module Test_Helpers

    Public ReadOnly CF_EXEのフォルダ As String = Path.GetDirectoryName(GetType(Form_FileZipper).Assembly.Location)

    Public Function 作業フォルダ() As String
        Dim CF_フォルダ As String = Path.Combine(Path.GetTempPath(), "fzp_test_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(CF_フォルダ)
        Return CF_フォルダ
    End Function

    Public Function ファイル作成(ByVal フォルダ As String, ByVal 名前 As String, ByVal 内容 As String) As String
        Dim CF_パス As String = Path.Combine(フォルダ, 名前)
        Directory.CreateDirectory(Path.GetDirectoryName(CF_パス))
        File.WriteAllText(CF_パス, 内容)
        Return CF_パス
    End Function

    ''' <summary>Starts a program with its arguments as they are, and returns it.</summary>
    Public Function 起動(ByVal プログラム As String, ParamArray 引数() As String) As Process
        Dim CF_情報 As New ProcessStartInfo(プログラム) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        CF_情報.Arguments = String.Join(" ", 引数.Select(Function(s) """" & s & """"))
        Return Process.Start(CF_情報)
    End Function

    ''' <summary>Runs FileZipper.exe under Mono, as the README starts it, and waits for it to end.</summary>
    Public Function FileZipper実行(ParamArray 引数() As String) As Integer
        Dim CF_プロセス As Process = 起動("mono", {Path.Combine(CF_EXEのフォルダ, "FileZipper.exe")}.Concat(引数).ToArray())
        CF_プロセス.StandardOutput.ReadToEndAsync()
        If Not CF_プロセス.WaitForExit(60000) Then CF_プロセス.Kill() : CF_プロセス.WaitForExit()
        Return CF_プロセス.ExitCode
    End Function

    ''' <summary>Runs Debian's 7z and returns its exit code and what it printed.</summary>
    Public Function 七z(ParamArray 引数() As String) As Tuple(Of Integer, String)
        Dim CF_プロセス As Process = 起動("7z", 引数)
        CF_プロセス.StandardInput.Close()
        Dim CF_出力 As String = CF_プロセス.StandardOutput.ReadToEnd()
        CF_プロセス.WaitForExit()
        Return Tuple.Create(CF_プロセス.ExitCode, CF_出力)
    End Function

    Public Function 非公開(ByVal 対象 As Object, ByVal 名前 As String, ParamArray 引数() As Object) As Object
        Return GetType(Form_FileZipper).GetMethod(名前, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(対象, 引数)
    End Function

    ''' <summary>The automatic password for a seed, made by the form's own fields and function.</summary>
    Public Function 自動パスワード(ByVal フォーム As Form_FileZipper, ByVal 種 As ULong) As String
        Dim CF_固定追加分 As String = CStr(GetType(Form_FileZipper).GetField("CF_固定追加分", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(フォーム))
        Return CF_固定追加分 & 非公開(フォーム, "種からパスワード生成", 種).ToString()
    End Function

    Public Function ファイル一覧(ByVal フォルダ As String) As String()
        Return Directory.GetFiles(フォルダ, "*", SearchOption.AllDirectories).Select(Function(s) s.Substring(フォルダ.Length + 1)).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>
    ''' Runs an action of the form; each window that it opens meanwhile (a message box, a dialog) is
    ''' handed to 操作, as its user would answer it. Returns the texts of the message boxes.
    ''' </summary>
    Public Function 画面を操作しながら実行(ByVal 処理 As Action, Optional ByVal 操作 As Action(Of Form) = Nothing) As List(Of String)
        Dim CF_メッセージ As New List(Of String)
        Dim CF_タイマー As New Timer With {.Interval = 200}
        AddHandler CF_タイマー.Tick,
            Sub()
                For Each CF_画面 As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    Dim CF_本文 As FieldInfo = CF_画面.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If CF_本文 IsNot Nothing Then
                        CF_メッセージ.Add(CStr(CF_本文.GetValue(CF_画面)))
                        CF_画面.Controls.OfType(Of Button)().First().PerformClick()
                    ElseIf 操作 IsNot Nothing AndAlso CF_画面.Visible Then
                        操作(CF_画面)
                    End If
                Next
            End Sub
        CF_タイマー.Start()
        Try
            処理()
        Finally
            CF_タイマー.Stop()
        End Try
        Return CF_メッセージ
    End Function

End Module
