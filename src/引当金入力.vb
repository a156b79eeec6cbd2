Public Class 引当金入力
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' 確定せず閉じる
        Me.Close()
    End Sub

    ''' <summary>
    ''' Empty or non-numeric text is refused and the form stays open; decimals round to even, so
    ''' "2.5" stores 2.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not IsNumeric(tx_3.Text) Or Not IsNumeric(tx_4.Text) Then
            MessageBox.Show("数値を入力してください。", "引当金入力")
            Exit Sub
        End If

        ' 引当金を確定
        Form1.会計情報(3) = CLng(tx_3.Text)    ' 繰延維持補修引当金
        Form1.会計情報(4) = CLng(tx_4.Text)    ' 不足維持補修引当金
        Me.Close()
    End Sub
End Class
