Imports NPOI.HSSF.UserModel
Imports Recording_Account

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' 利用者の仕事ごとに一つ、Form1 のボタンを押して確かめる
Public Class 仕事

    <Fact> Public Sub 起動()
        Dim f As New Form1
        f.Show()
        Assert.Equal("会計情報記録ソフト", f.Text)
        Assert.True(f.bt_1.Enabled)
        Assert.False(f.bt_2.Enabled Or f.bt_3.Enabled Or f.bt_out.Enabled Or f.rb_1.Enabled Or f.rb_2.Enabled Or f.rb_3.Enabled)
        f.Close()
    End Sub

    <Fact> Public Sub 費用情報読込()
        Dim f As New Form1
        f.Show()
        押す(f.bt_1, ボタン("Cancel"))
        ' Cancelling the file dialog binds nothing to the grid and leaves step 2 disabled.
        Assert.Null(f.dg.DataSource)
        Assert.False(f.bt_2.Enabled)

        ' 読めないブック: 誤りが表示され、読み込み直せる
        押す(f.bt_1, ファイル(壊れたブック()), ボタン("OK"))
        ' bt_2 stays disabled, so a failed read does not count as step 1 done.
        Assert.False(f.bt_2.Enabled)

        押す(f.bt_1, ファイル(費用ブック))
        Assert.Equal("費用情報", 表示中(f).TableName)
        ' The seven rows are the seven "/"-separated rows of 費用ブック.
        Assert.Equal(7, 表示中(f).Rows.Count)
        Assert.False(f.bt_1.Enabled)
        Assert.True(f.bt_2.Enabled)
        f.Close()
    End Sub

    <Fact> Public Sub 部材分布情報読込()
        Dim f As New Form1
        f.Show()
        押す(f.bt_1, ファイル(費用ブック))
        押す(f.bt_2, ファイル(壊れたブック()), ボタン("OK"))
        Assert.False(f.bt_3.Enabled)

        押す(f.bt_2, ファイル(分布ブック))
        Assert.Equal("部材分布情報", 表示中(f).TableName)
        ' These are the third field of each row of 分布ブック in sheet order, so the grid keeps the row
        ' order DataModule wrote.
        Assert.Equal("10 6 3 1 8 4 2", 列(f, "期首"))
        Assert.True(f.bt_3.Enabled)
        f.Close()
    End Sub

    <Fact> Public Sub 計算_引当金なし()
        Dim f As Form1 = 読込済()
        押す(f.bt_3, ボタン("No"))
        Assert.Equal("会計情報", 表示中(f).TableName)
        Assert.Equal("16200 3100 995 0 0", 列(f, "期首会計情報"))
        Assert.Equal("16200 3100 995 2550 995", 列(f, "期末会計情報"))
        ' bt_3 is relabelled here, and 終了 then uses it as the close button.
        Assert.Equal("終了", f.bt_3.Text)
        Assert.True(f.bt_out.Enabled And f.rb_1.Enabled And f.rb_2.Enabled And f.rb_3.Enabled)
        f.Close()
    End Sub

    <Fact> Public Sub 計算_引当金入力()
        Dim f As Form1 = 読込済()
        ' 空の額は断られ、入力し直せる
        押す(f.bt_3, ボタン("Yes"), 引当金("", "50"), ボタン("OK"), 引当金("100", "50"))
        ' The amounts 100 and 50 land as the fourth and fifth 期首 values, and 期末 rises by the same
        ' amounts: 2550 + 100 = 2650 and 995 + 50 = 1045.
        Assert.Equal("16200 3100 995 100 50", 列(f, "期首会計情報"))
        Assert.Equal("16200 3100 995 2650 1045", 列(f, "期末会計情報"))
        f.Close()

        ' A fresh form is needed, and 読込済 zeroes the Shared 会計情報, so the 100 and 50 above cannot
        ' carry into the zeros expected next.
        f = 読込済()
        押す(f.bt_3, ボタン("Yes"), ボタン("キャンセル"))
        Assert.Equal("16200 3100 995 0 0", 列(f, "期首会計情報"))
        f.Close()
    End Sub

    <Fact> Public Sub 表示切替()
        Dim f As Form1 = 読込済()
        押す(f.bt_3, ボタン("No"))
        f.rb_1.PerformClick()
        Assert.Equal("費用情報", 表示中(f).TableName)
        f.rb_2.PerformClick()
        Assert.Equal("部材分布情報", 表示中(f).TableName)
        f.rb_3.PerformClick()
        Assert.Equal("会計情報", 表示中(f).TableName)
        f.Close()
    End Sub

    <Fact> Public Sub 出力()
        Dim f As Form1 = 読込済()
        Dim 出力先 As String = 新しいファイル()
        Dim sheet As NPOI.SS.UserModel.ISheet
        押す(f.bt_3, ボタン("No"))
        押す(f.bt_out, ファイル(出力先))

        Using fs As New IO.FileStream(出力先, IO.FileMode.Open)
            sheet = New HSSFWorkbook(fs).GetSheet("会計情報")
        End Using
        Assert.Equal("費目 期首会計情報 期末会計情報", String.Join(" ", sheet.GetRow(0).Cells))
        ' The sheet has header row 0 plus five data rows, one per entry of 会計情報, so LastRowNum is
        ' 5.
        Assert.Equal(5, sheet.LastRowNum)
        Assert.Equal("固定資産", sheet.GetRow(1).GetCell(0).StringCellValue)
        ' Row 4, column 2 is the fourth item's 期末 value, the 2550 seen in 計算_引当金なし.
        Assert.Equal(2550, sheet.GetRow(4).GetCell(2).NumericCellValue)

        ' 同じファイルにもう一度: 上書きを確かめられ、シートがあるので誤りが表示される
        押す(f.bt_out, ファイル(出力先), ボタン("OK"), ボタン("OK"))
        f.Close()
    End Sub

    <Fact> Public Sub 終了()
        Dim f As Form1 = 読込済()
        押す(f.bt_3, ボタン("No"))
        ' 出力を取り消したので、保存されていない旨が出る
        押す(f.bt_out, ボタン("Cancel"))
        押す(f.bt_3, ボタン("Cancel"))
        ' Because 押す checks that every response was used, each call here also proves how many
        ' dialogs opened: one, then two.
        Assert.True(f.Visible)
        押す(f.bt_3, ボタン("OK"), ボタン("Cancel"))
        Assert.True(f.Visible)
        押す(f.bt_3, ボタン("OK"), ボタン("OK"))
        ' Once the form has been shown with Show, Close disposes it, so IsDisposed shows it really
        ' closed.
        Assert.True(f.IsDisposed)
    End Sub
End Class
