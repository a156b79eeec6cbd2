Imports System.Data.OleDb


Module DataModule

    ''' <summary>
    ''' Writes each of the first count tables into the .xls file as a new sheet named by the
    ''' matching sheet name: a header row, then one row per DataRow. The file is created when
    ''' missing; a sheet that the file already holds makes the command throw.
    ''' </summary>
    Public Sub xls_from_table_adding_sheet(ByVal file_name As String, ByVal dt_arr() As DataTable, ByVal sheet_name() As String, ByVal count As Integer)
        Dim cn As New OleDbConnection
        Dim cm As New OleDbCommand
        Dim i, j As Integer
        Dim 列名, 列定義, 値 As String
        Dim r As DataRow

        cn.ConnectionString = _
            "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
            file_name & _
            ";Extended Properties=""Excel 8.0; HDR=Yes"""
        cn.Open()
        Try
            For i = 0 To count - 1
                列名 = ""
                列定義 = ""
                値 = ""
                For j = 0 To dt_arr(i).Columns.Count - 1
                    If j > 0 Then
                        列名 = 列名 & ", "
                        列定義 = 列定義 & ", "
                        値 = 値 & ", "
                    End If
                    列名 = 列名 & "[" & dt_arr(i).Columns(j).ColumnName & "]"
                    列定義 = 列定義 & "[" & dt_arr(i).Columns(j).ColumnName & "] " & 列型(dt_arr(i), j)
                    値 = 値 & "?"
                Next j

                With cm
                    .Connection = cn
                    .CommandText = "Create Table [" & sheet_name(i) & "] (" & 列定義 & ")"
                    .ExecuteNonQuery()
                End With

                ' 1 行ずつ、値はパラメータで渡す
                For Each r In dt_arr(i).Rows
                    cm = New OleDbCommand
                    With cm
                        .Connection = cn
                        .CommandText = "Insert Into [" & sheet_name(i) & "] (" & 列名 & ") Values (" & 値 & ")"
                        For j = 0 To dt_arr(i).Columns.Count - 1
                            .Parameters.AddWithValue("p" & j.ToString, r(j))
                        Next j
                        .ExecuteNonQuery()
                    End With
                Next
            Next i
        Finally
            cn.Close()
        End Try
    End Sub

    ' 列の値がすべて数値なら Double、そうでなければ Text
    Private Function 列型(ByVal dt As DataTable, ByVal col As Integer) As String
        Dim r As DataRow
        For Each r In dt.Rows
            If Not IsNumeric(r(col)) Then
                Return "Text"
            End If
        Next
        Return "Double"
    End Function

End Module
