''' <summary>
''' 範囲指定画面。呼び出し元が渡す画面定義に従って項目(見出し・From・To)、自由選択一覧、
''' ラジオ・チェックグループを並べ、入力とファンクションキーをイベントで知らせる。
''' </summary>
Public Class Frmプリント範囲
    Inherits System.Windows.Forms.Form

#Region "イベント定義"
    ''' <summary>
    ''' Raised from Shown before the start values are captured; see Frmプリント範囲_Shown.
    ''' </summary>
    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    ''' <summary>ファンクションキー(1～12、Shift は 13～24)</summary>
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    ''' <summary>以下の e は項目No(1～24)、自由選択一覧は 101 店舗～105 シーズン</summary>
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    ''' <summary>
    ''' Raised after the box has been checked, so handlers see mblnERR_On and the message already
    ''' updated.
    ''' </summary>
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    ''' <summary>以下の e はグループ内のボタンNo(1～8)</summary>
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
#End Region

#Region "変数定義"
    ''' <summary>
    ''' File name relative to the application folder; FrmSK5033_設定 also rewrites this file.
    ''' </summary>
    Public mstr画面定義_File As String
    Public gudtCommandData() As udtCommandData
    ''' <summary>
    ''' Definition arrays indexed from 1 (checks 1 to 2, radios 1 to 3, items 1 to 24); the caller
    ''' must fill them before ShowDialog because Load reads them.
    ''' </summary>
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudt項目Data() As udt項目Data
    ''' <summary>
    ''' Copied from modSK5033 in Load and replaced by sub担当者変更 when a valid code is entered.
    ''' </summary>
    Public glngIni担当者 As Long
    ''' <summary>True の間は Lost のチェックをしない(中止時)</summary>
    Public mblnChk_Cancel As Boolean
    ''' <summary>入力エラーが残っている</summary>
    Public mblnERR_On As Boolean
    ''' <summary>
    ''' Passed to the season master in Load, so it must be set before the form is shown.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    Public gobjCommDB As ClsCommDB
    ''' <summary>使えるファンクションキー(1～24)</summary>
    Public Fkey(24) As Boolean

    Public WithEvents CntHP As New CntHP
    Public WithEvents CntFP As New CntFP

    '項目1～23 の From・To
    Public txt店舗From As New NnsTextBox.NnsTextBox, txt店舗To As New NnsTextBox.NnsTextBox
    Public txt年月From As New NnsTextBox.NnsTextBox, txt年月To As New NnsTextBox.NnsTextBox
    Public txt日付From As New NnsTextBox.NnsTextBox, txt日付To As New NnsTextBox.NnsTextBox
    Public txt大分類From As New NnsTextBox.NnsTextBox, txt大分類To As New NnsTextBox.NnsTextBox
    Public txt分類From As New NnsTextBox.NnsTextBox, txt分類To As New NnsTextBox.NnsTextBox
    Public txt部門From As New NnsTextBox.NnsTextBox, txt部門To As New NnsTextBox.NnsTextBox
    Public txt仕入先From As New NnsTextBox.NnsTextBox, txt仕入先To As New NnsTextBox.NnsTextBox
    Public txtメーカーFrom As New NnsTextBox.NnsTextBox, txtメーカーTo As New NnsTextBox.NnsTextBox
    Public txt商品From As New NnsTextBox.NnsTextBox, txt商品To As New NnsTextBox.NnsTextBox
    Public txt得意先From As New NnsTextBox.NnsTextBox, txt得意先To As New NnsTextBox.NnsTextBox
    Public txt担当者From As New NnsTextBox.NnsTextBox, txt担当者To As New NnsTextBox.NnsTextBox
    Public txtクラスFrom As New NnsTextBox.NnsTextBox, txtクラスTo As New NnsTextBox.NnsTextBox
    Public txt委託From As New NnsTextBox.NnsTextBox, txt委託To As New NnsTextBox.NnsTextBox
    Public txtレポートFrom As New NnsTextBox.NnsTextBox, txtレポートTo As New NnsTextBox.NnsTextBox
    Public txtレジFrom As New NnsTextBox.NnsTextBox, txtレジTo As New NnsTextBox.NnsTextBox
    Public txt品番From As New NnsTextBox.NnsTextBox, txt品番To As New NnsTextBox.NnsTextBox
    Public txtカラーFrom As New NnsTextBox.NnsTextBox, txtカラーTo As New NnsTextBox.NnsTextBox
    Public txtサイズFrom As New NnsTextBox.NnsTextBox, txtサイズTo As New NnsTextBox.NnsTextBox
    Public txt季節From As New NnsTextBox.NnsTextBox, txt季節To As New NnsTextBox.NnsTextBox
    Public txt年月日From As New NnsTextBox.NnsTextBox, txt年月日To As New NnsTextBox.NnsTextBox
    Public txt年月日２From As New NnsTextBox.NnsTextBox, txt年月日２To As New NnsTextBox.NnsTextBox
    Public txt年月日３From As New NnsTextBox.NnsTextBox, txt年月日３To As New NnsTextBox.NnsTextBox
    Public txt年月日４From As New NnsTextBox.NnsTextBox, txt年月日４To As New NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Points at the label of item 2 once sub項目_作成 has run; Nothing before Load.
    ''' </summary>
    Public lbl年月 As Label

    '自由選択一覧
    Public gFrm店舗選択 As New Frm店舗選択
    Public gFrm部門選択 As New Frm部門選択
    Public gFrm仕入選択 As New Frm仕入選択
    Public gFrmメーカー選択 As New Frmメーカー選択
    Public gFrm季節選択 As New Frm季節選択

    Public rbn1_1 As RadioButton
    Public rbn2_1 As RadioButton

    ''' <summary>
    ''' Index 0 is Nothing and index 24 is a box held in no named field, so loops over 1 to 24 treat
    ''' every item alike.
    ''' </summary>
    Private mtxtFrom() As NnsTextBox.NnsTextBox
    Private mtxtTo() As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Index 0 is unused in these arrays; mrbn is group 1 to 3 by button 1 to 8, mchk group 1 to 2
    ''' by button 1 to 8.
    ''' </summary>
    Private mlbl項目(24) As Label
    Private mrbn(3, 8) As RadioButton
    Private mchk(2, 8) As CheckBox
    ''' <summary>
    ''' This form keeps its own season master; the other masters are shared globals.
    ''' </summary>
    Private mobjKisetu As New ClsKisetu
    '開始時の値(中止で戻す)
    Private mstrFrom初期値(24) As String
    ''' <summary>
    ''' Captured in Shown, after the caller's start-up handlers have filled the boxes.
    ''' </summary>
    Private mstrTo初期値(24) As String
    ''' <summary>入力エラーのボックス(先頭が最後のエラー)</summary>
    Private mcolERR As New List(Of NnsTextBox.NnsTextBox)
#End Region

#Region "コンストラクタ"
    Public Sub New()
        MyBase.New()
        ' Field initializers have already run when this body starts, so every named box exists
        ' here.
        mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From,
            txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From,
            txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From,
            txt年月日２From, txt年月日３From, txt年月日４From, New NnsTextBox.NnsTextBox}
        mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To,
            txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To,
            txtレポートTo, txtレジTo, txt品番To, txtカラーTo, txtサイズTo, txt季節To, txt年月日To,
            txt年月日２To, txt年月日３To, txt年月日４To, New NnsTextBox.NnsTextBox}

        Me.ClientSize = New Size(1024, 740)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        ' KeyPreview lets the form's KeyDown see function keys before the focused box does.
        Me.KeyPreview = True
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)
    End Sub
#End Region

#Region "イベントプロシージャ"
    ''' <summary>
    ''' 画面定義が渡された後(ShowDialog)に項目とグループを並べる。
    ''' </summary>
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Load runs on first show, so the caller's definition arrays and connection are in place
        ' by now.
        Me.glngIni担当者 = modSK5033.glngIni担当者
        mobjKisetu.mcnnMate = Me.mcnnMate
        Call sub項目_作成()
        Call subグループ_作成()
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Dim intI As Integer

        ' Both handlers run synchronously; whatever they write into the boxes becomes the value F3
        ' restores.
        RaiseEvent Frmプリント範囲_ShownGo()
        RaiseEvent Frmプリント範囲_Disp_New_Go()
        For intI = 1 To 24
            mstrFrom初期値(intI) = mtxtFrom(intI).Text
            mstrTo初期値(intI) = mtxtTo(intI).Text
        Next
    End Sub

    ''' <summary>
    ''' F1～F12、Shift+F1～F12(13～24)。
    ''' </summary>
    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' F1 to F12 are consecutive in Keys, so Shift+F5 gives 5 + 12 = 17.
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' Handled keeps the key from reaching the focused control.
            e.Handled = True
            Call subFkey_Out(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        End If
    End Sub

    Private Sub CntFP_cntFP_Click(ByVal intKey As Integer) Handles CntFP.cntFP_Click
        ' Button clicks take the same path, so Fkey gating and the input check apply to them too.
        Call subFkey_Out(intKey)
    End Sub

    Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag is the item number for boxes and 101 to 105 for lists.
        RaiseEvent Frmプリント範囲_Got(CInt(CType(sender, Control).Tag))
    End Sub

    ''' <summary>
    ''' 中止中でなければ入力をチェックしてから Lost を上げる。
    ''' </summary>
    Private Sub txt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        ' During cancel the check is skipped but Lost is still raised; lists are never checked
        ' here.
        If TypeOf sender Is NnsTextBox.NnsTextBox And mblnChk_Cancel = False Then
            Call sub入力チェック(CType(sender, NnsTextBox.NnsTextBox))
        End If
        RaiseEvent Frmプリント範囲_Lost(CInt(CType(sender, Control).Tag))
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
    End Sub

    ''' <summary>
    ''' Enter で入力確定(TxtIn)し、次の項目へ進む。
    ''' </summary>
    Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' SuppressKeyPress stops the key from reaching the box; focus then moves in TabIndex
            ' order, wrapping at the end.
            e.SuppressKeyPress = True
            RaiseEvent Frmプリント範囲_TxtIn(CInt(CType(sender, Control).Tag))
            Me.SelectNextControl(CType(sender, Control), True, True, True, True)
        End If
    End Sub

    Private Sub rbn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim rbn As RadioButton = CType(sender, RadioButton)

        ' A new selection fires this for the old button too; only the newly checked one is
        ' reported, so each selection raises one event.
        If rbn.Checked = False Then
            Exit Sub
        End If
        ' Parent.Tag is the group number set in fncグループ.
        Select Case CInt(rbn.Parent.Tag)
            Case 1
                RaiseEvent Frmプリント範囲_Rbn1Chg(CInt(rbn.Tag))
            Case 2
                RaiseEvent Frmプリント範囲_Rbn2Chg(CInt(rbn.Tag))
            Case 3
                RaiseEvent Frmプリント範囲_Rbn3Chg(CInt(rbn.Tag))
        End Select
    End Sub

    Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim chk As CheckBox = CType(sender, CheckBox)

        ' Raised on both checking and unchecking; handlers read the state themselves.
        Select Case CInt(chk.Parent.Tag)
            Case 1
                RaiseEvent Frmプリント範囲_Chk1Chg(CInt(chk.Tag))
            Case 2
                RaiseEvent Frmプリント範囲_Chk2chg(CInt(chk.Tag))
        End Select
    End Sub
#End Region

#Region "ファンクションキー"
    ''' <summary>
    ''' 使えるキーだけ呼び出し元へ知らせる。
    ''' </summary>
    ''' <summary>
    ''' 使えるキーだけ処理する。中止(3)以外は入力中のボックスを先にチェックする。
    ''' 3 中止と 13 担当者はこの画面で行い、どのキーも呼び出し元へ知らせる。
    ''' </summary>
    Private Sub subFkey_Out(ByVal intKey As Integer)
        ' A disabled key does nothing at all, not even the event.
        If Fkey(intKey) = False Then
            Exit Sub
        End If
        ' Checking the active box first keeps mblnERR_On current before the caller acts; cancel
        ' skips it because sub中止 restores the values anyway.
        If intKey <> 3 And TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then
            Call sub入力チェック(CType(Me.ActiveControl, NnsTextBox.NnsTextBox))
        End If
        Select Case intKey
            Case 3
                Call sub中止()
            Case 13
                Call sub担当者変更()
        End Select
        ' Raised after 3 and 13 have been handled here, so the caller sees the restored or changed
        ' state.
        RaiseEvent Frmプリント範囲_Out(intKey)
    End Sub

    ''' <summary>
    ''' 中止: ボックス・一覧・ラジオ・チェックを開始時の値に戻し、エラーを消す。
    ''' 戻す間の Lost ではチェックしない。
    ''' </summary>
    Private Sub sub中止()
        Dim intI As Integer
        Dim intN As Integer

        ' Restoring text and moving focus raise Leave; the flag stops those from being checked,
        ' while TextChanged still raises Txtchg for each restored box.
        mblnChk_Cancel = True
        For intI = 1 To 24
            mtxtFrom(intI).Text = mstrFrom初期値(intI)
            mtxtTo(intI).Text = mstrTo初期値(intI)
        Next
        For Each cnt一覧 As Cnt自由選択 In {gFrm店舗選択, gFrm部門選択, gFrm仕入選択, gFrmメーカー選択, gFrm季節選択}
            cnt一覧.subList_Clear()
        Next
        For intI = 1 To 3
            For intN = 1 To 8
                mrbn(intI, intN).Checked = False
            Next
            ' All buttons are unchecked first, then only button 1 is restored; with mblnchkNm1_Chk
            ' False the group ends with none selected.
            mrbn(intI, 1).Checked = gudtラジオボックス項目Data(intI).mblnchkNm1_Chk
        Next
        For intI = 1 To 2
            For intN = 1 To 8
                mchk(intI, intN).Checked = False
            Next
            ' Buttons 2 to 8 start unchecked in subグループ_作成, so leaving them unchecked matches the
            ' start state.
            mchk(intI, 1).Checked = gudtチェックボックス項目Data(intI).mblnchkNm1_Chk
        Next
        mcolERR.Clear()
        mblnERR_On = False
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        ' Nothing as the start control focuses the first control in tab order.
        Me.SelectNextControl(Nothing, True, True, True, True)
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' 担当者(Shift+F1): コードを聞き、担当者マスタにあればヘッダーと glngIni担当者 に入れる。
    ''' 無いときはメッセージを出して元のままにする。
    ''' </summary>
    Private Sub sub担当者変更()
        Dim strCd As String
        Dim lngCd As Long

        ' The current code is offered padded to five digits, 42 as "00042". InputBox also returns
        ' "" on Cancel, so both exit without a message.
        strCd = InputBox("担当者コードを入力してください。", "担当者", Format(glngIni担当者, "00000"))
        If strCd = "" Then
            Exit Sub
        End If
        gobjTanto.mintKaisya = gintIni会社
        ' Non-numeric input skips the lookup and falls through to the message.
        If Long.TryParse(strCd, lngCd) Then
            gobjTanto.mlngCd = lngCd
            If gobjTanto.fnc担当者_Check() = True Then
                glngIni担当者 = lngCd
                ' Header label 8 holds the staff code.
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
                Exit Sub
            End If
        End If
        ' Message 30 covers both a non-numeric and an unknown code; if that message is not found
        ' nothing is shown.
        If gobjCommDB.FncGET_MSG(30, 30) = True Then
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            CntFP.cntsubFP_Disp(5)
        End If
    End Sub

    ''' <summary>
    ''' Fkey() をキーボタンの使用可否に写して表示する。
    ''' </summary>
    Public Sub subFkey_Function()
        Dim intI As Integer

        For intI = 1 To 24
            ' The buttons are enabled or disabled to match; visibility still depends on their
            ' names.
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        Call CntFP.cntsubFP_Disp(1)
    End Sub
#End Region

#Region "入力チェック"
    ''' <summary>
    ''' ボックスをチェックし、エラーなら mblnERR_On を立てて項目のメッセージ(Memo1)を出す。
    ''' 直ればエラーから外し、残りのエラーが無ければメッセージを消す。
    ''' </summary>
    Private Sub sub入力チェック(ByVal txt As NnsTextBox.NnsTextBox)
        If fnc入力チェック(txt) = True Then
            ' A valid box that was not in the list changes nothing, so another box's message stays
            ' up.
            If mcolERR.Remove(txt) = False Then
                Exit Sub
            End If
        Else
            mcolERR.Remove(txt)
            ' Moving the box to the front makes its message the one shown: if A then B fail, the
            ' list is B, A and B's message shows; once B is fixed, A's shows.
            mcolERR.Insert(0, txt)
        End If
        mblnERR_On = (mcolERR.Count > 0)
        CntFP.mcntFPstrMsg = ""
        If mblnERR_On Then
            ' Tag gives the item number, so From and To share one message.
            CntFP.mcntFPstrMsg = gudt項目Data(CInt(mcolERR(0).Tag)).mstrMemo1.Trim
        End If
        CntFP.cntsubFP_Disp(5)
    End Sub

    ''' <summary>
    ''' 日付(Note 2)は yyyymmdd か yyyy/MM/dd を受けて yyyy/MM/dd で表示し、yyyymmdd が InitFrom～InitTo か見る。
    ''' 数字は空でなく NnsMaxByte 桁までで InitFrom～InitTo か見る。品番(16)は NnsMaxByte バイトまで。
    ''' </summary>
    Private Function fnc入力チェック(ByVal txt As NnsTextBox.NnsTextBox) As Boolean
        ' From and To of an item share one definition, so the same rules apply to both.
        Dim intI As Integer = CInt(txt.Tag)
        Dim datDate As Date
        Dim lngValue As Long

        With gudt項目Data(intI)
            Select Case txt.mintNnsType
                Case 0
                    ' Counted in Shift_JIS bytes, so a full-width character takes two; an empty
                    ' box passes and no range check is made.
                    Return Encoding.GetEncoding("Shift_JIS").GetByteCount(txt.Text) <= .mintNnsMaxByte
                Case 2
                    If Date.TryParseExact(txt.Text, {"yyyyMMdd", "yyyy/MM/dd"}, Nothing, Globalization.DateTimeStyles.None, datDate) = False Then
                        Return False
                    End If
                    ' The box is rewritten with slashes, which raises TextChanged when the text
                    ' differs: eight typed digits come back as yyyy/MM/dd.
                    txt.Text = Format(datDate, "yyyy/MM/dd")
                    lngValue = CLng(Format(datDate, "yyyyMMdd"))
                Case Else
                    ' Only digits are allowed, so a minus sign or a space fails; the length limit
                    ' here counts characters.
                    If txt.Text = "" Or txt.Text.Length > .mintNnsMaxByte Or Not txt.Text.All(AddressOf Char.IsDigit) Then
                        Return False
                    End If
                    lngValue = CLng(txt.Text)
            End Select
            ' Inclusive range: with InitFrom 1 and InitTo 999, "999" passes and "1000" fails.
            ' Dates compare as yyyymmdd numbers.
            Return lngValue >= .mlngInitFrom And lngValue <= .mlngInitTo
        End With
    End Function
#End Region

#Region "自由選択"
    Public Sub Sub店舗自由選択()
        ' Reloading replaces the items and clears every selection.
        gFrm店舗選択.subList_Set(gobjTenpo.fnc店舗_一覧(gintIni会社))
    End Sub

    Public Sub Sub部門自由選択()
        gFrm部門選択.subList_Set(gobjBumon.fnc部門_一覧(gintIni会社))
    End Sub

    Public Sub Subメーカー自由選択()
        gFrmメーカー選択.subList_Set(gobjMaker.fncメーカー_一覧(gintIni会社))
    End Sub

    Public Sub Sub季節自由選択()
        ' Uses the form's own season master, which got its connection in Load.
        gFrm季節選択.subList_Set(mobjKisetu.fnc季節_一覧(gintIni会社))
    End Sub

    ''' <summary>
    ''' 自由選択一覧を持つ項目No(店舗 1・アイテム 6・仕入先 7・ブランド 8・シーズン 19)の一覧と
    ''' Got の番号(101～105)。ほかの項目は Nothing。
    ''' </summary>
    Private Function fnc自由選択(ByVal intI As Integer, ByRef intNo As Integer) As Cnt自由選択
        Select Case intI
            Case 1
                intNo = 101
                Return gFrm店舗選択
            Case 6
                intNo = 102
                Return gFrm部門選択
            Case 7
                intNo = 103
                Return gFrm仕入選択
            Case 8
                intNo = 104
                Return gFrmメーカー選択
            Case 19
                intNo = 105
                Return gFrm季節選択
        End Select
        Return Nothing
    End Function
#End Region

#Region "画面作成"
    ''' <summary>
    ''' フラグ 1 の項目は見出し・From・To(ToTxtFlag 1)を、10・11 は自由選択一覧を PosX・PosY に並べる。
    ''' フラグ 0 の項目も作るが表示しない。
    ''' </summary>
    Private Sub sub項目_作成()
        Dim intI As Integer
        Dim intNo As Integer
        Dim intWidth As Integer
        Dim cnt一覧 As Cnt自由選択

        ' Label and both boxes are made for all 24 items, hidden ones included, so mtxtFrom and
        ' mtxtTo always hold real controls.
        For intI = 1 To 24
            With gudt項目Data(intI)
                mlbl項目(intI) = New Label
                mlbl項目(intI).TextAlign = ContentAlignment.MiddleRight
                ' Right-aligned label ending 5 pixels left of the From box.
                mlbl項目(intI).SetBounds(.mintPosX - 165, .mintPosY, 160, 22)
                mlbl項目(intI).Text = .mstrName.Trim
                mlbl項目(intI).Visible = (.mintFlag <> 0)
                Me.Controls.Add(mlbl項目(intI))

                ' Width allows 9 pixels per byte, at least two: MaxByte 6 gives 66 pixels, and the
                ' To box starts at PosX + 96.
                intWidth = Math.Max(.mintNnsMaxByte, 2) * 9 + 12
                mtxtFrom(intI).SetBounds(.mintPosX, .mintPosY, intWidth, 22)
                mtxtTo(intI).SetBounds(.mintPosX + intWidth + 30, .mintPosY, intWidth, 22)
                mtxtFrom(intI).Visible = (.mintFlag = 1)
                mtxtTo(intI).Visible = (.mintFlag = 1 And .mintToTxtFlag = 1)
                ' From gets Index * 2 and To Index * 2 + 1, so Enter goes From, To, then the next
                ' item.
                mtxtFrom(intI).TabIndex = .mintIndex * 2
                mtxtTo(intI).TabIndex = .mintIndex * 2 + 1
                ' Item 16 is a text item: it keeps its box type and takes its start text from the
                ' string fields.
                If intI = 16 Then
                    mtxtFrom(intI).Text = .mstrInitFrom.Trim
                    mtxtTo(intI).Text = .mstrInitTo
                ' Date boxes get no MaxLength and no start text here.
                ElseIf .mintNoteFlag = 2 Then
                    mtxtFrom(intI).mintNnsType = 2
                    mtxtTo(intI).mintNnsType = 2
                Else
                    mtxtFrom(intI).mintNnsType = 1
                    mtxtTo(intI).mintNnsType = 1
                    ' MaxLength is at least 1; start text comes from the range, so InitFrom 0 and
                    ' InitTo 9999 show "0" and "9999".
                    mtxtFrom(intI).MaxLength = Math.Max(.mintNnsMaxByte, 1)
                    mtxtTo(intI).MaxLength = Math.Max(.mintNnsMaxByte, 1)
                    mtxtFrom(intI).Text = CStr(.mlngInitFrom)
                    mtxtTo(intI).Text = CStr(.mlngInitTo)
                End If
                ' Both boxes carry the item number, so their events do not tell From from To.
                Call sub入力_登録(mtxtFrom(intI), intI)
                Call sub入力_登録(mtxtTo(intI), intI)

                cnt一覧 = fnc自由選択(intI, intNo)
                If cnt一覧 IsNot Nothing Then
                    cnt一覧.SetBounds(.mintPosX, .mintPosY, 700, fnc一覧高さ(.mintPosY))
                    ' Flags 10 and 11 show the list in place of the boxes, which stay hidden
                    ' because the flag is not 1; the label still shows.
                    cnt一覧.Visible = (.mintFlag = 10 Or .mintFlag = 11)
                    ' Shares the TabIndex of the From box, which is hidden for these flags.
                    cnt一覧.TabIndex = .mintIndex * 2
                    ' The list's Tag is 101 to 105, which its Got, Lost and TxtIn events report.
                    Call sub入力_登録(cnt一覧, intNo)
                End If
            End With
        Next
        lbl年月 = mlbl項目(2)
    End Sub

    Private Sub sub入力_登録(ByVal cnt As Control, ByVal intNo As Integer)
        cnt.Tag = intNo
        AddHandler cnt.Enter, AddressOf txt_Enter
        AddHandler cnt.Leave, AddressOf txt_Leave
        AddHandler cnt.KeyDown, AddressOf txt_KeyDown
        ' Lists get no TextChanged handler, so they never raise Txtchg.
        If TypeOf cnt Is TextBox Then
            AddHandler cnt.TextChanged, AddressOf txt_TextChanged
        End If
        Me.Controls.Add(cnt)
    End Sub

    ''' <summary>
    ''' 一覧の高さ: 下に並ぶ次の項目・グループの手前まで(最大 120)。
    ''' </summary>
    Private Function fnc一覧高さ(ByVal intPosY As Integer) As Integer
        ' With nothing closer below, the list is 120 pixels high.
        Dim intNext As Integer = intPosY + 124
        Dim intI As Integer

        For intI = 1 To 24
            ' Only visible items and groups below this one limit the height: PosY 200 with the
            ' next item at 260 gives 56.
            If gudt項目Data(intI).mintFlag <> 0 And gudt項目Data(intI).mintPosY > intPosY Then
                intNext = Math.Min(intNext, gudt項目Data(intI).mintPosY)
            End If
        Next
        For intI = 1 To 3
            If gudtラジオボックス項目Data(intI).mintFlag = 1 And gudtラジオボックス項目Data(intI).mintLocationY > intPosY Then
                intNext = Math.Min(intNext, gudtラジオボックス項目Data(intI).mintLocationY)
            End If
        Next
        For intI = 1 To 2
            If gudtチェックボックス項目Data(intI).mintFlag = 1 And gudtチェックボックス項目Data(intI).mintLocationY > intPosY Then
                intNext = Math.Min(intNext, gudtチェックボックス項目Data(intI).mintLocationY)
            End If
        Next
        Return intNext - intPosY - 4
    End Function

    ''' <summary>
    ''' ラジオグループ 1～3 とチェックグループ 1～2。フラグ 1 のグループを表示し、ボタンは
    ''' mblnchkNm{n}Flag のものを表示する。最初のボタンは mblnchkNm1_Chk で選ぶ。
    ''' </summary>
    Private Sub subグループ_作成()
        Dim intG As Integer
        Dim intN As Integer
        Dim gbx As GroupBox

        For intG = 1 To 3
            ' Every group and all eight buttons are made even when hidden, so mrbn and mchk have
            ' no empty slots.
            gbx = fncグループ(gudtラジオボックス項目Data(intG), intG)
            For intN = 1 To 8
                mrbn(intG, intN) = New RadioButton
                Call subボタン_配置(mrbn(intG, intN), gbx, gudtラジオボックス項目Data(intG), intN)
                AddHandler mrbn(intG, intN).CheckedChanged, AddressOf rbn_CheckedChanged
            Next
            ' The handler is already attached, so when the flag is True this raises the group's
            ' Rbn event with 1 during Load.
            mrbn(intG, 1).Checked = gudtラジオボックス項目Data(intG).mblnchkNm1_Chk
        Next
        For intG = 1 To 2
            gbx = fncグループ(gudtチェックボックス項目Data(intG), intG)
            For intN = 1 To 8
                mchk(intG, intN) = New CheckBox
                Call subボタン_配置(mchk(intG, intN), gbx, gudtチェックボックス項目Data(intG), intN)
                AddHandler mchk(intG, intN).CheckedChanged, AddressOf chk_CheckedChanged
            Next
            ' Likewise raises the group's Chk event with 1 during Load when the flag is True.
            mchk(intG, 1).Checked = gudtチェックボックス項目Data(intG).mblnchkNm1_Chk
        Next
        rbn1_1 = mrbn(1, 1)
        rbn2_1 = mrbn(2, 1)
    End Sub

    Private Function fncグループ(ByVal udt As udtボックス項目Data, ByVal intG As Integer) As GroupBox
        Dim gbx As New GroupBox

        gbx.Text = udt.mstrGbxNm.Trim
        ' The group number read back by rbn_CheckedChanged and chk_CheckedChanged.
        gbx.Tag = intG
        gbx.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
        gbx.Visible = (udt.mintFlag = 1)
        Me.Controls.Add(gbx)
        Return gbx
    End Function

    ''' <summary>
    ''' グループ定義の n 番目(mblnchkNm{n}Flag・_X・_Y・mstrchkNm{n})でボタンを置く。
    ''' </summary>
    Private Sub subボタン_配置(ByVal btn As ButtonBase, ByVal gbx As GroupBox, ByVal udt As udtボックス項目Data, ByVal intN As Integer)
        Dim typ As Type = GetType(udtボックス項目Data)

        btn.Tag = intN
        btn.AutoSize = True
        ' Fields are found by name, for button 3 mintchkNm3_X, mintchkNm3_Y, mstrchkNm3 and
        ' mblnchkNm3Flag; udtボックス項目Data must have all four for 1 to 8, or GetField returns Nothing
        ' and this line throws.
        btn.Location = New Point(CInt(typ.GetField("mintchkNm" & intN & "_X").GetValue(udt)), CInt(typ.GetField("mintchkNm" & intN & "_Y").GetValue(udt)))
        btn.Text = CStr(typ.GetField("mstrchkNm" & intN).GetValue(udt))
        btn.Visible = CBool(typ.GetField("mblnchkNm" & intN & "Flag").GetValue(udt))
        gbx.Controls.Add(btn)
    End Sub
#End Region

End Class
