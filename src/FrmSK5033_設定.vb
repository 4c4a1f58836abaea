''' <summary>
''' 設定画面(Shift+F5)。帳票のプリンター(インストール済みのものか、入力した名前)を選び、
''' gstrPrinterNm と画面定義の Xmlプリンター に残す。キャンセルでは何も変えない。
''' </summary>
Public Class FrmSK5033_設定
    Inherits System.Windows.Forms.Form

#Region "変数定義"
    ''' <summary>
    ''' A default ComboBox accepts typed text, which is how a printer name outside the installed
    ''' list can be entered.
    ''' </summary>
    Public cmbプリンター As New ComboBox
    Public WithEvents btnOK As New Button
    Public btnCancel As New Button
#End Region

    Public Sub New()
        Dim lbl As New Label
        Dim strPrinter As String

        Me.Text = "設定"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(430, 100)
        lbl.Text = "プリンター:"
        lbl.SetBounds(12, 18, 85, 22)
        cmbプリンター.SetBounds(100, 15, 315, 24)
        For Each strPrinter In Printing.PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strPrinter)
        Next
        ' Shows the current printer even when it is not in the installed list.
        cmbプリンター.Text = gstrPrinterNm
        btnOK.Text = "OK"
        btnOK.SetBounds(230, 60, 85, 28)
        ' DialogResult closes the dialog after the Click handler has run, so the file and header
        ' are updated before ShowDialog returns OK.
        btnOK.DialogResult = DialogResult.OK
        btnCancel.Text = "キャンセル"
        btnCancel.SetBounds(330, 60, 85, 28)
        btnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange({lbl, cmbプリンター, btnOK, btnCancel})
    End Sub

    ''' <summary>
    ''' 画面定義ファイルの Xmlプリンター を書き換え、ヘッダーにも出す。
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' The same screen definition file Frmプリント範囲 was given, under the application folder.
        Dim strFile As String = gstrAPL_PATH + gFrmプリント範囲.mstr画面定義_File
        Dim serializer As New XmlSerializer(GetType(mFrmSK5033.XmlData))
        Dim encShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim xml画面定義 As mFrmSK5033.XmlData

        ' Read, change one field, write back, so every other screen setting in the file is kept.
        Using xoReader As New StreamReader(strFile, encShift_JIS)
            xml画面定義 = DirectCast(serializer.Deserialize(xoReader), mFrmSK5033.XmlData)
        End Using
        xml画面定義.Xmlプリンター = cmbプリンター.Text.Trim
        ' Written back in Shift_JIS, the encoding it was read with.
        Using xoWriter As New StreamWriter(strFile, False, encShift_JIS)
            serializer.Serialize(xoWriter, xml画面定義)
        End Using

        ' The global changes only after the file write has succeeded.
        gstrPrinterNm = xml画面定義.Xmlプリンター
        ' Header label 11 is the printer display.
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
    End Sub

End Class
