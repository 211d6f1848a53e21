Option Explicit On

Imports System.IO

Public Class Form_FileZipper


    ''' <summary>
    ''' Positions of the command-line arguments: operation type first, then target path, then
    ''' password.
    ''' </summary>
    Private Enum ENUM_コマンドライン引数
        処理種類 = 0
        対象パス = 1
        パスワード = 2
    End Enum

    ''' <summary>
    ''' Operation codes expected in the first argument. They are compared as the text "1" or "2"
    ''' after conversion with CType.
    ''' </summary>
    Private Enum ENUM_処理種類
        圧縮 = 1
        解凍 = 2

    End Enum

    ''' <summary>
    ''' Helper instances shared by every handler. They supply the error-message flag, the program
    ''' name for message titles, the dialogs, file reading and string-to-ULong conversion.
    ''' </summary>
    Public Class_Standard As New Class_Standard
    Public Class_FileReadWrite As New Class_FileReadWrite
    Public cvt As New Class_Converter
    ''' <summary>
    ''' The output path, input path and password fields are used only by the command-line branch of
    ''' Load. The click handlers declare locals with the same names, which hide these fields.
    ''' </summary>
    Private CF_変換後のファイルパス As String = String.Empty
    Private CF_ファイルパス As String = String.Empty
    ''' <summary>
    ''' Stays 0 until Load reads key.txt. It is added to the time-based value when a seed is built,
    ''' so different key files give different seeds at the same moment.
    ''' </summary>
    Private CF_パスワードキー As ULong = 0
    Private CF_固定追加分 As String = "d92dA*q]p0@C!xsKF?d2<6M<xp+@d_Efs[25Kmc^s=Kd5?D~8"
    Private CF_パスワード As String = String.Empty


    ''' <summary>
    ''' Runs the command-line mode if arguments are given and then ends the process. Otherwise it
    ''' loads the password key and leaves the window open for interactive use.
    ''' </summary>
    Private Sub Form_FileZipper_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            'コマンドライン引数を受信し、その指示に従う為の流れ
            Const CON_コマンドライン引数の数 As Integer = 3
            ' The array always has three slots. Arguments that are not supplied stay Nothing, and
            ' anything beyond the third is ignored.
            Dim コマンドライン引数(CON_コマンドライン引数の数 - 1) As String
            Dim 番号 As Integer = 0
            For Each param_value As String In My.Application.CommandLineArgs
                コマンドライン引数(番号) = param_value
                番号 += 1
                ' Stops copying once the array is full, so a fourth argument never indexes past
                ' the end.
                If 番号 >= CON_コマンドライン引数の数 Then
                    Exit For
                End If
            Next

            ' With no arguments the slot is Nothing, which VB compares as equal to "", so the
            ' program falls through to interactive mode.
            If コマンドライン引数(ENUM_コマンドライン引数.処理種類) <> "" Then

                Select Case コマンドライン引数(ENUM_コマンドライン引数.処理種類)

                    ' For example, "1 C:\a.txt pw" writes C:\a.txt.zip with password pw. The
                    ' automatic password and the _fzp_ naming are not used on this path.
                    Case CType(ENUM_処理種類.圧縮, String) : CF_ファイルパス = コマンドライン引数(ENUM_コマンドライン引数.対象パス)
                        CF_変換後のファイルパス = CF_ファイルパス & ".zip"
                        CF_パスワード = コマンドライン引数(ENUM_コマンドライン引数.パスワード)

                        CompressionInZip(CF_変換後のファイルパス, CF_ファイルパス, CF_パスワード)

                    ' For example, "2 C:\a.txt.zip pw" extracts next to the archive. It goes
                    ' through DeCompressionFromZip, so a non-.zip path just returns False.
                    Case CType(ENUM_処理種類.解凍, String) : CF_ファイルパス = コマンドライン引数(ENUM_コマンドライン引数.対象パス)
                        CF_パスワード = コマンドライン引数(ENUM_コマンドライン引数.パスワード)
                        DeCompressionFromZip(CF_ファイルパス, CF_パスワード)

                    ' An unknown code does nothing. It still reaches End, so any non-empty first
                    ' argument ends the application without showing the form.
                    Case Else

                End Select

                End

            End If

            'パスワードキー読み込み
            Dim CF_このEXEがある場所 = System.Reflection.Assembly.GetExecutingAssembly().Location '自分がいる場所
            ' The key file is looked up beside the executable, not in the current directory.
            Dim CF_このEXEがあるフォルダ = System.IO.Path.GetDirectoryName(CF_このEXEがある場所) ' このexeの入っているフォルダを取得
            Dim CF_パスワードキーファイルの場所 As String = CF_このEXEがあるフォルダ & "\key.txt" 'キーファイルの場所を指定
            ' The text read from key.txt is converted to ULong. The value shown in the label is
            ' the same one added to every seed in this session.
            Dim CF_キーとして読み込んだもの As String = Me.Class_FileReadWrite.ファイル読み込み(CF_パスワードキーファイルの場所)

            'パスワードキー設定
            CF_パスワードキー = cvt.型変換_toULng(CF_キーとして読み込んだもの)
            LBL_パスワードキー.Text = "(キー：" & CStr(CF_パスワードキー) & ")"


            ' Keeps the window from being resized by the user.
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle


        Catch ex As Exception
            ' Every handler in this form reports exceptions only when the shared flag allows it.
            ' Otherwise failures are silent.
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try

    End Sub

#Region "◆　マウスイベント"

    ''' <summary>
    ''' Shared hover handler for all five buttons. It turns the button under the pointer white,
    ''' picking it by the sender's Name through late binding.
    ''' </summary>
    Private Sub BTN_MouseEnter(sender As Object, e As EventArgs) Handles BTN_OFD_変換対象ファイルパス.MouseEnter _
                                                                         , BTN_zip形式に圧縮.MouseEnter _
                                                                         , BTN_zip形式を解凍.MouseEnter _
                                                                         , BTN_zip形式に一括圧縮.MouseEnter _
                                                                         , BTN_zip形式を一括解凍.MouseEnter
        Try

            ' Guards the late-bound sender.name access against a missing sender.
            If sender Is Nothing Then Exit Sub

            Select Case sender.name

                Case BTN_OFD_変換対象ファイルパス.Name : BTN_OFD_変換対象ファイルパス.BackColor = Color.White
                Case BTN_zip形式に圧縮.Name : BTN_zip形式に圧縮.BackColor = Color.White
                Case BTN_zip形式を解凍.Name : BTN_zip形式を解凍.BackColor = Color.White
                Case BTN_zip形式に一括圧縮.Name : BTN_zip形式に一括圧縮.BackColor = Color.White
                Case BTN_zip形式を一括解凍.Name : BTN_zip形式を一括解凍.BackColor = Color.White
            End Select

        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Counterpart of the hover handler: it sets the button back to gray when the pointer leaves.
    ''' </summary>
    Private Sub BTN_MouseLeave(sender As Object, e As EventArgs) Handles BTN_OFD_変換対象ファイルパス.MouseLeave _
                                                                         , BTN_zip形式に圧縮.MouseLeave _
                                                                         , BTN_zip形式を解凍.MouseLeave _
                                                                         , BTN_zip形式に一括圧縮.MouseLeave _
                                                                         , BTN_zip形式を一括解凍.MouseLeave
        Try

            If sender Is Nothing Then Exit Sub

            Select Case sender.name

                Case BTN_OFD_変換対象ファイルパス.Name : BTN_OFD_変換対象ファイルパス.BackColor = Color.Gray
                Case BTN_zip形式に圧縮.Name : BTN_zip形式に圧縮.BackColor = Color.Gray
                Case BTN_zip形式を解凍.Name : BTN_zip形式を解凍.BackColor = Color.Gray
                Case BTN_zip形式に一括圧縮.Name : BTN_zip形式に一括圧縮.BackColor = Color.Gray
                Case BTN_zip形式を一括解凍.Name : BTN_zip形式を一括解凍.BackColor = Color.Gray
            End Select

        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' The checkbox decides whether a file dialog or a folder dialog opens. Both start in the
    ''' current directory.
    ''' </summary>
    Private Sub BTN_OFD_変換対象ファイルパス_Click(sender As Object, e As EventArgs) Handles BTN_OFD_変換対象ファイルパス.Click
        Try

            Dim CF_初期のフォルダ As String = System.IO.Directory.GetCurrentDirectory()
            Dim CF_選択されたフォルダ As String = String.Empty

            If CKB_ファイルではなくフォルダを圧縮解凍.Checked = False Then

                CF_選択されたフォルダ = Me.Class_Standard.オープンファイルダイアログ展開(Me, CF_初期のフォルダ)

            Else

                CF_選択されたフォルダ = Me.Class_Standard.フォルダブラウザダイアログ展開(Me, CF_初期のフォルダ)

            End If

            ' An empty result is taken as a cancel, so the existing text box value is kept.
            If CF_選択されたフォルダ = "" Then Exit Sub
            TXT_変換対象ファイルパス.Text = CF_選択されたフォルダ

        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Setting the effect to Copy is what lets DragDrop fire for file drops. Any other data is
    ''' refused.
    ''' </summary>
    Private Sub Form_FileZipper_DragEnter(sender As Object, e As DragEventArgs) Handles MyBase.DragEnter
        Try
            'ドラッグの有無を探る
            If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
                'ドラッグがあればコピーをする
                e.Effect = DragDropEffects.Copy
            Else
                'ドラッグでなければ何もしない
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each dropped path is routed by extension: .zip goes to the decompress handler, everything
    ''' else to the compress handler. Each call may show its own message boxes.
    ''' </summary>
    Private Sub Form_FileZipper_DragDrop(sender As Object, e As DragEventArgs) Handles MyBase.DragDrop
        Try
            'ドラッグされているすべてのファイル名を取得
            Dim CF_ファイルパス() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop, False), String())

            '順にファイルを処理
            For i As Integer = 0 To CF_ファイルパス.Length - 1
                ' The handlers read their input from the text boxes, so each path is written there
                ' before the handler is called.
                Dim CF_拡張子 As String = System.IO.Path.GetExtension(CF_ファイルパス(i))
                If CF_拡張子.ToLower = ".zip" Then
                    Me.TXT_変換対象ファイルパス.Text = CF_ファイルパス(i)
                    ' The password box is cleared so dropped files never use a manually typed
                    ' password. If the auto-password checkbox is on, the handler derives one
                    ' anyway.
                    TXT_変換対象パスワード.Text = String.Empty
                    BTN_zip形式を解凍_Click(sender, e)
                Else
                    Me.TXT_変換対象ファイルパス.Text = CF_ファイルパス(i)
                    TXT_変換対象パスワード.Text = String.Empty
                    BTN_zip形式に圧縮_Click(sender, e)
                End If
            Next
        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the output path and password, then delegates to CompressionInZip and shows an error
    ''' when it returns False.
    ''' </summary>
    Private Sub BTN_zip形式に圧縮_Click(sender As Object, e As EventArgs) Handles BTN_zip形式に圧縮.Click
        Try


            Dim CF_変換対象ファイルパス As String = TXT_変換対象ファイルパス.Text
            Dim CF_変換対象パスワード As String = TXT_変換対象パスワード.Text
            ' The default output name is the full input name plus .zip, so report.txt becomes
            ' report.txt.zip.
            Dim CF_変換後のファイルパス As String = CF_変換対象ファイルパス & ".zip"

            ' In auto mode a new seed is made from the current time and the key. The password is
            ' the fixed prefix plus the decimal text of the number derived from that seed.
            If CKB_パスワードを自動化.Checked = True Then
                Dim CF_パスワードの種番号 As ULong = パスワードの種を生成(CF_パスワードキー)
                Dim CF_パスワード種からの生成 As String = 種からパスワード生成(CF_パスワードの種番号).ToString
                CF_変換対象パスワード = CF_固定追加分 & CF_パスワード種からの生成
                ' The seed is put into the file name so decompression can rebuild the password.
                ' For example, seed 1234 gives report.txt_fzp_1234.zip.
                CF_変換後のファイルパス = CF_変換対象ファイルパス & "_fzp_" & CF_パスワードの種番号.ToString & ".zip"

            End If

            ' This path has no empty-path check. A .zip input is rejected inside CompressionInZip,
            ' and both cases end in this error message.
            If CompressionInZip(CF_変換後のファイルパス, CF_変換対象ファイルパス, CF_変換対象パスワード) = False Then
                System.Windows.Forms.MessageBox.Show("ファイルをzip形式に圧縮できませんでした。",
                                                         Me.Class_Standard.PG名,
                                                         MessageBoxButtons.OK,
                                                         MessageBoxIcon.Error,
                                                         MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks the path, rebuilds the automatic password from the file name when auto mode is on,
    ''' and then extracts the archive.
    ''' </summary>
    Private Sub BTN_zip形式を解凍_Click(sender As Object, e As EventArgs) Handles BTN_zip形式を解凍.Click
        Try
            Dim CF_変換対象ファイルパス As String = TXT_変換対象ファイルパス.Text
            Dim CF_変換対象パスワード As String = TXT_変換対象パスワード.Text

            If CF_変換対象ファイルパス = "" Then
                System.Windows.Forms.MessageBox.Show("変換するファイルを指定してください。",
                                                         Me.Class_Standard.PG名,
                                                         MessageBoxButtons.OK,
                                                         MessageBoxIcon.Error,
                                                         MessageBoxDefaultButton.Button1)
                Exit Sub

            ElseIf System.IO.File.Exists(CF_変換対象ファイルパス) = False Then
                System.Windows.Forms.MessageBox.Show("指定されたファイルは存在しません。",
                                                         Me.Class_Standard.PG名,
                                                         MessageBoxButtons.OK,
                                                         MessageBoxIcon.Error,
                                                         MessageBoxDefaultButton.Button1)
                Exit Sub

            End If

            ' In auto mode the typed password is ignored and replaced by the derived one.
            If CKB_パスワードを自動化.Checked = True Then
                Dim CF_対象ファイル名の拡張子を除いた物 As String = System.IO.Path.GetFileNameWithoutExtension(CF_変換対象ファイルパス)

                ' A length of 9 is "_fzp_" plus four characters. For report.txt_fzp_1234 the last
                ' four characters, "1234", are read as the seed. The match is not anchored, so
                ' only the last four characters are used.
                If CF_対象ファイル名の拡張子を除いた物.Contains("_fzp_") _
                    And CF_対象ファイル名の拡張子を除いた物.Length >= 9 Then
                    Dim CF_パスワードの種番号 As ULong = Me.cvt.型変換_toULng(CF_対象ファイル名の拡張子を除いた物.Substring(CF_対象ファイル名の拡張子を除いた物.Length - 4, 4))
                    Dim CF_パスワード種からの生成 As String = 種からパスワード生成(CF_パスワードの種番号).ToString
                    CF_変換対象パスワード = CF_固定追加分 & CF_パスワード種からの生成

                Else
                    ' In auto mode, an archive whose name lacks the marker cannot be opened here,
                    ' and this path stops before any extraction attempt.
                    System.Windows.Forms.MessageBox.Show("該当のファイルは、FileZipperによる、自動的なパスワードを付加した圧縮ではないため、自動化による解凍はできません。",
                                                         Me.Class_Standard.PG名,
                                                         MessageBoxButtons.OK,
                                                         MessageBoxIcon.Error,
                                                         MessageBoxDefaultButton.Button1)
                    Exit Sub


                End If

            End If

            If DeCompressionFromZip(CF_変換対象ファイルパス, CF_変換対象パスワード) = False Then
                System.Windows.Forms.MessageBox.Show("解凍に失敗しました。",
                                                         Me.Class_Standard.PG名,
                                                         MessageBoxButtons.OK,
                                                         MessageBoxIcon.Error,
                                                         MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Compresses every non-.zip file under the current directory, including subfolders, and
    ''' reports how many of the counted targets succeeded.
    ''' </summary>
    Private Sub BTN_zip形式に一括圧縮_Click(sender As Object, e As EventArgs) Handles BTN_zip形式に一括圧縮.Click
        Try

            ' The typed password is the default for every file. In auto mode it is overwritten on
            ' each pass, so every file gets its own seed and password.
            Dim CF_変換対象パスワード As String = TXT_変換対象パスワード.Text

            ' The scan uses the current directory, which may differ from the folder holding the
            ' executable and key.txt.
            Dim CF_FileZipperのフォルダにあるファイル一覧 As String() = System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory(),
                                                                                                "*", System.IO.SearchOption.AllDirectories)

            Dim CF_対象件数 As Integer = 0
            Dim CF_処理件数 As Integer = 0

            For i As Integer = 0 To CF_FileZipperのフォルダにあるファイル一覧.Length - 1

                Dim CF_拡張子 As String = System.IO.Path.GetExtension(CF_FileZipperのフォルダにあるファイル一覧(i))

                ' Existing .zip files are excluded, so archives made by an earlier run are not
                ' compressed again.
                If CF_拡張子.ToLower <> ".zip" Then
                    ' The target count goes up before the program's own files are skipped. Those
                    ' skipped files therefore appear in the first number of the summary but never
                    ' in the second.
                    CF_対象件数 += 1
                    Dim CF_変換後のファイルパス As String = CF_FileZipperのフォルダにあるファイル一覧(i) & ".zip"

                    If CKB_パスワードを自動化.Checked = True Then
                        Dim CF_パスワードの種番号 As ULong = パスワードの種を生成(CF_パスワードキー)
                        Dim CF_パスワード種からの生成 As String = 種からパスワード生成(CF_パスワードの種番号).ToString
                        CF_変換対象パスワード = CF_固定追加分 & CF_パスワード種からの生成
                        CF_変換後のファイルパス = CF_FileZipperのフォルダにあるファイル一覧(i) & "_fzp_" & CF_パスワードの種番号.ToString & ".zip"

                    End If

                    ' These skips compare the exact file name.
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)) = "FileZipper.exe" Then Continue For
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)) = "FileZipper.exe.config" Then Continue For
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)) = "FileZipper.pdb" Then Continue For
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)) = "FileZipper.xml" Then Continue For
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)) = "7-zip32.dll" Then Continue For

                    ' Failures are not reported per file; they only show up as the gap between the
                    ' two counts.
                    If CompressionInZip(CF_変換後のファイルパス, CF_FileZipperのフォルダにあるファイル一覧(i), CF_変換対象パスワード) Then
                        CF_処理件数 += 1
                    Else

                    End If


                End If

            Next


            ' For example, 10 targets with 8 successes reads as 10件中8件.
            System.Windows.Forms.MessageBox.Show(CStr(CF_対象件数) & "件中" & CStr(CF_処理件数) & "件のファイルを圧縮しました。",
                                                         Me.Class_Standard.PG名,
                                                         MessageBoxButtons.OK,
                                                         MessageBoxIcon.Information,
                                                         MessageBoxDefaultButton.Button1)


        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Extracts every .zip under the current directory, including subfolders, next to each archive,
    ''' then reports how many of the counted archives succeeded.
    ''' </summary>
    Private Sub BTN_zip形式を一括解凍_Click(sender As Object, e As EventArgs) Handles BTN_zip形式を一括解凍.Click
        Try

            Dim CF_変換対象パスワード As String = TXT_変換対象パスワード.Text

            Dim CF_FileZipperのフォルダにあるファイル一覧 As String() = System.IO.Directory.GetFiles(System.IO.Directory.GetCurrentDirectory(),
                                                                                                "*", System.IO.SearchOption.AllDirectories)

            Dim CF_対象件数 As Integer = 0
            Dim CF_処理件数 As Integer = 0

            For i As Integer = 0 To CF_FileZipperのフォルダにあるファイル一覧.Length - 1

                Dim 拡張子 As String = System.IO.Path.GetExtension(CF_FileZipperのフォルダにあるファイル一覧(i))

                If 拡張子.ToLower = ".zip" Then
                    CF_対象件数 += 1

                    ' In auto mode each archive's password is rebuilt from its own name. The rule
                    ' is the same as in the single-file decompress handler.
                    If CKB_パスワードを自動化.Checked = True Then
                        Dim CF_対象ファイル名の拡張子を除いた物 As String = System.IO.Path.GetFileNameWithoutExtension(CF_FileZipperのフォルダにあるファイル一覧(i))

                        If CF_対象ファイル名の拡張子を除いた物.Contains("_fzp_") _
                            And CF_対象ファイル名の拡張子を除いた物.Length >= 9 Then
                            Dim CF_パスワードの種番号 As ULong = Me.cvt.型変換_toULng(CF_対象ファイル名の拡張子を除いた物.Substring(CF_対象ファイル名の拡張子を除いた物.Length - 4, 4))
                            Dim CF_パスワード種からの生成 As String = 種からパスワード生成(CF_パスワードの種番号).ToString
                            CF_変換対象パスワード = CF_固定追加分 & CF_パスワード種からの生成

                        Else
                            ' Archives without the marker are skipped silently. They stay in the
                            ' target count but never in the processed count.
                            Continue For
                        End If

                    End If


                    ' Unlike the compress loop, these checks use Contains on the archive name. For
                    ' example, FileZipper.exe_fzp_1234.zip is skipped.
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)).Contains("FileZipper.exe") Then Continue For
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)).Contains("FileZipper.exe.config") Then Continue For
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)).Contains("FileZipper.pdb") Then Continue For
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)).Contains("FileZipper.xml") Then Continue For
                    If System.IO.Path.GetFileName(CF_FileZipperのフォルダにあるファイル一覧(i)).Contains("7-zip32.dll") Then Continue For


                    ' Each archive is extracted into its own folder. A wrong password or a damaged
                    ' archive is counted only as unprocessed.
                    If DeCompressionFromZip(CF_FileZipperのフォルダにあるファイル一覧(i), CF_変換対象パスワード) Then
                        CF_処理件数 += 1
                    Else

                    End If


                End If

            Next

            ' The summary uses the same target-versus-processed format as the bulk compress
            ' handler.
            System.Windows.Forms.MessageBox.Show(CStr(CF_対象件数) & "件中" & CStr(CF_処理件数) & "件のファイルを解凍しました。",
                                                         Me.Class_Standard.PG名,
                                                         MessageBoxButtons.OK,
                                                         MessageBoxIcon.Information,
                                                         MessageBoxDefaultButton.Button1)


        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when SevenZip.Compress7Z reports success. Inputs already ending in .zip,
    ''' in any letter case, are refused with False, and exceptions also return False after the
    ''' optional message.
    ''' </summary>
    Private Function CompressionInZip(ByVal 変換後のファイルパス As String, ByVal ファイルパス As String,
                                      ByVal パスワード As String) As Boolean
        Try

            Dim 拡張子 As String = System.IO.Path.GetExtension(ファイルパス)

            If 拡張子.ToLower <> ".zip" Then

                ' The output path, input path and password are passed through unchanged. The
                ' remaining arguments are the same fixed values for every call in this form.
                If SevenZip.Compress7Z(変換後のファイルパス, ファイルパス, "", パスワード, False, True, SevenZip.SevinZipType.通常) Then
                    Return True
                Else

                    Return False
                End If

            Else

                Return False

            End If

        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns False for any path not ending in .zip, for a failed extraction, or on an exception.
    ''' Only a successful SevenZip.deCompress7Z call gives True.
    ''' </summary>
    Private Function DeCompressionFromZip(ByVal ファイルパス As String, ByVal パスワード As String) As Boolean
        Try

            Dim 拡張子 As String = System.IO.Path.GetExtension(ファイルパス)

            If 拡張子.ToLower = ".zip" Then
                ' The path is resolved to a full path before its folder is taken. A bare file name
                ' then still gives a real directory to extract into.
                Dim CF_解凍した先のフォルダパス As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(ファイルパス))

                If SevenZip.deCompress7Z(ファイルパス, CF_解凍した先のフォルダパス, パスワード) Then
                    Return True
                Else
                    Return False
                End If

            Else

                Return False

            End If

        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If

            Return False
        End Try

    End Function

#Region "◆　パスワードを自動化する際の処理"

    ''' <summary>
    ''' Builds the seed that is embedded in automatic archive names. It starts from the clock, adds
    ''' the key, and passes the result through Class_Standard.桁調整and乱数化 three times with fixed
    ''' argument pairs.
    ''' </summary>
    Private Function パスワードの種を生成(ByVal 調整 As ULong) As ULong
        Try

            ' The "mmHHddMM" format gives minutes, 24-hour hour, day and month. A leading zero is
            ' dropped on conversion, so "05142307" becomes 5142307.
            Dim CF_現在のパスワード種 As ULong = Me.cvt.型変換_toULng(Format(Now(), "mmHHddMM"))
            ' ULong addition is overflow-checked by default in VB. A very large key would throw
            ' here and make the function return 0.
            CF_現在のパスワード種 = CF_現在のパスワード種 + 調整
            CF_現在のパスワード種 = Me.Class_Standard.桁調整and乱数化(CF_現在のパスワード種, 4, 2)
            CF_現在のパスワード種 = Me.Class_Standard.桁調整and乱数化(CF_現在のパスワード種, 8, 3)
            CF_現在のパスワード種 = Me.Class_Standard.桁調整and乱数化(CF_現在のパスワード種, 4, 5)

            Return CF_現在のパスワード種

        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If

            ' A failure gives seed 0. The caller still builds a password and a _fzp_0 file name
            ' from it.
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Turns a seed into the number whose decimal text, after the fixed prefix, is the archive
    ''' password. Compression calls it with a fresh seed and decompression calls it with the seed
    ''' parsed from the file name.
    ''' </summary>
    Private Function 種からパスワード生成(ByVal 種 As ULong) As ULong
        Try

            Dim CF_パスワード種 As ULong = 種
            ' The argument pairs differ from those used in seed generation. Changing any pair
            ' changes every password, and archives made before the change would no longer match.
            CF_パスワード種 = Me.Class_Standard.桁調整and乱数化(CF_パスワード種, 8, 2)
            CF_パスワード種 = Me.Class_Standard.桁調整and乱数化(CF_パスワード種, 4, 3)
            CF_パスワード種 = Me.Class_Standard.桁調整and乱数化(CF_パスワード種, 8, 5)

            Return CF_パスワード種

        Catch ex As Exception
            If Me.Class_Standard.エラーメッセージ有無 Then
                System.Windows.Forms.MessageBox.Show("エラー：" & ex.Message)
            End If

            ' On failure the password number is 0, so the password becomes the fixed prefix
            ' followed by "0".
            Return 0
        End Try
    End Function

#End Region

End Class
