''' <summary>
''' マスタクラス共通。Load から接続と共通ＤＢを受け取り、パラメータ付きの検索を行う。
''' </summary>
Public Class ClsMaster

#Region "変数定義"
    ''' <summary>
    ''' Must be set before any search; every query in the derived classes runs on it.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As ClsCommDB
#End Region

#Region "検索"
    ''' <summary>
    ''' strSQL を実行して表を返す。objPara は順に @p0, @p1 … に渡す。
    ''' </summary>
    Protected Function fncTable_get(ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataTable
        Dim dtb As New DataTable
        Dim intI As Integer

        ' Fill opens the connection itself if it is closed and returns it to that state
        ' afterwards.
        Using da As New NpgsqlDataAdapter(strSQL, mcnnMate)
            For intI = 0 To objPara.Length - 1
                ' Names follow argument position: fncRow_get(sql, 1, 5) binds p0 = 1 and p1 = 5,
                ' matching @p0 and @p1 in the SQL.
                da.SelectCommand.Parameters.AddWithValue("p" & intI, objPara(intI))
            Next
            da.Fill(dtb)
        End Using
        Return dtb
    End Function

    ''' <summary>
    ''' 先頭の１行。無ければ Nothing。
    ''' </summary>
    Protected Function fncRow_get(ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataRow
        ' The array is passed on as the ParamArray itself, so each parameter keeps its position
        ' instead of the whole array becoming one value.
        Dim dtb As DataTable = fncTable_get(strSQL, objPara)

        ' Only the first row is returned; further rows are ignored.
        If dtb.Rows.Count = 0 Then
            Return Nothing
        End If
        Return dtb.Rows(0)
    End Function
#End Region

End Class
