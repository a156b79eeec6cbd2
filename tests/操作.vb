Imports System.IO
Imports Recording_Account

' テストの共通部分: Form1 を表示してボタンを押し、開いたモーダルダイアログにタイマーで応答する
Friend Module 操作
    ''' <summary>
    ''' Responses are used in order, one per modal dialog that the timer finds.
    ''' </summary>
    Private ReadOnly 応答列 As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' A Windows Forms timer ticks through the message loop, and a modal dialog runs its own loop,
    ''' so ticks still arrive while PerformClick is blocked inside ShowDialog.
    ''' </summary>
    Private WithEvents タイマー As New Timer With {.Interval = 100}
    ''' <summary>
    ''' Holds the dialog last answered, so a dialog still open on the next tick, while its
    ''' BeginInvoke is pending, is not answered twice.
    ''' </summary>
    Private 応答済 As Form
    Private 予期せぬダイアログ As String

    ' 例の入力ブック
    Friend ReadOnly 費用ブック As String = ブック("部材名 健全度 補修工法 補修単価 費用 回復水準", _
        "床版 1 点検 0 120 1/床版 2 表面被覆 40 30 1/床版 3 断面修復 150 90 1/床版 4 打替え 600 600 1/" & _
        "支承 1 点検 0 50 1/支承 2 防錆 20 25 1/支承 3 取替え 300 300 2")
    Friend ReadOnly 分布ブック As String = ブック("部材名 健全度 期首 期末対象 期末実施", _
        "床版 1 10 0 0/床版 2 6 4 2/床版 3 3 3 1/床版 4 1 1 0/支承 1 8 0 0/支承 2 4 2 1/支承 3 2 2 1")

    ' 行を "/"、値を空白で区切った表を、DataModule で Sheet1 に書いた .xls にする
    Private Function ブック(ByVal 列 As String, ByVal 行 As String) As String
        Dim dt As New DataTable
        Dim 名前 As String
        For Each 名前 In 列.Split(" "c)
            dt.Columns.Add(名前, GetType(Object))
        Next
        For Each 名前 In 行.Split("/"c)
            dt.Rows.Add(名前.Split(" "c).Select(Function(v) If(IsNumeric(v), CObj(CDbl(v)), v)).ToArray)
        Next
        名前 = 新しいファイル()
        DataModule.xls_from_table_adding_sheet(名前, New DataTable() {dt}, New String() {"Sheet1"}, 1)
        Return 名前
    End Function

    Friend Function 新しいファイル() As String
        Return Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".xls")
    End Function

    ' 名前だけ .xls で、ブックとして読めないファイル
    Friend Function 壊れたブック() As String
        Dim 名前 As String = 新しいファイル()
        File.WriteAllText(名前, "ブックではない")
        Return 名前
    End Function

    ' 開くダイアログへの応答を順に積んでからボタンを押し、応答がすべて使われたことを確かめる
    Friend Sub 押す(ByVal bt As Button, ByVal ParamArray 応答() As Action(Of Form))
        Dim a As Action(Of Form)
        応答列.Clear()
        予期せぬダイアログ = Nothing
        応答済 = Nothing
        For Each a In 応答
            応答列.Enqueue(a)
        Next
        タイマー.Start()
        Try
            ' PerformClick returns only after the click handler and every dialog it opened have
            ' finished.
            bt.PerformClick()
        Finally
            タイマー.Stop()
        End Try
        Assert.Null(予期せぬダイアログ)
        ' Leftover responses mean fewer dialogs opened than expected; extra dialogs show up in
        ' 予期せぬダイアログ instead.
        Assert.Empty(応答列)
    End Sub

    Private Sub タイマー_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles タイマー.Tick
        ' The last open form is the most recently opened one, the dialog on top if there is one.
        Dim f As Form = Application.OpenForms(Application.OpenForms.Count - 1)
        Dim a As Action(Of Form)
        ' Form1 itself is not modal, so ticks with no dialog open do nothing.
        If Not f.Modal OrElse f Is 応答済 Then
            Exit Sub
        End If
        応答済 = f
        If 応答列.Count = 0 Then
            予期せぬダイアログ = f.Text
            ' Closing the dialog lets PerformClick return, so the test fails at the Assert.Null
            ' check instead of hanging.
            f.Close()
        Else
            ' Tick の外で応答する: Mono は Tick の中で開いたダイアログにはタイマーを回さない。
            ' 応答できないダイアログは閉じて、テストを止めずに失敗させる
            a = 応答列.Dequeue()
            f.BeginInvoke(New MethodInvoker(Sub()
                                                Try
                                                    a(f)
                                                Catch ex As Exception
                                                    予期せぬダイアログ = f.Text & ": " & ex.Message
                                                    f.Close()
                                                End Try
                                            End Sub))
        End If
    End Sub

    ' 応答: 表示が一致するボタンを押す
    Friend Function ボタン(ByVal 表示 As String) As Action(Of Form)
        ' First throws when no button has that text; the catch in タイマー_Tick records the message.
        Return Sub(f) f.Controls.OfType(Of Button).First(Function(b) b.Text = 表示).PerformClick()
    End Function

    ' 応答: ファイルダイアログのファイル名に入れて、開く・保存を押す
    Friend Function ファイル(ByVal 名前 As String) As Action(Of Form)
        Return Sub(f)
                   ' The file dialog's name box is taken to be its combo box whose style is
                   ' DropDown.
                   f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = 名前
                   CType(f.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ' 応答: 引当金入力に二つの額を入れて確定
    Friend Function 引当金(ByVal 繰延 As String, ByVal 不足 As String) As Action(Of Form)
        Return Sub(f)
                   ' The cast throws if the open dialog is not 引当金入力, and that is recorded as an
                   ' unexpected dialog.
                   With CType(f, 引当金入力)
                       .tx_3.Text = 繰延
                       .tx_4.Text = 不足
                       .Button1.PerformClick()
                   End With
               End Sub
    End Function

    ' Step1、Step2 で例のブックを読み込んだ Form1 (会計情報は Shared なので 0 に戻す)
    Friend Function 読込済() As Form1
        Dim f As New Form1
        ' Only the first five entries are zeroed, which is how many 会計情報 values the grid shows.
        Array.Clear(Form1.会計情報, 0, 5)
        f.Show()
        押す(f.bt_1, ファイル(費用ブック))
        押す(f.bt_2, ファイル(分布ブック))
        Return f
    End Function

    ' グリッドに出ている表
    Friend Function 表示中(ByVal f As Form1) As DataTable
        ' DataMember names the table of the bound DataSet that is on screen.
        Return CType(f.dg.DataSource, DataSet).Tables(f.dg.DataMember)
    End Function

    ' 会計情報の列を空白区切りで
    Friend Function 列(ByVal f As Form1, ByVal 名前 As String) As String
        ' Each cell goes through ToString, so a Double 16200 reads "16200".
        Return String.Join(" ", 表示中(f).Rows.Cast(Of DataRow).Select(Function(r) r(名前).ToString))
    End Function
End Module
