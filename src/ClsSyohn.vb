''' <summary>
''' 商品マスタ(店舗・ＪＡＮごとの品番区分)。
''' </summary>
Public Class ClsSyohn
    Inherits ClsMaster

#Region "変数定義"
    Public Structure udtSYOHN
        Dim mintKAISYA As Integer
        Dim mintTENPO As Integer
        ''' <summary>ＪＡＮコード</summary>
        Dim mlngCD As Long
        Dim mintHINKUBN2 As Integer
    End Structure
    ''' <summary>
    ''' Only element 0 is read and written by this class.
    ''' </summary>
    Public mudtSYOHN(0) As udtSYOHN
#End Region

    Public Sub sub商品_Clear_All()
        ' ReDim replaces the array, so element 0 returns to zero keys and results.
        ReDim mudtSYOHN(0)
    End Sub

    ''' <summary>
    ''' mudtSYOHN(0) の会社・店舗・ＪＡＮの商品を読む。無ければ False。
    ''' </summary>
    Public Function fnc商品_get() As Boolean
        ' The caller must fill company, store and JAN code in element 0 first.
        Dim row As DataRow = fncRow_get("SELECT hinkubn2 FROM syohn WHERE kaisya = @p0 AND tenpo = @p1 AND cd = @p2", mudtSYOHN(0).mintKAISYA, mudtSYOHN(0).mintTENPO, mudtSYOHN(0).mlngCD)

        ' On a miss mintHINKUBN2 keeps whatever it held before.
        If row Is Nothing Then
            Return False
        End If
        mudtSYOHN(0).mintHINKUBN2 = CInt(row("hinkubn2"))
        Return True
    End Function

End Class
