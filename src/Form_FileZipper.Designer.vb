<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_FileZipper
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_FileZipper))
        Me.BTN_zip形式に圧縮 = New System.Windows.Forms.Button()
        Me.BTN_OFD_変換対象ファイルパス = New System.Windows.Forms.Button()
        Me.TXT_変換対象ファイルパス = New System.Windows.Forms.TextBox()
        Me.BTN_zip形式を解凍 = New System.Windows.Forms.Button()
        Me.TXT_変換対象パスワード = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BTN_zip形式を一括解凍 = New System.Windows.Forms.Button()
        Me.BTN_zip形式に一括圧縮 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CKB_パスワードを自動化 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CKB_ファイルではなくフォルダを圧縮解凍 = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LBL_パスワードキー = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LBL_注意 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'BTN_zip形式に圧縮
        '
        Me.BTN_zip形式に圧縮.BackColor = System.Drawing.Color.Gray
        Me.BTN_zip形式に圧縮.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BTN_zip形式に圧縮.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BTN_zip形式に圧縮.ForeColor = System.Drawing.Color.Red
        Me.BTN_zip形式に圧縮.Location = New System.Drawing.Point(60, 339)
        Me.BTN_zip形式に圧縮.Name = "BTN_zip形式に圧縮"
        Me.BTN_zip形式に圧縮.Size = New System.Drawing.Size(205, 28)
        Me.BTN_zip形式に圧縮.TabIndex = 33
        Me.BTN_zip形式に圧縮.Text = "zip形式に圧縮"
        Me.BTN_zip形式に圧縮.UseVisualStyleBackColor = False
        Me.BTN_zip形式に圧縮.Visible = False
        '
        'BTN_OFD_変換対象ファイルパス
        '
        Me.BTN_OFD_変換対象ファイルパス.BackColor = System.Drawing.Color.Gray
        Me.BTN_OFD_変換対象ファイルパス.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BTN_OFD_変換対象ファイルパス.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BTN_OFD_変換対象ファイルパス.ForeColor = System.Drawing.Color.Red
        Me.BTN_OFD_変換対象ファイルパス.Location = New System.Drawing.Point(447, 113)
        Me.BTN_OFD_変換対象ファイルパス.Name = "BTN_OFD_変換対象ファイルパス"
        Me.BTN_OFD_変換対象ファイルパス.Size = New System.Drawing.Size(30, 30)
        Me.BTN_OFD_変換対象ファイルパス.TabIndex = 32
        Me.BTN_OFD_変換対象ファイルパス.Text = "▼"
        Me.BTN_OFD_変換対象ファイルパス.UseVisualStyleBackColor = False
        Me.BTN_OFD_変換対象ファイルパス.Visible = False
        '
        'TXT_変換対象ファイルパス
        '
        Me.TXT_変換対象ファイルパス.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TXT_変換対象ファイルパス.ForeColor = System.Drawing.Color.Red
        Me.TXT_変換対象ファイルパス.Location = New System.Drawing.Point(136, 117)
        Me.TXT_変換対象ファイルパス.Name = "TXT_変換対象ファイルパス"
        Me.TXT_変換対象ファイルパス.Size = New System.Drawing.Size(310, 23)
        Me.TXT_変換対象ファイルパス.TabIndex = 31
        Me.TXT_変換対象ファイルパス.Visible = False
        '
        'BTN_zip形式を解凍
        '
        Me.BTN_zip形式を解凍.BackColor = System.Drawing.Color.Gray
        Me.BTN_zip形式を解凍.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BTN_zip形式を解凍.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BTN_zip形式を解凍.ForeColor = System.Drawing.Color.Red
        Me.BTN_zip形式を解凍.Location = New System.Drawing.Point(272, 339)
        Me.BTN_zip形式を解凍.Name = "BTN_zip形式を解凍"
        Me.BTN_zip形式を解凍.Size = New System.Drawing.Size(205, 28)
        Me.BTN_zip形式を解凍.TabIndex = 34
        Me.BTN_zip形式を解凍.Text = "zip形式を解凍"
        Me.BTN_zip形式を解凍.UseVisualStyleBackColor = False
        Me.BTN_zip形式を解凍.Visible = False
        '
        'TXT_変換対象パスワード
        '
        Me.TXT_変換対象パスワード.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TXT_変換対象パスワード.ForeColor = System.Drawing.Color.Red
        Me.TXT_変換対象パスワード.Location = New System.Drawing.Point(136, 281)
        Me.TXT_変換対象パスワード.Name = "TXT_変換対象パスワード"
        Me.TXT_変換対象パスワード.Size = New System.Drawing.Size(310, 23)
        Me.TXT_変換対象パスワード.TabIndex = 35
        Me.TXT_変換対象パスワード.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(57, 284)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 16)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "パスワード："
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(7, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 16)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "ファイル / フォルダ："
        Me.Label3.Visible = False
        '
        'BTN_zip形式を一括解凍
        '
        Me.BTN_zip形式を一括解凍.BackColor = System.Drawing.Color.Gray
        Me.BTN_zip形式を一括解凍.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BTN_zip形式を一括解凍.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BTN_zip形式を一括解凍.ForeColor = System.Drawing.Color.Red
        Me.BTN_zip形式を一括解凍.Location = New System.Drawing.Point(272, 402)
        Me.BTN_zip形式を一括解凍.Name = "BTN_zip形式を一括解凍"
        Me.BTN_zip形式を一括解凍.Size = New System.Drawing.Size(205, 28)
        Me.BTN_zip形式を一括解凍.TabIndex = 40
        Me.BTN_zip形式を一括解凍.Text = "zip形式を一括解凍"
        Me.BTN_zip形式を一括解凍.UseVisualStyleBackColor = False
        Me.BTN_zip形式を一括解凍.Visible = False
        '
        'BTN_zip形式に一括圧縮
        '
        Me.BTN_zip形式に一括圧縮.BackColor = System.Drawing.Color.Gray
        Me.BTN_zip形式に一括圧縮.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BTN_zip形式に一括圧縮.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BTN_zip形式に一括圧縮.ForeColor = System.Drawing.Color.Red
        Me.BTN_zip形式に一括圧縮.Location = New System.Drawing.Point(60, 402)
        Me.BTN_zip形式に一括圧縮.Name = "BTN_zip形式に一括圧縮"
        Me.BTN_zip形式に一括圧縮.Size = New System.Drawing.Size(205, 28)
        Me.BTN_zip形式に一括圧縮.TabIndex = 39
        Me.BTN_zip形式に一括圧縮.Text = "zip形式に一括圧縮"
        Me.BTN_zip形式に一括圧縮.UseVisualStyleBackColor = False
        Me.BTN_zip形式に一括圧縮.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(62, 375)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(417, 16)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "以下はFileZipperの同フォルダにあるファイルを一括して処理します"
        Me.Label4.Visible = False
        '
        'CKB_パスワードを自動化
        '
        Me.CKB_パスワードを自動化.AutoSize = True
        Me.CKB_パスワードを自動化.Checked = True
        Me.CKB_パスワードを自動化.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CKB_パスワードを自動化.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CKB_パスワードを自動化.ForeColor = System.Drawing.Color.Red
        Me.CKB_パスワードを自動化.Location = New System.Drawing.Point(136, 313)
        Me.CKB_パスワードを自動化.Name = "CKB_パスワードを自動化"
        Me.CKB_パスワードを自動化.Size = New System.Drawing.Size(149, 20)
        Me.CKB_パスワードを自動化.TabIndex = 42
        Me.CKB_パスワードを自動化.Text = "パスワードを自動化"
        Me.CKB_パスワードを自動化.UseVisualStyleBackColor = True
        Me.CKB_パスワードを自動化.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(62, 438)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(346, 16)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "※一括解凍は特定の名前のファイルのみを処理します"
        Me.Label1.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(133, 178)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(343, 16)
        Me.Label5.TabIndex = 44
        Me.Label5.Text = "※上２項目は単一ファイルを操作する際に指定します"
        Me.Label5.Visible = False
        '
        'CKB_ファイルではなくフォルダを圧縮解凍
        '
        Me.CKB_ファイルではなくフォルダを圧縮解凍.AutoSize = True
        Me.CKB_ファイルではなくフォルダを圧縮解凍.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CKB_ファイルではなくフォルダを圧縮解凍.ForeColor = System.Drawing.Color.Red
        Me.CKB_ファイルではなくフォルダを圧縮解凍.Location = New System.Drawing.Point(136, 150)
        Me.CKB_ファイルではなくフォルダを圧縮解凍.Name = "CKB_ファイルではなくフォルダを圧縮解凍"
        Me.CKB_ファイルではなくフォルダを圧縮解凍.Size = New System.Drawing.Size(252, 20)
        Me.CKB_ファイルではなくフォルダを圧縮解凍.TabIndex = 45
        Me.CKB_ファイルではなくフォルダを圧縮解凍.Text = "ファイルではなくフォルダを圧縮・解凍"
        Me.CKB_ファイルではなくフォルダを圧縮解凍.UseVisualStyleBackColor = True
        Me.CKB_ファイルではなくフォルダを圧縮解凍.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(133, 204)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(352, 16)
        Me.Label6.TabIndex = 46
        Me.Label6.Text = "※圧縮したフォルダをファイルとして解凍するとばらけます"
        Me.Label6.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(7, 229)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(459, 16)
        Me.Label7.TabIndex = 47
        Me.Label7.Text = "※FileZipperはファイルの圧縮・解凍を前提としており、サブフォルダを含む"
        Me.Label7.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(7, 254)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(398, 16)
        Me.Label8.TabIndex = 48
        Me.Label8.Text = " 　フォルダを解凍した場合は、元の階層構造は維持しません。"
        Me.Label8.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.LightGray
        Me.Label9.Location = New System.Drawing.Point(12, 15)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(218, 16)
        Me.Label9.TabIndex = 49
        Me.Label9.Text = "圧縮・解凍するファイル・フォルダを"
        '
        'LBL_パスワードキー
        '
        Me.LBL_パスワードキー.AutoSize = True
        Me.LBL_パスワードキー.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LBL_パスワードキー.ForeColor = System.Drawing.Color.LightGray
        Me.LBL_パスワードキー.Location = New System.Drawing.Point(12, 57)
        Me.LBL_パスワードキー.Name = "LBL_パスワードキー"
        Me.LBL_パスワードキー.Size = New System.Drawing.Size(170, 16)
        Me.LBL_パスワードキー.TabIndex = 51
        Me.LBL_パスワードキー.Text = "パスワードコード：235-235"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.LightGray
        Me.Label10.Location = New System.Drawing.Point(12, 36)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(218, 16)
        Me.Label10.TabIndex = 52
        Me.Label10.Text = "ここにドラッグ＆ドロップしてください"
        '
        'LBL_注意
        '
        Me.LBL_注意.AutoSize = True
        Me.LBL_注意.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LBL_注意.ForeColor = System.Drawing.Color.Red
        Me.LBL_注意.Location = New System.Drawing.Point(12, 79)
        Me.LBL_注意.Name = "LBL_注意"
        Me.LBL_注意.Size = New System.Drawing.Size(246, 16)
        Me.LBL_注意.TabIndex = 53
        Me.LBL_注意.Text = "※zipファイル名は変更しないでください"
        '
        'Form_FileZipper
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(284, 136)
        Me.Controls.Add(Me.LBL_注意)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LBL_パスワードキー)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.CKB_ファイルではなくフォルダを圧縮解凍)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CKB_パスワードを自動化)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.BTN_zip形式を一括解凍)
        Me.Controls.Add(Me.BTN_zip形式に一括圧縮)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TXT_変換対象パスワード)
        Me.Controls.Add(Me.BTN_zip形式を解凍)
        Me.Controls.Add(Me.BTN_zip形式に圧縮)
        Me.Controls.Add(Me.BTN_OFD_変換対象ファイルパス)
        Me.Controls.Add(Me.TXT_変換対象ファイルパス)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_FileZipper"
        Me.Text = "FileZipper"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BTN_zip形式に圧縮 As Button
    Friend WithEvents BTN_OFD_変換対象ファイルパス As Button
    Friend WithEvents TXT_変換対象ファイルパス As TextBox
    Friend WithEvents BTN_zip形式を解凍 As Button
    Friend WithEvents TXT_変換対象パスワード As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents BTN_zip形式を一括解凍 As Button
    Friend WithEvents BTN_zip形式に一括圧縮 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents CKB_パスワードを自動化 As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents CKB_ファイルではなくフォルダを圧縮解凍 As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents LBL_パスワードキー As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents LBL_注意 As Label
End Class
