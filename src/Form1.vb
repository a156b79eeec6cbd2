' Reads two workbooks (a repair-cost sheet and a member-distribution sheet) through the Jet OLE DB
' Excel provider. It turns them into per-member, per-level arrays, computes five accounting
' figures, and shows or saves the results. The buttons enforce the order: bt_1 creates the
' DataSet, bt_2 adds the second table and calls 行列, which needs both tables, and bt_3 runs 会計計算
' once before becoming the exit button. The bl_* flags record finished steps, and ボタン設定 derives
' the buttons' Enabled states from them. All tables live in the one DataSet ds, which 表示 binds to
' the grid by table name.
Imports System.IO
Imports System.Data.OleDb


Public Class Form1

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Five figures, labelled by the rows built in テーブル作成. Shared and Friend, so other code in the
    ''' assembly can read and write them without a Form1 instance. They are Long, so the Double
    ''' products added in 会計計算 are rounded to whole numbers on assignment.
    ''' </summary>
    Friend Shared 会計情報(4) As Long
    ''' <summary>
    ''' Snapshot of 会計情報 taken after the optional opening-allowance dialog and before the period's
    ''' spending is allocated; it fills the opening column.
    ''' </summary>
    Private 期首会計情報(4) As Long

    ''' <summary>
    ''' Highest member index (member count minus one), not the count; member loops run 0 To this
    ''' value.
    ''' </summary>
    Private 部材種別数 As Integer
    ''' <summary>
    ''' Per member, the highest level index. Level index k corresponds to the sheet's level value
    ''' k+1.
    ''' </summary>
    Private 健全度() As Integer '部材の健全度ごとに補修工法は異なる
    Private 部材名() As String
    ''' <summary>
    ''' The 2-D arrays are indexed (member, level index) and sized to the largest level count, so
    ''' members with fewer levels leave trailing cells at their defaults.
    ''' </summary>
    Private 補修工法名(,) As String
    Private 補修単価(,) As Double
    Private 回復水準(,) As Integer
    Private 平均費用() As Double
    ''' <summary>
    ''' Takes the cost column for levels above 1; level 1's cost goes to 平均費用, so 相対費用(j,0) stays
    ''' zero.
    ''' </summary>
    Private 相対費用(,) As Double
    ''' <summary>
    ''' Accumulated and never reset; 会計計算 runs only once because bl_3 gates it.
    ''' </summary>
    Private 費消費用 As Double
    Private 総数() As Integer
    Private 期首部材分布(,) As Integer
    Private 期末対象分布(,) As Integer
    Private 期末実施分布(,) As Integer
    Private 期末未実施分布(,) As Integer

    'データグリッド用
    Private bl_1 As Boolean
    Private bl_2 As Boolean
    Private bl_3 As Boolean
    Private bl_out As Boolean
    ''' <summary>
    ''' Handlers set this True and pass it ByRef; the read and save routines set it False on cancel
    ''' or error.
    ''' </summary>
    Private bl As Boolean
    ''' <summary>
    ''' Becomes False only when the user says opening allowance data exists; 会計計算 then shows the
    ''' 引当金入力 dialog.
    ''' </summary>
    Private bl_first As Boolean

    Private ds As DataSet
    Private dt費用 As DataTable
    Private dt分布 As DataTable
    Private dt結果 As DataTable
    Private dv費用 As DataView
    Private dv分布 As DataView
    Private dv結果 As DataView

    Private 費目(4) As String

    <STAThread()> Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bl_1 = False
        bl_2 = False
        bl_3 = False
        bl_out = False
        bl_first = True

        dt費用 = New DataTable("費用情報")
        dt分布 = New DataTable("部材分布情報")
        dt結果 = New DataTable("会計情報")

        ボタン設定()
        ' ボタン設定 would enable bt_2 because bl_2 is False, so it is disabled here to force the cost
        ' file to be read first.
        bt_2.Enabled = False
    End Sub

    Private Sub bt_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_1.Click
        bl_1 = True
        rb_1.Checked = True

        bl = True
        費用読込(bl)
        If bl = False Then
            Exit Sub
        End If

        ボタン設定()
        表示()
    End Sub

    Private Sub bt_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_2.Click
        bl_2 = True
        rb_2.Checked = True

        bl = True
        部材分布読込(bl)
        If bl = False Then
            Exit Sub
        End If

        ボタン設定()
        表示()
    End Sub

    Private Sub bt_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_3.Click

        ' On the first click the calculation runs; after that the button reads 終了 and closes the
        ' form after confirmation.
        Select Case bl_3
            Case False
                Dim ret As DialogResult = MessageBox.Show( _
                "期首の引当金情報はありますか？", "引当金入力", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button1)

                Select Case ret
                    Case DialogResult.Yes
                        bl_first = False
                End Select

                会計計算()

                ' Set after the calculation, so 会計計算 and テーブル作成 (which add columns and a table to
                ' ds) never run twice.
                bl_3 = True
                rb_3.Checked = True

                ボタン設定()
                表示()

            Case True
                ' bl_out is set only by a successful save in bt_out_Click.
                If bl_out = False Then
                    Dim ret As DialogResult = MessageBox.Show( _
                        "計算結果が保存されていませんがよろしいですか？", _
                        "確認", _
                        MessageBoxButtons.OKCancel, _
                        MessageBoxIcon.Information, _
                        MessageBoxDefaultButton.Button2)

                    If ret = DialogResult.Cancel Then
                        Exit Sub
                    End If
                End If

                Dim choose As DialogResult = MessageBox.Show( _
                "本当に終了しますか？", "確認", _
                MessageBoxButtons.OKCancel, _
                MessageBoxIcon.Information, _
                MessageBoxDefaultButton.Button2)

                Select Case choose
                    Case DialogResult.OK
                        Me.Close()
                    Case DialogResult.Cancel
                        Exit Sub
                End Select
        End Select
    End Sub

    Private Sub bt_out_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_out.Click
        bl = True
        結果出力(bl)
        If bl = False Then
            Exit Sub
        End If
        bl_out = True
    End Sub

    ''' <summary>
    ''' Radio buttons and the save button follow completed steps, and each load button disables
    ''' itself once used. The calculate button needs both files loaded, and its caption changes to
    ''' 終了 after calculation.
    ''' </summary>
    Private Sub ボタン設定()
        rb_1.Enabled = bl_1
        rb_2.Enabled = bl_2
        rb_3.Enabled = bl_3
        bt_out.Enabled = bl_3

        bt_1.Enabled = Not bl_1
        bt_2.Enabled = Not bl_2

        If (bl_1 And bl_2) = True Then
            bt_3.Enabled = True
        Else
            bt_3.Enabled = False
        End If

        If bl_3 Then
            bt_3.Text = "終了"
        End If
    End Sub

    Private Sub 表示()
        ' Select Case True takes the first checked radio button and binds the grid to that table
        ' of ds by name.
        Select Case True
            Case rb_1.Checked
                dg.DataSource = ds
                dg.DataMember = "費用情報"

            Case rb_2.Checked
                dg.DataSource = ds
                dg.DataMember = "部材分布情報"

            Case rb_3.Checked
                dg.DataSource = ds
                dg.DataMember = "会計情報"

        End Select
    End Sub

    Private Sub rb_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_1.Click
        表示()
    End Sub

    Private Sub rb_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_2.Click
        表示()
    End Sub

    Private Sub rb_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_3.Click
        表示()
    End Sub

    ''' <summary>
    ''' Reads all of Sheet1 of the chosen .xls, using its first row as column names, into a fresh
    ''' DataSet as 費用情報.
    ''' </summary>
    Private Sub 費用読込(ByRef bl As Boolean)
        Dim cn As New OleDbConnection
        Dim da As New OleDbDataAdapter
        Dim cm As New OleDbCommand
        Dim current_dir As String, Read_File As String
        current_dir = Directory.GetCurrentDirectory
        With OpenFileDialog1
            .Filter = "Microsoft Excel ブック (*.xls)|*.xls"
            .InitialDirectory = current_dir
            If .ShowDialog() = DialogResult.Cancel Then
                bl = False
                Exit Sub
            End If
            Read_File = Path.GetFullPath(.FileName)
        End With
        Try
            ds = New DataSet
            cn.ConnectionString = _
                "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                Read_File & _
                ";Extended Properties=""Excel 8.0; HDR=Yes"""
            With cm
                .CommandText = "Select * From [Sheet1$]"
                .Connection = cn
            End With
            da.SelectCommand = cm
            ' Fill opens and closes the connection itself, so cn is never opened here.
            da.Fill(ds, "費用情報")
        Catch EX As Exception
            MessageBox.Show(EX.Message)
            bl = False
            Exit Sub
        End Try
        dv費用 = New DataView
        ' Tables(0) is the cost table because ds was just recreated.
        dv費用.Table = ds.Tables(0)
    End Sub

    Private Sub 部材分布読込(ByRef bl As Boolean)
        Dim cn As New OleDbConnection
        Dim da As New OleDbDataAdapter
        Dim cm As New OleDbCommand
        Dim current_dir As String, Read_File As String
        current_dir = Directory.GetCurrentDirectory
        With OpenFileDialog1
            .Filter = "Microsoft Excel ブック (*.xls)|*.xls"
            .InitialDirectory = current_dir
            If .ShowDialog() = DialogResult.Cancel Then
                bl = False
                Exit Sub
            End If
            Read_File = Path.GetFullPath(.FileName)
        End With
        Try
            cn.ConnectionString = _
                "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                Read_File & _
                ";Extended Properties=""Excel 8.0; HDR=Yes"""
            With cm
                .CommandText = "Select * From [Sheet1$]"
                .Connection = cn
            End With
            da.SelectCommand = cm
            ' Appended to the ds made by 費用読込, so it becomes Tables(1).
            da.Fill(ds, "部材分布情報")
        Catch EX As Exception
            MessageBox.Show(EX.Message)
            bl = False
            Exit Sub
        End Try
        dv分布 = New DataView
        dv分布.Table = ds.Tables(1)

        行列()
    End Sub

    ''' <summary>
    ''' Fills the arrays by filtering views: column 0 is the member name and column 1 the level
    ''' value starting at 1. Each member/level pair needs a row, since Item(0) throws when the
    ''' filter matches nothing.
    ''' </summary>
    Private Sub 行列()
        Dim key As String
        Dim i, j, k As Integer

        '部材種別
        key = dv費用.Table.Columns(1).ColumnName
        ' Members are taken from rows with level 1; for example, four such rows give 部材種別数 = 3.
        dv費用.RowFilter = key & "='" & (1).ToString & "'"
        部材種別数 = dv費用.Count - 1

        ReDim 部材名(部材種別数)
        For i = 0 To 部材種別数
            部材名(i) = dv費用.Item(i).Item(0)
        Next

        '健全度
        Dim max As Integer = -1
        ReDim 健全度(部材種別数)
        key = dv費用.Table.Columns(0).ColumnName
        For i = 0 To 部材種別数
            dv費用.RowFilter = key & "='" & (部材名(i)) & "'"
            健全度(i) = dv費用.Count - 1
            If max < 健全度(i) Then
                max = 健全度(i)
            End If
        Next

        '補修工法、補修単価、回復水準、平均費用、相対費用
        ReDim 補修工法名(部材種別数, max)
        ReDim 補修単価(部材種別数, max)
        ReDim 回復水準(部材種別数, max)
        ReDim 平均費用(部材種別数)
        ReDim 相対費用(部材種別数, max)
        Dim key2 As String
        key = dv費用.Table.Columns(0).ColumnName
        key2 = dv費用.Table.Columns(1).ColumnName
        For j = 0 To 部材種別数
            For k = 0 To 健全度(j)
                ' Columns 2–5 of the matching row hold method name, unit price, cost and recovery
                ' level.
                dv費用.RowFilter = key & "='" & (部材名(j)) & "' and " & key2 & "='" & (k + 1).ToString & "'"

                補修工法名(j, k) = dv費用.Item(0).Item(2)
                補修単価(j, k) = dv費用.Item(0).Item(3)
                Select Case k
                    Case 0
                        平均費用(j) = dv費用.Item(0).Item(4)
                    Case Else
                        相対費用(j, k) = dv費用.Item(0).Item(4)
                End Select
                回復水準(j, k) = dv費用.Item(0).Item(5)
            Next k
        Next j

        For j = 0 To 部材種別数
            相対費用(j, 健全度(j)) = 相対費用(j, 健全度(j)) + 相対費用(j, 回復水準(j, 健全度(j)) - 1) - 平均費用(j)
        Next

        '期首部材分布、期末対象分布、期末実施分布、期末未実施分布
        ReDim 総数(部材種別数)
        ReDim 期首部材分布(部材種別数, max)
        ReDim 期末対象分布(部材種別数, max)
        ReDim 期末実施分布(部材種別数, max)
        ReDim 期末未実施分布(部材種別数, max)

        key = dv分布.Table.Columns(0).ColumnName
        key2 = dv分布.Table.Columns(1).ColumnName
        For j = 0 To 部材種別数
            For k = 0 To 健全度(j)
                ' Columns 2–4 of the distribution sheet: opening count, end target and end
                ' performed.
                dv分布.RowFilter = key & "='" & (部材名(j)) & "' and " & key2 & "='" & (k + 1).ToString & "'"
                期首部材分布(j, k) = dv分布.Item(0).Item(2)
                総数(j) = 総数(j) + 期首部材分布(j, k)
                期末対象分布(j, k) = dv分布.Item(0).Item(3)
                期末実施分布(j, k) = dv分布.Item(0).Item(4)
                期末未実施分布(j, k) = 期末対象分布(j, k) - 期末実施分布(j, k)
            Next k
        Next j
    End Sub

    ''' <summary>
    ''' Spending is price times repairs performed. Figure 0 is top-level price times total, figure 1
    ''' is average cost times total, and figure 2 is unperformed repairs times the cost gap to their
    ''' recovery level.
    ''' </summary>
    Private Sub 会計計算()
        Dim i, j As Integer

        For i = 0 To 部材種別数
            For j = 0 To 健全度(i)
                費消費用 = 費消費用 + 補修単価(i, j) * 期末実施分布(i, j)
            Next j
        Next i

        For i = 0 To 部材種別数
            会計情報(0) = 会計情報(0) + 補修単価(i, 健全度(i)) * 総数(i)
        Next i

        For i = 0 To 部材種別数
            会計情報(1) = 会計情報(1) + 平均費用(i) * 総数(i)
        Next i

        For i = 0 To 部材種別数
            For j = 0 To 健全度(i)
                会計情報(2) = 会計情報(2) + 期末未実施分布(i, j) * (相対費用(i, j) - 相対費用(i, 回復水準(i, j) - 1))
            Next j
        Next i

        If bl_first = False Then
            Dim frm As Form = New 引当金入力
            frm.ShowDialog()
        End If

        会計情報.CopyTo(期首会計情報, 0)

        ' Spending is covered by figure 1 first, then figure 2, then the stored amounts in 3 and
        ' 4. E.g. figure 1 = 100, figure 2 = 50, spending 120: the second branch adds 30 to figure
        ' 4.
        If 会計情報(1) >= 費消費用 Then
            会計情報(3) = 会計情報(3) + (会計情報(1) - 費消費用)
            会計情報(4) = 会計情報(4) + 会計情報(2)
        ElseIf 会計情報(1) + 会計情報(2) >= 費消費用 Then
            会計情報(4) = 会計情報(4) + (会計情報(2) + 会計情報(1) - 費消費用)
        ElseIf 会計情報(3) >= 費消費用 - 会計情報(1) - 会計情報(2) Then
            会計情報(3) = 会計情報(3) + (会計情報(1) + 会計情報(2) - 費消費用)
        ElseIf 会計情報(4) >= 費消費用 - 会計情報(1) - 会計情報(2) - 会計情報(3) Then
            会計情報(4) = 会計情報(4) + (会計情報(1) + 会計情報(2) + 会計情報(3) - 費消費用)
            会計情報(3) = 0
        Else
            会計情報(3) = 会計情報(3) + (会計情報(1) + 会計情報(2) + 会計情報(4) - 費消費用)
            会計情報(4) = 0
        End If

        テーブル作成()
    End Sub

    ''' <summary>
    ''' Runs once per session because bt_3 gates it; the columns are added to the same dt結果 on each
    ''' call.
    ''' </summary>
    Private Sub テーブル作成()
        Dim r As DataRow
        Dim colCollection As DataColumnCollection = dt結果.Columns

        colCollection.Add("費目", GetType(System.Object))
        colCollection.Add("期首会計情報", GetType(System.Object))
        colCollection.Add("期末会計情報", GetType(System.Object))

        費目(0) = "固定資産"
        費目(1) = "繰延維持補修引当金繰入額"
        費目(2) = "不足維持補修引当金繰入額"
        費目(3) = "繰延維持補修引当金（資産の部）"
        費目(4) = "繰延不足維持補修引当金"

        Dim i As Integer

        For i = 0 To 4
            r = dt結果.NewRow
            r("費目") = 費目(i)
            r("期首会計情報") = 期首会計情報(i)
            r("期末会計情報") = 会計情報(i)
            dt結果.Rows.Add(r)
        Next

        ' Adding the table to ds lets 表示 show it under 会計情報.
        ds.Tables.Add(dt結果)
    End Sub

    ''' <summary>
    ''' Writes dt結果 to the chosen .xls as sheet 会計情報 through DataModule.xls_from_table_adding_sheet.
    ''' Cancel or an exception sets bl False, so bl_out stays unset.
    ''' </summary>
    Private Sub 結果出力(ByRef bl As Boolean)

        Dim ds_arr(0) As DataTable
        Dim dt_name(0) As String
        dt_name(0) = "会計情報"
        Dim current_dir As String
        current_dir = Directory.GetCurrentDirectory

        With SaveFileDialog1
            .Filter = "Microsoft Excel ブック (*.xls)|*.xls"
            .InitialDirectory = current_dir
            If .ShowDialog() = DialogResult.Cancel Then
                bl = False
                Exit Sub
            End If
            Try
                ds_arr(0) = dt結果
                Call DataModule.xls_from_table_adding_sheet(.FileName, ds_arr, dt_name, 1)
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                bl = False
                Exit Sub
            End Try

        End With
    End Sub

End Class
