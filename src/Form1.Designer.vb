Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Combo1 As System.Windows.Forms.ComboBox
    Friend WithEvents Date1 As GrapeCity.Win.Input.Date
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Date2 As GrapeCity.Win.Input.Date
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    '
    ' NOTE: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイナを使って変更してください。  
    ' コード エディタでは変更しないでください。
    '
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Combo1 = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Date1 = New GrapeCity.Win.Input.Date
        Me.Label4 = New System.Windows.Forms.Label
        Me.Date2 = New GrapeCity.Win.Input.Date
        Me.Label5 = New System.Windows.Forms.Label
        CType(Me.Date1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Date2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(58, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(158, 88)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "ダウンロードファイルをデータに変換します。作業前にバックアップを作成してください"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(72, 320)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(134, 32)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "実　行"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(32, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(118, 24)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "対象テーブル"
        Me.Label2.Visible = False
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.Color.White
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Combo1.Location = New System.Drawing.Point(102, 168)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(184, 21)
        Me.Combo1.TabIndex = 26
        Me.Combo1.Tag = "31"
        Me.Combo1.Visible = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(32, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 24)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "対象期間"
        Me.Label3.Visible = False
        '
        'Date1
        '
        Me.Date1.BackColor = System.Drawing.Color.White
        Me.Date1.DisplayFormat = New GrapeCity.Win.Input.DateDisplayFormat("gggee年MM月dd日", "", "")
        Me.Date1.DropDownCalendar.Font = CType(New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte)), System.Drawing.Font)
        Me.Date1.DropDownCalendar.HeaderFormat = "ggg e年 MM月"
        Me.Date1.DropDownCalendar.Size = New System.Drawing.Size(186, 197)
        Me.Date1.Font = CType(New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte)), System.Drawing.Font)
        Me.Date1.Format = New GrapeCity.Win.Input.DateFormat("gggee年MM月dd日", "", "")
        Me.Date1.HighlightText = CType(1, GrapeCity.Win.Input.HighlightText)
        Me.Date1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Date1.Location = New System.Drawing.Point(16, 224)
        Me.Date1.Name = "Date1"
        Me.Date1.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection
        Me.Date1.Size = New System.Drawing.Size(152, 23)
        Me.Date1.Spin = New GrapeCity.Win.Input.Spin(0, 1, True, False, CType(0, GrapeCity.Win.Input.ButtonPosition), False, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.Date1.TabIndex = 28
        Me.Date1.Tag = "34"
        Me.Date1.Value = Nothing
        Me.Date1.Visible = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(178, 228)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 16)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "～"
        Me.Label4.Visible = False
        '
        'Date2
        '
        Me.Date2.BackColor = System.Drawing.Color.White
        Me.Date2.DisplayFormat = New GrapeCity.Win.Input.DateDisplayFormat("gggee年MM月dd日", "", "")
        Me.Date2.DropDownCalendar.Font = CType(New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte)), System.Drawing.Font)
        Me.Date2.DropDownCalendar.HeaderFormat = "ggg e年 MM月"
        Me.Date2.DropDownCalendar.Size = New System.Drawing.Size(186, 197)
        Me.Date2.Font = CType(New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte)), System.Drawing.Font)
        Me.Date2.Format = New GrapeCity.Win.Input.DateFormat("gggee年MM月dd日", "", "")
        Me.Date2.HighlightText = CType(1, GrapeCity.Win.Input.HighlightText)
        Me.Date2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Date2.Location = New System.Drawing.Point(104, 256)
        Me.Date2.Name = "Date2"
        Me.Date2.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection
        Me.Date2.Size = New System.Drawing.Size(152, 23)
        Me.Date2.Spin = New GrapeCity.Win.Input.Spin(0, 1, True, False, CType(0, GrapeCity.Win.Input.ButtonPosition), False, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.Date2.TabIndex = 28
        Me.Date2.Tag = "34"
        Me.Date2.Value = Nothing
        Me.Date2.Visible = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(76, 292)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(130, 16)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "～"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(320, 430)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Date1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Date2)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "住所マスタ差し替え2010/04/26"
        CType(Me.Date1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Date2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
