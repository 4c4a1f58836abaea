''' <summary>
''' 範囲画面の入力・一覧・中止・担当者・設定。
''' </summary>
Public Class 範囲画面Tests

    ''' <summary>
    ''' Status text for an item out of range. It contains a full-width space and the range 0 to
    ''' 9999.
    ''' </summary>
    Private Const mstrアイテム_MSG As String = "アイテムを設定してください。　０－９９９９"

    Public Sub New()
        subDB_New()
    End Sub

    <Fact>
    Public Sub 自由選択一覧は初めて入ったときにマスタから読み_チェックが選択フラグに入る()
        ' An empty first run writes the screen definition, so the next lines have a file to edit.
        subRun(Sub(frm)
               End Sub)
        ' Edits the item and brand entries of that definition, so the second run starts from the
        ' changed definition.
        subDefinition_Edit("アイテム*:     ,0001,", "アイテム*:     ,0010,")
        subDefinition_Edit("ブランド*: ,0000,008,0220,0265,", "ブランド*: ,0010,008,0220,0320,")

        subRun(
            Sub(frm)
                ' The list has no items until it is focused. Focusing it loads the master data.
                Assert.Equal(0, frm.gFrm部門選択.Items.Count)
                frm.gFrm部門選択.Focus()
                Assert.Equal({"10 シャツ", "20 パンツ"}, frm.gFrm部門選択.Items.Cast(Of String).ToArray())
                frm.gFrmメーカー選択.Focus()
                Assert.Equal({"100 ブランドＡ", "200 ブランドＢ"}, frm.gFrmメーカー選択.Items.Cast(Of String).ToArray())
                frm.gFrm季節選択.Focus()
                Assert.Equal({"1 春夏", "2 秋冬"}, frm.gFrm季節選択.Items.Cast(Of String).ToArray())

                ' Checks are copied into the selection arrays: 部門 index 1 is code 20, season index
                ' 0, and store index 2 is code 3.
                frm.gFrm部門選択.SetItemChecked(1, True)
                frm.gFrm季節選択.SetItemChecked(0, True)
                frm.gFrm店舗選択.SetItemChecked(2, True)
                ' mintBumon_Max matches the two loaded 部門 items.
                Assert.Equal(2, frm.gFrm部門選択.mintBumon_Max)
                Assert.Equal({False, True}, frm.gFrm部門選択.mudtBUMON_SET.Select(Function(udt) udt.blnBSEL).ToArray())
                Assert.Equal(20, frm.gFrm部門選択.mudtBUMON_SET(1).intCd)
                Assert.Equal({True, False}, frm.gFrm季節選択.mudtKISETU_SET.Select(Function(udt) udt.blnSEL).ToArray())
                Assert.Equal(3, frm.gFrm店舗選択.mudtTENPO_SET(2).intCd)
                Assert.True(frm.gFrm店舗選択.mudtTENPO_SET(2).blnTSEL)
            End Sub)
    End Sub

    <Fact>
    Public Sub Enterで定義順に進み_日付は年月日で出し_エラーは直るまで出力を止める()
        subRun(
            Sub(frm)
                ' Enter reformats 20261216 as 2026/12/16 and moves to the next field in definition
                ' order, txt部門From.
                frm.txt日付From.Focus()
                frm.txt日付From.Text = "20261216"
                subKey(frm.txt日付From, Keys.Enter)
                Assert.Same(frm.txt部門From, frm.ActiveControl)
                Assert.Equal("2026/12/16", frm.txt日付From.Text)
                Assert.False(frm.mblnERR_On)

                ' 12345 is above 9999. The error shows once focus leaves the field.
                frm.txt部門From.Text = "12345"
                frm.txt日付From.Focus()
                Assert.True(frm.mblnERR_On)
                Assert.Equal(mstrアイテム_MSG, frm.CntFP.mcntFPstrMsg)
                ' While the error flag is set, F8 is refused with a message.
                subKey(frm, Keys.F8)
                Assert.Equal("入力エラーがあります。訂正してから実行してください。", frm.CntFP.mcntFPstrMsg)

                ' Correcting the value to 10 and leaving the field clears both the flag and the
                ' message.
                frm.txt部門From.Focus()
                frm.txt部門From.Text = "10"
                frm.txt日付From.Focus()
                Assert.False(frm.mblnERR_On)
                Assert.Equal("", frm.CntFP.mcntFPstrMsg)
            End Sub)
    End Sub

    <Theory>
    <InlineData("日付", "20261332")>
    <InlineData("アイテム", "")>
    <InlineData("アイテム", "1a")>
    Public Sub 日付でない値_空_数字でない値はエラーになる(ByVal str項目 As String, ByVal strValue As String)
        subRun(
            Sub(frm)
                ' Item values are typed into txt部門From.
                Dim txt As TextBox = If(str項目 = "日付", frm.txt日付From, frm.txt部門From)
                txt.Focus()
                txt.Text = strValue
                ' F5 validates the current field. An impossible 13th month, an empty item and a
                ' non-numeric item all set the error flag.
                subKey(frm, Keys.F5)
                Assert.True(frm.mblnERR_On)
            End Sub)
    End Sub

    <Fact>
    Public Sub F3で入力と一覧を開始時に戻しエラーを消す()
        subRun(
            Sub(frm)
                frm.txt日付From.Focus()
                frm.txt日付From.Text = "20260101"
                frm.txt部門From.Focus()
                frm.txt部門From.Text = "99999"
                frm.txt日付From.Focus()
                frm.gFrm店舗選択.SetItemChecked(0, True)
                frm.rbn1_1.Parent.Controls(1).Select()
                CType(frm.rbn1_1.Parent.Controls(1), RadioButton).Checked = True
                Assert.True(frm.mblnERR_On)

                ' F3 undoes every change made above: the date, the bad item, the store check, the
                ' radio choice and the error.
                subKey(frm, Keys.F3)

                ' The date goes back to today and the item to "0".
                Assert.Equal(Format(Now, "yyyy/MM/dd"), frm.txt日付From.Text)
                Assert.Equal("0", frm.txt部門From.Text)
                Assert.False(frm.gFrm店舗選択.mudtTENPO_SET(0).blnTSEL)
                Assert.True(frm.rbn1_1.Checked)
                Assert.False(frm.mblnERR_On)
                Assert.Equal("", frm.CntFP.mcntFPstrMsg)
                ' The cancel flag is also cleared by F3.
                Assert.False(frm.mblnChk_Cancel)
            End Sub)
    End Sub

    <Fact>
    Public Sub ShiftF1で担当者を変え_無い担当者は受け付けず_終了時に残す()
        subRun(
            Sub(frm)
                ' gstrInput supplies the staff number for Shift+F1. Staff 2 shows zero-padded to
                ' five digits in header slot 8.
                gstrInput = "2"
                subKey(frm, Keys.F1 Or Keys.Shift)
                Assert.Equal("00002", frm.CntHP.mcntHP_NAME(8))

                ' Staff 99 is not registered, so the message appears and glngIni担当者 stays 2.
                gstrInput = "99"
                subKey(frm, Keys.F1 Or Keys.Shift)
                Assert.Equal("担当者が登録されていません。", frm.CntFP.mcntFPstrMsg)
                Assert.Equal(2, frm.glngIni担当者)
            End Sub)

        ' When the run ends, the chosen staff number is written to the INI file.
        Assert.Equal("00002", fncINI_Read().Xml担当者)
    End Sub

    <Fact>
    Public Sub ShiftF5でプリンターを選び_次の起動でヘッダーに出す_キャンセルでは変えない()
        subRun(
            Sub(frm)
                ' The callback drives the settings dialog: it picks a printer and presses OK.
                gactDialog = Sub(frmDialog)
                                 Dim frm設定 As FrmSK5033_設定 = CType(frmDialog, FrmSK5033_設定)
                                 frm設定.cmbプリンター.Text = "PRN-TEST"
                                 frm設定.btnOK.PerformClick()
                             End Sub
                subKey(frm, Keys.F5 Or Keys.Shift)
                Assert.Equal("PRN-TEST", gstrPrinterNm)

                ' Cancel keeps PRN-TEST even though the combo box was changed.
                gactDialog = Sub(frmDialog)
                                 Dim frm設定 As FrmSK5033_設定 = CType(frmDialog, FrmSK5033_設定)
                                 frm設定.cmbプリンター.Text = "PRN-OTHER"
                                 frm設定.btnCancel.PerformClick()
                             End Sub
                subKey(frm, Keys.F5 Or Keys.Shift)
                Assert.Equal("PRN-TEST", gstrPrinterNm)
            End Sub)

        ' A fresh run reads the saved printer and shows it in header slot 11.
        subRun(
            Sub(frm)
                Assert.Equal("PRN-TEST", frm.CntHP.mcntHP_NAME(11))
            End Sub)
    End Sub

End Class
