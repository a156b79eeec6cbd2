' Stand-in for the Jet OLE DB provider's Excel driver (Microsoft.Jet.OLEDB.4.0, Excel 8.0), a
' Windows DLL that Mono does not have. Compiled into the program only when it is not built on
' Windows; declared with no Namespace, so that in Recording_Account these classes come before
' System.Data.OleDb. Only the members that Form1 and DataModule call; the .xls file is read and
' written through NPOI's HSSFWorkbook.
Imports System.IO
Imports System.Text.RegularExpressions
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Public Class OleDbConnection
    Public ConnectionString As String
    ' 開いている間のブック: Open で読み、コマンドが書き換え、書き換えがあれば Close でファイルに書く
    Friend book As HSSFWorkbook
    Friend 書換 As Boolean

    ' Data Source= のファイル
    Friend Function ファイル名() As String
        Return Regex.Match(ConnectionString, "Data Source=([^;]*)").Groups(1).Value
    End Function

    Public Sub Open()
        If File.Exists(ファイル名()) Then
            Using fs As New FileStream(ファイル名(), FileMode.Open, FileAccess.Read)
                book = New HSSFWorkbook(fs)
            End Using
        Else
            book = New HSSFWorkbook
        End If
        書換 = False
    End Sub

    Public Sub Close()
        If Not 書換 Then
            Exit Sub
        End If
        Using fs As New FileStream(ファイル名(), FileMode.Create, FileAccess.Write)
            book.Write(fs)
        End Using
    End Sub
End Class

Public Class OleDbParameterCollection
    Inherits List(Of Object)

    ' パラメータは位置で渡る (Jet の ? と同じ)
    Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
        Add(value)
    End Sub
End Class

Public Class OleDbCommand
    Public CommandText As String
    Public Connection As OleDbConnection
    Public ReadOnly Parameters As New OleDbParameterCollection

    ' 表名 [名前] または [名前$]
    Friend Function 表名() As String
        Return Regex.Match(CommandText, "\[([^\]]*?)\$?\]").Groups(1).Value
    End Function

    ' 開いた接続のブックに対して実行する。HDR=Yes: 1 行目が列名
    Public Function ExecuteNonQuery() As Integer
        ' Unlike System.Data.OleDb, which throws InvalidOperationException when the connection is
        ' not open, this stub runs against whatever book the last Open read, even after Close, and
        ' fails with a null reference if Open was never called.
        Dim book As HSSFWorkbook = Connection.book
        Dim 名前 As String = 表名()
        Dim sheet As ISheet
        Dim row As IRow
        Dim m As Match
        Dim i As Integer

        sheet = book.GetSheet(名前)

        If Regex.IsMatch(CommandText, "^\s*Create\s+Table", RegexOptions.IgnoreCase) Then
            If Not sheet Is Nothing Then
                Throw New InvalidOperationException("Table '" & 名前 & "' already exists.")
            End If
            sheet = book.CreateSheet(名前)
            row = sheet.CreateRow(0)
            ' 列定義 "(...)" の中の [列名]
            For Each m In Regex.Matches(CommandText.Substring(CommandText.IndexOf("(")), "\[([^\]]*)\]")
                row.CreateCell(i).SetCellValue(m.Groups(1).Value)
                i = i + 1
            Next
        ElseIf Regex.IsMatch(CommandText, "^\s*Insert\s+Into", RegexOptions.IgnoreCase) Then
            If sheet Is Nothing Then
                Throw New InvalidOperationException("The table '" & 名前 & "' does not exist.")
            End If
            row = sheet.CreateRow(sheet.LastRowNum + 1)
            For i = 0 To Parameters.Count - 1
                If TypeOf Parameters(i) Is String OrElse Not IsNumeric(Parameters(i)) Then
                    row.CreateCell(i).SetCellValue(Parameters(i).ToString)
                Else
                    row.CreateCell(i).SetCellValue(CDbl(Parameters(i)))
                End If
            Next
        Else
            ' Any statement other than Create Table or Insert Into throws here, unlike the real
            ' Jet provider, which runs other SQL such as Drop Table or Select.
            Throw New NotSupportedException(CommandText)
        End If
        Connection.書換 = True
        Return 1
    End Function
End Class

Public Class OleDbDataAdapter
    Public SelectCommand As OleDbCommand

    ' シートを読み、列がすべて数値なら Double、そうでなければ String の表にする
    Public Function Fill(ByVal ds As DataSet, ByVal srcTable As String) As Integer
        Dim book As HSSFWorkbook
        Dim sheet As ISheet
        Dim dt As New DataTable(srcTable)
        Dim head As IRow
        Dim c As ICell
        Dim r As DataRow
        Dim i, j As Integer
        Dim 数値 As Boolean
        Dim 名前 As String = SelectCommand.表名()

        Using fs As New FileStream(SelectCommand.Connection.ファイル名(), FileMode.Open, FileAccess.Read)
            book = New HSSFWorkbook(fs)
        End Using
        sheet = book.GetSheet(名前)
        If sheet Is Nothing Then
            Throw New InvalidOperationException("'" & 名前 & "' is not a valid name.")
        End If

        head = sheet.GetRow(0)
        For j = 0 To head.LastCellNum - 1
            数値 = True
            For i = 1 To sheet.LastRowNum
                c = sheet.GetRow(i).GetCell(j)
                If Not c Is Nothing AndAlso c.CellType <> CellType.Numeric AndAlso c.CellType <> CellType.Blank Then
                    数値 = False
                End If
            Next i
            dt.Columns.Add(head.GetCell(j).ToString, If(数値, GetType(Double), GetType(String)))
        Next j

        For i = 1 To sheet.LastRowNum
            r = dt.NewRow
            For j = 0 To dt.Columns.Count - 1
                c = sheet.GetRow(i).GetCell(j)
                If c Is Nothing OrElse c.CellType = CellType.Blank Then
                    r(j) = DBNull.Value
                ElseIf c.CellType = CellType.Numeric Then
                    r(j) = c.NumericCellValue
                Else
                    r(j) = c.ToString
                End If
            Next j
            dt.Rows.Add(r)
        Next i

        ds.Tables.Add(dt)
        Return dt.Rows.Count
    End Function
End Class
