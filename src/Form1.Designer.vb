Partial Class Form1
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使用して変更しないでください。
    Friend WithEvents bt_1 As System.Windows.Forms.Button
    Friend WithEvents bt_2 As System.Windows.Forms.Button
    Friend WithEvents bt_3 As System.Windows.Forms.Button
    Friend WithEvents rb_1 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bt_out As System.Windows.Forms.Button
    Friend WithEvents dg As System.Windows.Forms.DataGrid
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bt_1 = New System.Windows.Forms.Button
        Me.bt_2 = New System.Windows.Forms.Button
        Me.bt_3 = New System.Windows.Forms.Button
        Me.dg = New System.Windows.Forms.DataGrid
        Me.rb_1 = New System.Windows.Forms.RadioButton
        Me.rb_2 = New System.Windows.Forms.RadioButton
        Me.rb_3 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.bt_out = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bt_1
        '
        Me.bt_1.Location = New System.Drawing.Point(0, 0)
        Me.bt_1.Name = "bt_1"
        Me.bt_1.Size = New System.Drawing.Size(160, 32)
        Me.bt_1.TabIndex = 0
        Me.bt_1.Text = "Step1 費用情報読込"
        '
        'bt_2
        '
        Me.bt_2.Location = New System.Drawing.Point(160, 0)
        Me.bt_2.Name = "bt_2"
        Me.bt_2.Size = New System.Drawing.Size(160, 32)
        Me.bt_2.TabIndex = 1
        Me.bt_2.Text = "Step2 部材分布情報読込"
        '
        'bt_3
        '
        Me.bt_3.Location = New System.Drawing.Point(320, 0)
        Me.bt_3.Name = "bt_3"
        Me.bt_3.Size = New System.Drawing.Size(160, 32)
        Me.bt_3.TabIndex = 2
        Me.bt_3.Text = "Step3 計算開始"
        '
        'dg
        '
        Me.dg.DataMember = ""
        Me.dg.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dg.Location = New System.Drawing.Point(0, 32)
        Me.dg.Name = "dg"
        Me.dg.Size = New System.Drawing.Size(480, 296)
        Me.dg.TabIndex = 3
        '
        'rb_1
        '
        Me.rb_1.Checked = True
        Me.rb_1.Location = New System.Drawing.Point(16, 24)
        Me.rb_1.Name = "rb_1"
        Me.rb_1.Size = New System.Drawing.Size(80, 24)
        Me.rb_1.TabIndex = 4
        Me.rb_1.TabStop = True
        Me.rb_1.Text = "費用情報"
        '
        'rb_2
        '
        Me.rb_2.Location = New System.Drawing.Point(140, 24)
        Me.rb_2.Name = "rb_2"
        Me.rb_2.Size = New System.Drawing.Size(80, 24)
        Me.rb_2.TabIndex = 5
        Me.rb_2.Text = "部材分布"
        '
        'rb_3
        '
        Me.rb_3.Location = New System.Drawing.Point(264, 24)
        Me.rb_3.Name = "rb_3"
        Me.rb_3.Size = New System.Drawing.Size(80, 24)
        Me.rb_3.TabIndex = 6
        Me.rb_3.Text = "会計情報"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.bt_out)
        Me.GroupBox1.Controls.Add(Me.rb_1)
        Me.GroupBox1.Controls.Add(Me.rb_2)
        Me.GroupBox1.Controls.Add(Me.rb_3)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 336)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 56)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "表示"
        '
        'bt_out
        '
        Me.bt_out.Location = New System.Drawing.Point(344, 24)
        Me.bt_out.Name = "bt_out"
        Me.bt_out.Size = New System.Drawing.Size(72, 24)
        Me.bt_out.TabIndex = 7
        Me.bt_out.Text = "出力"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(480, 414)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.dg)
        Me.Controls.Add(Me.bt_3)
        Me.Controls.Add(Me.bt_2)
        Me.Controls.Add(Me.bt_1)
        Me.Name = "Form1"
        Me.Text = "会計情報記録ソフト"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
