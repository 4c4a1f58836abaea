''' <summary>
''' 起動と終了。
''' </summary>
Public Class 起動Tests

    ''' <summary>
    ''' Unlike the other classes, this one does not call subData_Set.
    ''' </summary>
    Public Sub New()
        subDB_New()
    End Sub

    <Fact>
    Public Sub 起動すると範囲画面を定義どおりに出し_画面定義が無ければ既定値で書く()
        Dim strVER As String = ""

        subRun(
            Sub(frm)
                ' Header slots 0 and 1 hold the title and 本部, and slots 3–8 the store, terminal
                ' and staff labels with their values. Slot 2 holds the version, checked after the
                ' run.
                Assert.Equal("SK5033発注進行明細表", frm.Text)
                Assert.Equal({"発 注 進 行 明 細 表", "本部", "店舗番号:", "1", "端末番号:", "1", "担当者:", "00001"},
                             {frm.CntHP.mcntHP_NAME(0).Trim, frm.CntHP.mcntHP_NAME(1), frm.CntHP.mcntHP_NAME(3), frm.CntHP.mcntHP_NAME(4),
                              frm.CntHP.mcntHP_NAME(5), frm.CntHP.mcntHP_NAME(6), frm.CntHP.mcntHP_NAME(7), frm.CntHP.mcntHP_NAME(8)})
                strVER = frm.CntHP.mcntHP_NAME(2)
                ' These function keys are enabled by the definition, and F9 is not.
                For Each intKey As Integer In {1, 3, 5, 6, 7, 8, 13, 17}
                    Assert.True(frm.Fkey(intKey), "F" & intKey)
                Next
                Assert.False(frm.Fkey(9))
                Assert.Equal("終了", frm.CntFP.mcntFPstrB_NAME(1))
                Assert.Equal("設定", frm.CntFP.mcntFPstrB_NAME(17))

                Assert.True(frm.gFrm店舗選択.Visible)
                Assert.Equal({"1 本店", "2 渋谷店", "3 新宿店"}, frm.gFrm店舗選択.Items.Cast(Of String).ToArray())
                ' Fields sit 50 pixels apart (160, 210, 260), and the radio group sits at 370.
                Assert.Equal(New Point(220, 160), frm.txt日付From.Location)
                Assert.Equal(Format(Now, "yyyy/MM/dd"), frm.txt日付From.Text)
                Assert.Equal(New Point(220, 210), frm.txt部門From.Location)
                Assert.True(frm.txt部門From.Visible)
                ' Item takes a single value, so only the From box is shown.
                Assert.False(frm.txt部門To.Visible)
                Assert.True(frm.gFrm季節選択.Visible)
                Assert.Equal(New Point(220, 260), frm.gFrm季節選択.Location)
                Assert.Equal("前月発注残", frm.rbn1_1.Parent.Text)
                Assert.Equal(New Point(220, 370), frm.rbn1_1.Parent.Location)
                Assert.Equal("発注対象", frm.rbn2_1.Parent.Text)
                ' Both radio groups start on their first option.
                Assert.True(frm.rbn1_1.Checked And frm.rbn2_1.Checked)
            End Sub)

        Assert.StartsWith("Ver 1.0.0", strVER)
        ' The first start writes the default definition file.
        Assert.True(File.Exists(gstrStartupPath & "/INI/SK5033_発注進行表.xml"))
    End Sub

    <Fact>
    Public Sub F1で終わるとCSVフォルダを初期設定に書き_接続を閉じる()
        Dim cnn As NpgsqlConnection = Nothing

        subRun(
            Sub(frm)
                ' The connection is captured inside the run so that its state can be checked after
                ' F1 closes the form.
                cnn = gobjCommDB.mcnnMate
                ' This value, set just before F1, must reach the INI file on exit.
                gstrIniCSV_WRITE_PATHLast = "/tmp/sk5033"
                subKey(frm, Keys.F1)
                Assert.False(frm.Visible)
            End Sub)

        Assert.Equal(ConnectionState.Closed, cnn.State)
        Assert.Equal("/tmp/sk5033", fncINI_Read().XmlCSV_WRITE_PATHLast)
    End Sub

    <Theory>
    <InlineData("接続先が無い")>
    <InlineData("画面定義が壊れている")>
    Public Sub 起動できないときはメッセージを出して終わる(ByVal str場合 As String)
        ' These are filled by fncProcess_Run through the call and read by the asserts below.
        Dim blnMsg As Boolean
        Dim blnRange As Boolean
        Dim strErr As String = ""
        Dim intRet As Integer

        ' The callback gets the program's folder and breaks its setup before the program starts.
        intRet = fncProcess_Run(
            Sub(strDir)
                If str場合 = "接続先が無い" Then
                    ' Points the connection at a database name that does not exist.
                    subINI_Write(gstr接続_TEST.Replace("sk5033_test", "sk5033_none"), strDir)
                Else
                    ' Writes a definition that holds only a name element.
                    File.WriteAllText(strDir & "/INI/SK5033_発注進行表.xml", "<XmlData><Xml名称>壊れた定義</Xml名称></XmlData>")
                End If
            End Sub, blnMsg, blnRange, strErr)

        Assert.True(blnMsg, "メッセージが出ない")
        Assert.False(blnRange, "範囲画面が出た")
        ' The failure must end with a message, no exception text on the error stream, and exit
        ' code 0.
        Assert.DoesNotContain("Exception", strErr)
        Assert.Equal(0, intRet)
    End Sub

End Class
