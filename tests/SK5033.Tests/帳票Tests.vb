''' <summary>
''' 帳票: プレビュー(F5)、印刷(F6)、PDF(F7)。
''' </summary>
Public Class 帳票Tests

    ''' <summary>
    ''' The constructor deletes this path, so the F7 cancel check starts with no PDF.
    ''' </summary>
    Private mstrPDF As String = Path.Combine(Path.GetTempPath(), "sk5033_test.pdf")

    Public Sub New()
        subDB_New()
        subData_Set()
        File.Delete(mstrPDF)
    End Sub

    ''' <summary>
    ''' F5 のプレビューに出たページを行ごとの文字(左から空白区切り)にして閉じる。
    ''' </summary>
    Private Function fncPreview(ByVal frm As Frmプリント範囲) As List(Of String)
        Dim colLine As New List(Of String)

        ' The callback is set before F5 so that it acts on the preview dialog F5 opens. It reads
        ' the viewer's document and then closes the dialog.
        gactDialog = Sub(frmDialog)
                         Dim doc As DataDynamics.ActiveReports.Document = CType(frmDialog, mFrmRptPrint).Viewer.Document
                         ' With no document the callback collects nothing and returns early,
                         ' leaving the dialog open.
                         If doc Is Nothing Then
                             Exit Sub
                         End If
                         ' On each page, non-empty text items with the same Top (rounded to 2
                         ' places) form one line. Items are joined left to right with spaces, and
                         ' runs of ASCII or full-width spaces collapse to one space. For example,
                         ' the subtotal texts become "品番区分計 7 21,000 3 6,000".
                         For Each pg As List(Of DataDynamics.ActiveReports.PageItem) In doc.Pages
                             colLine.AddRange(pg.Where(Function(itm) itm.Kind = DataDynamics.ActiveReports.PageItem.ItemKind.Text And itm.Text <> "") _
                                 .GroupBy(Function(itm) Math.Round(itm.Top, 2)).OrderBy(Function(grp) grp.Key) _
                                 .Select(Function(grp) Text.RegularExpressions.Regex.Replace(String.Join(" ", grp.OrderBy(Function(itm) itm.Left).Select(Function(itm) itm.Text)), "[\s　]+", " ").Trim()))
                         Next
                         frmDialog.Close()
                     End Sub
        ' F5 opens the preview, and gactDialog collects its lines before this returns them.
        subOut(frm, Keys.F5)
        Return colLine
    End Function

    <Fact>
    Public Sub F5で見出しと条件_品番区分ごとの明細と小計をプレビューに出す()
        Dim colLine As List(Of String) = Nothing

        subRun(
            Sub(frm)
                colLine = fncPreview(frm)
            End Sub)

        ' The first three lines are title, print time and program ID. The body is compared from
        ' the fourth line on.
        Assert.Equal("発 注 進 行 明 細 表", colLine(0))
        Assert.StartsWith("印字日時 : " & Format(Now, "yyyy年MM月dd日"), colLine(1))
        ' The version suffix and SEQ number vary, so a pattern is used.
        Assert.Matches("^ＰＧＭ－ＩＤ SK5033 Ver 1\.0\.0\S* ＳＥＱ \d+ ページ 1 / 1 頁$", colLine(2))
        ' 合計 adds the band's order and receipt amounts: 21,000 + 6,000 = 27,000 and 22,600 + 8,000
        ' = 30,600.
        Assert.Equal({"店舗コード: 自由選択", "基準日付: 2026/12/16", "アイテム: 10", "シーズン: 自由選択",
                      "前月発注残 対象外 発注対象 投入予定日", "発 注 仕 入",
                      "品番区分 ブランド 品番 品番名称 数量 単価 金額 伝票番号 投入日 ブランド 品番 品番名称 数量 単価 金額 伝票番号",
                      "中国ＯＲＧ ブランドＢ B-009 パンツＺ 3 2,000 6,000 5002",
                      "中国ＯＲＧ ブランドＢ B-001 パンツＡ 7 3,000 21,000 1004 2026/12/03",
                      "品番区分計 7 21,000 3 6,000",
                      "合計 27,000 掛率 0.49 品番数 2",
                      "ＱＯＥＭ ブランドＡ A-001 シャツＡ 10 1,000 10,000 1001 2026/12/01 8 1,000 8,000 5001",
                      "ＱＯＥＭ ブランドＡ A-002 シャツＢ 5 1,320 6,600 1002 2026/12/05",
                      "ＱＯＥＭ ブランドＡ A-001 シャツＡ 6 1,000 6,000 1003 2026/12/10",
                      "品番区分計 21 22,600 8 8,000",
                      "合計 30,600 掛率 0.50 品番数 3"}, colLine.Skip(3))
    End Sub

    <Fact>
    Public Sub 金額の合計が0の品番区分は掛率0で出す()
        Dim colLine As List(Of String) = Nothing

        ' Order 1005 has no price columns, so its amounts are 0, and its hinkubn2 of 45 puts it in
        ' the band printed as ＯＥＭ.
        subSQL("INSERT INTO hachu (kaisya, tenpo, s_date, denp, gyo, maker, hinban, hinkubn2, bumon, kisetu, kosu, ndate) VALUES" &
               " (1, 1, 20261201, 1005, 1, 100, 'A-001', 45, 10, 1, 2, 20261201)")
        subRun(
            Sub(frm)
                colLine = fncPreview(frm)
            End Sub)

        ' With a band total of 0, 掛率 prints as 0.00.
        Assert.Equal({"ＯＥＭ ブランドＡ A-001 シャツＡ 2 0 0 1005 2026/12/01", "品番区分計 2 0 0 0", "合計 0 掛率 0.00 品番数 1"},
                     colLine.Skip(colLine.Count - 3))
    End Sub

    <Fact>
    Public Sub F7で選んだファイルにPDFを書き_キャンセルでは書かない()
        subRun(
            Sub(frm)
                ' gstrSaveFile is not yet assigned, and F7 reports the output as stopped without
                ' creating the file.
                subOut(frm, Keys.F7)
                Assert.Equal("ファイル出力を中止しました。", frm.CntFP.mcntFPstrMsg)
                Assert.False(File.Exists(mstrPDF))

                gstrSaveFile = mstrPDF
                subOut(frm, Keys.F7)
                ' The status text is checked right after F7. The PDF content is read once the run
                ' has finished.
                Assert.Equal("ＰＤＦを作成しています。", frm.CntFP.mcntFPstrMsg)
            End Sub)

        Dim strText As String = fncPdfText(mstrPDF)
        Assert.Contains("発 注 進 行 明 細 表", strText)
        Assert.Contains("パンツＺ", strText)
        Assert.Contains("30,600", strText)
    End Sub

    <Fact>
    Public Sub F6でプリンター名のスプールに印刷する()
        ' The spool folder is named after the printer. It is removed first so that Single() sees
        ' only this run's file.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "ActiveReports_spool", "PRN-TEST")

        If Directory.Exists(strDir) Then
            Directory.Delete(strDir, True)
        End If
        subRun(
            Sub(frm)
                gstrPrinterNm = "PRN-TEST"
                subOut(frm, Keys.F6)
                Assert.Equal("印刷が終了しました。", frm.CntFP.mcntFPstrMsg)
            End Sub)

        ' The spooled job is read with the same PDF text reader.
        Assert.Contains("品番区分計", fncPdfText(Directory.GetFiles(strDir).Single()))
    End Sub

    Private Function fncPdfText(ByVal strFile As String) As String
        ' Runs the external pdftotext with output "-" (standard output) in UTF-8, which is read
        ' back in full.
        Dim psi As New ProcessStartInfo("pdftotext", "-enc UTF-8 """ & strFile & """ -")

        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.StandardOutputEncoding = System.Text.Encoding.UTF8
        Using prc As Process = Process.Start(psi)
            Return prc.StandardOutput.ReadToEnd()
        End Using
    End Function

End Class
