''' <summary>
''' データ取得(発注・仕入の取得と統合)とＣＳＶ出力(F8)。
''' </summary>
Public Class 取得Tests

    ''' <summary>
    ''' Fixed CSV path in the temp folder. The constructor deletes it, so a run that writes nothing
    ''' leaves no file, which the cancel test checks at its end.
    ''' </summary>
    Private mstrCSV As String = Path.Combine(Path.GetTempPath(), "sk5033_test.csv")

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test starts with the database rebuilt and
    ''' seeded and with no CSV from an earlier test.
    ''' </summary>
    Public Sub New()
        subDB_New()
        subData_Set()
        File.Delete(mstrCSV)
    End Sub

    ''' <summary>
    ''' Reads the export back as Shift_JIS, so the lines compare as decoded Japanese text.
    ''' </summary>
    Private Function fncCSV() As String()
        Return File.ReadAllLines(mstrCSV, Encoding.GetEncoding("Shift_JIS"))
    End Function

    <Fact>
    Public Sub F8で月度の発注と仕入を組にしてCSVに書く()
        subRun(
            Sub(frm)
                gstrSaveFile = mstrCSV
                subOut(frm, Keys.F8)
                Assert.Equal("ＣＳＶ書出しが終了しました。", frm.CntFP.mcntFPstrMsg)
            End Sub)

        ' The expected file has a title, a blank line, a condition row, and a header with the
        ' order columns followed by the receipt columns. Rows are grouped by 品番区分. In each band
        ' the receipt-only row (5002, order side empty) comes first, then orders by 投入日. Order
        ' 1001 (10 units) shares a row with receipt 5001 (8 units).
        Assert.Equal({"発注進行明細表(SK5033)", "", ",,,,",
            "品番区分,品番区分名称,ブランド,ブランド名称,品番,品番名称,数量,単価,金額,伝票番号,投入日,ブランド,ブランド名称,品番,品番名称,数量,単価,金額,伝票番号,",
            "1,中国ＯＲＧ,,,,,,,,,,200,ブランドＢ,B-009,パンツＺ,3,2000,6000,5002,",
            "1,中国ＯＲＧ,200,ブランドＢ,B-001,パンツＡ,7,3000,21000,1004,2026/12/03, ,,,,,,,,",
            "20,ＱＯＥＭ,100,ブランドＡ,A-001,シャツＡ,10,1000,10000,1001,2026/12/01, ,,,,8,1000,8000,5001,",
            "20,ＱＯＥＭ,100,ブランドＡ,A-002,シャツＢ,5,1320,6600,1002,2026/12/05, ,,,,,,,,",
            "20,ＱＯＥＭ,100,ブランドＡ,A-001,シャツＡ,6,1000,6000,1003,2026/12/10, ,,,,,,,,"}, fncCSV())
        ' After the export, the folder of the chosen file is kept in gstrIniCSV_WRITE_PATHLast.
        ' The F1 test in 起動Tests checks that this value reaches the INI file.
        Assert.Equal(Path.GetDirectoryName(mstrCSV), gstrIniCSV_WRITE_PATHLast)
    End Sub

    <Fact>
    Public Sub 前月発注残を対象にすると前月の未仕入発注を足し_製品上がりは仕上日で選ぶ()
        subRun(
            Sub(frm)
                ' The sibling at index 1 in each radio group is checked, which turns the
                ' previous-month carry-over on and changes how the order side is chosen.
                CType(frm.rbn1_1.Parent.Controls(1), RadioButton).Checked = True
                CType(frm.rbn2_1.Parent.Controls(1), RadioButton).Checked = True
                gstrSaveFile = mstrCSV
                subOut(frm, Keys.F8)
            End Sub)

        ' In this mode the fourth line, the header, labels the date column 仕上日 instead of 投入日.
        Assert.Contains(",伝票番号,仕上日,", fncCSV()(3))
        ' HDENP is zipped with SDENP to get each row's order slip, or its receipt slip when HDENP
        ' is 0. 901 is the previous month's order, added only because of the carry-over setting.
        Assert.Equal({5002, 901, 1001, 1002, 1003}, fncMain("HDENP").Zip(fncMain("SDENP"), Function(h, s) If(CInt(h) = 0, CInt(s), CInt(h))).ToArray())
        ' HNDATE is a yyyymmdd Decimal. For 1001 it is now 20261130, not the 2026/12/01 printed in
        ' the default mode.
        Assert.Equal(20261130D, gdtbMain.Select("HDENP = 1001")(0)("HNDATE"))
    End Sub

    <Fact>
    Public Sub 店舗とシーズンのチェックで絞る()
        subRun(
            Sub(frm)
                ' Checking store index 1 alone narrows the orders to 1003.
                frm.gFrm店舗選択.SetItemChecked(1, True)
                subOut(frm, Keys.F8)
                Assert.Equal({1003}, fncMain("HDENP").Select(Function(o) CInt(o)).ToArray())

                ' The store check is cleared first, so the second run is filtered by season alone.
                frm.gFrm店舗選択.SetItemChecked(1, False)
                ' The season list fills on first focus (see 範囲画面Tests), so it is focused before an
                ' item is checked.
                frm.gFrm季節選択.Focus()
                frm.gFrm季節選択.SetItemChecked(1, True)
                subOut(frm, Keys.F8)
                Assert.Equal({1004}, fncMain("HDENP").Select(Function(o) CInt(o)).ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub 二つの仕入が答える発注は先の仕入と組み_残りと発注の無い仕入は仕入だけの行になる()
        ' Adds receipt 5003 for order 1001, dated after 5001.
        subSQL("INSERT INTO siire VALUES (1, 1, 20261215, 5003, 1, 4900000000011, 100, 'A-001', 10, 1, 20261101, 1001, 1000, 500, 2)")
        ' 一枚の仕入伝票が取得しない二つの発注に答えると、仕入だけの行は一つにまとまる
        subSQL("INSERT INTO siire VALUES (1, 1, 20261216, 5004, 1, 4900000000011, 100, 'A-001', 10, 1, 20261101, 801, 1000, 500, 3)," &
               " (1, 1, 20261216, 5004, 2, 4900000000011, 100, 'A-001', 10, 1, 20261102, 802, 1000, 500, 4)")
        subRun(
            Sub(frm)
                subOut(frm, Keys.F8)
            End Sub)

        ' With this data, TYPE is 0 for a paired row, 1 for an order-only row and 2 for a
        ' receipt-only row.
        Assert.Equal({2, 1, 2, 2, 0, 1, 1}, fncMain("TYPE").Select(Function(o) CInt(o)).ToArray())
        ' 5003 becomes receipt-only because 1001 is already paired with 5001, the earlier receipt.
        Assert.Equal({5002, 0, 5003, 5004, 5001, 0, 0}, fncMain("SDENP").Select(Function(o) CInt(o)).ToArray())
        ' The two lines of slip 5004 merge into one row: 3 + 4 = 7 units.
        Assert.Equal(7D, gdtbMain.Select("SDENP = 5004")(0)("SKOSU"))
        Assert.Equal({1, 1, 1, 0, 0, 1, 1}, fncMain("HINFLAG").Select(Function(o) CInt(o)).ToArray())
    End Sub

    <Fact>
    Public Sub 品番区分は十ごとの帯にまとめ_商品の無い仕入はその他にする()
        ' Replaces all data with four orders whose hinkubn2 sit on band edges (9, 10, 69, 70) and
        ' one receipt whose JAN matches no product.
        subSQL("TRUNCATE hachu, siire;" &
               "INSERT INTO hachu (kaisya, tenpo, s_date, denp, gyo, maker, hinban, hinkubn2, bumon, kisetu, kosu, ndate) VALUES" &
               " (1, 1, 20261201, 1, 1, 100, 'A-001', 9, 10, 1, 1, 20261201), (1, 1, 20261201, 2, 1, 100, 'A-001', 10, 10, 1, 1, 20261202)," &
               " (1, 1, 20261201, 3, 1, 100, 'A-001', 69, 10, 1, 1, 20261203), (1, 1, 20261201, 4, 1, 100, 'A-001', 70, 10, 1, 1, 20261204);" &
               "INSERT INTO siire (kaisya, tenpo, s_date, denp, gyo, jan, maker, hinban, bumon, kisetu, kosu) VALUES" &
               " (1, 1, 20261201, 9, 1, 4999999999999, 100, 'A-001', 10, 1, 1)")
        subRun(
            Sub(frm)
                subOut(frm, Keys.F8)
            End Sub)

        ' Worked bands: 9 → 1, 10 → 10, 69 → 60, 70 → 80. The product-less receipt also lands in
        ' 80, which is named その他.
        Assert.Equal({1, 10, 60, 80, 80}, fncMain("HINKUBN").Select(Function(o) CInt(o)).ToArray())
        Assert.Equal({"中国ＯＲＧ", "韓国ＯＲＧ", "Ｕ／ＢＡＹ", "その他", "その他"}, fncMain("HKNAME").Cast(Of String).ToArray())
    End Sub

    <Theory>
    <InlineData(20, "2026/12/16", 20261121, 20261220, 20261021, 20261120)>
    <InlineData(0, "2026/12/16", 20261201, 20261231, 20261101, 20261130)>
    <InlineData(20, "2026/12/31", 20261221, 20270120, 20261121, 20261220)>
    <InlineData(0, "2026/03/31", 20260301, 20260331, 20260201, 20260228)>
    Public Sub 締日で月度と前月度を決める(ByVal int締日 As Integer, ByVal str基準日 As String, ByVal intS As Integer, ByVal intE As Integer, ByVal intSS As Integer, ByVal intSE As Integer)
        ' Sets the closing day used to compute the month period.
        subSQL("UPDATE systm SET sime = " & int締日)
        subRun(
            Sub(frm)
                ' Base date 2026/12/16 with closing day 20 gives the period 11/21–12/20 and the
                ' previous period 10/21–11/20. On 12/31, past the closing day, the period moves on
                ' to 12/21–2027/01/20. Closing day 0 gives calendar months, and 2026 February ends
                ' on the 28th.
                subOut(frm, Keys.F8, str基準日)
            End Sub)

        ' S/E hold the current period and SS/SE the previous one, all as yyyymmdd integers.
        Assert.Equal({intS, intE, intSS, intSE}, {gintDate_S, gintDate_E, gintDate_SS, gintDate_SE})
    End Sub

    <Fact>
    Public Sub アイテム0は取得せず_該当なしと保存キャンセルはメッセージを出す()
        subRun(
            Sub(frm)
                ' Item 0 is rejected before any fetch: a status message, no rows and no message
                ' box.
                subOut(frm, Keys.F8, strアイテム:="0")
                Assert.Equal("アイテムを入力してください。", frm.CntFP.mcntFPstrMsg)
                Assert.Equal(0, gdtbMain.Rows.Count)
                Assert.Empty(gcolMsgBox)

                ' A 2025 base date finds nothing, so a message box appears instead of a save.
                subOut(frm, Keys.F8, "2025/01/01")
                Assert.Equal({"該当するデータがありません。"}, gcolMsgBox)

                ' gstrSaveFile is not assigned in this test, and the run reports the export as
                ' stopped, so no file appears.
                subOut(frm, Keys.F8)
                Assert.Equal("ＣＳＶ書出しを中止しました。", frm.CntFP.mcntFPstrMsg)
            End Sub)

        Assert.False(File.Exists(mstrCSV))
    End Sub

    <Fact>
    Public Sub 取得に失敗するとメッセージを出し_その表は空のまま()
        ' Renaming siire makes the receipt query fail while the order query still works.
        subSQL("ALTER TABLE siire RENAME TO siire_x")
        Try
            subRun(
                Sub(frm)
                    subOut(frm, Keys.F8)
                End Sub)
        Finally
            ' Finally puts the table name back whatever happens in the run.
            subSQL("ALTER TABLE siire_x RENAME TO siire")
        End Try

        ' Only the fixed prefix is compared, because the text after it may vary.
        Assert.StartsWith("データを取得できませんでした。", gcolMsgBox(0))
        ' The four order rows still come out, each with TYPE 1, while the failed receipt table
        ' stays empty.
        Assert.Equal({1, 1, 1, 1}, fncMain("TYPE").Select(Function(o) CInt(o)).ToArray())
    End Sub

End Class
