<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 引当金入力
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents tx_3 As System.Windows.Forms.TextBox
    Friend WithEvents tx_4 As System.Windows.Forms.TextBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tx_3 = New System.Windows.Forms.TextBox
        Me.tx_4 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "繰延維持補修引当金"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "不足維持補修引当金"
        '
        'tx_3
        '
        Me.tx_3.Location = New System.Drawing.Point(184, 16)
        Me.tx_3.Name = "tx_3"
        Me.tx_3.Size = New System.Drawing.Size(112, 19)
        Me.tx_3.TabIndex = 2
        Me.tx_3.Text = "0"
        '
        'tx_4
        '
        Me.tx_4.Location = New System.Drawing.Point(184, 48)
        Me.tx_4.Name = "tx_4"
        Me.tx_4.Size = New System.Drawing.Size(112, 19)
        Me.tx_4.TabIndex = 3
        Me.tx_4.Text = "0"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(48, 88)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "確定"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(176, 88)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "キャンセル"
        '
        '引当金入力
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(320, 134)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.tx_4)
        Me.Controls.Add(Me.tx_3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "引当金入力"
        Me.Text = "引当金入力"
        Me.ResumeLayout(False)

    End Sub

End Class
