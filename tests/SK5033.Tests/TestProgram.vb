Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト用の共通処理。テストＤＢ(sk5033_test)を作り、初期設定をそこへ向け、
''' プログラムを本番と同じく Application.Run(mFrmSK5033) で動かす。
''' </summary>
Public Module TestProgram

    ''' <summary>
    ''' subDB_New reaches the postgres database by replacing sk5033_test in this string, so the
    ''' database name must stay written here as that exact text.
    ''' </summary>
    Public Const gstr接続_TEST As String = "Host=127.0.0.1;Port=5432;Database=sk5033_test;Username=sk5033;Password=sk5033"
    ''' <summary>実行中に出たメッセージボックスの文言</summary>
    Public gcolMsgBox As New List(Of String)
    ''' <summary>保存ダイアログに入れるファイル名(Nothing はキャンセル)</summary>
    Public gstrSaveFile As String
    ''' <summary>入力ボックスに入れる文字(Nothing はキャンセル)</summary>
    Public gstrInput As String
    ''' <summary>そのほかに開いた画面(設定画面など)を操作する</summary>
    Public gactDialog As Action(Of Form)

    ''' <summary>
    ''' Once set, subDB_New only empties tables, so the database is dropped, created and given the
    ''' schema once per test process.
    ''' </summary>
    Private mblnDB作成済 As Boolean

    ''' <summary>プログラムの置き場所(初期設定と画面定義を読むフォルダ)</summary>
    Public ReadOnly Property gstrStartupPath As String
        Get
            Return Application.StartupPath
        End Get
    End Property

#Region "ＤＢ"
    ''' <summary>
    ''' テストＤＢを作り直し、スキーマと店舗などのマスタを入れ、初期設定をテストＤＢへ向ける。
    ''' </summary>
    Public Sub subDB_New()
        If mblnDB作成済 Then
            ' On reuse the listed tables are emptied in one statement, and systm, which is not
            ' truncated, gets sime set to 20, so every test starts with the same value.
            subSQL("TRUNCATE tenpo, bumon, maker, kisetu, tanto, hinban, syohn, hachu, siire; UPDATE systm SET sime = 20")
        Else
            ' DROP DATABASE cannot run on the database the session is connected to, so this
            ' connection goes to the postgres database on the same server.
            Using cnn As New NpgsqlConnection(gstr接続_TEST.Replace("sk5033_test", "postgres"))
                cnn.Open()
                Using cmd As New NpgsqlCommand("DROP DATABASE IF EXISTS sk5033_test", cnn)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "CREATE DATABASE sk5033_test"
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            subSQL(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "db", "SK5033.sql")))
            mblnDB作成済 = True
        End If
        ' Runs after either branch, so each test starts with three stores, two departments, two
        ' makers, two seasons and two staff rows.
        subSQL("INSERT INTO tenpo VALUES (1, 1, '本店'), (1, 2, '渋谷店'), (1, 3, '新宿店');" &
               "INSERT INTO bumon VALUES (1, 10, 'シャツ'), (1, 20, 'パンツ');" &
               "INSERT INTO maker VALUES (1, 100, 'ブランドＡ'), (1, 200, 'ブランドＢ');" &
               "INSERT INTO kisetu VALUES (1, 1, '春夏'), (1, 2, '秋冬');" &
               "INSERT INTO tanto VALUES (1, 1, '山田'), (1, 2, '佐藤');")
        subINI_Write(gstr接続_TEST)
        ' Removes a screen definition that an earlier test may have edited, so those edits do not
        ' carry over.
        File.Delete(gstrStartupPath & "/INI/SK5033_発注進行表.xml")
    End Sub

    ''' <summary>
    ''' 発注と仕入の明細(締日 20、基準日 2026/12/16 の月度 2026/11/21～12/20)。
    ''' 1001 は仕入 5001 で答えられ、1002・1003・1004 は答えられず、5002 は発注の無い仕入。
    ''' 901 は前月の発注残、902 は前月の仕入済み。
    ''' </summary>
    Public Sub subData_Set()
        ' Call this after subDB_New, which empties these tables; calling it a second time without
        ' subDB_New inserts every row again.
        subSQL("INSERT INTO hinban VALUES (1, 100, 'A-001', 'シャツＡ'), (1, 100, 'A-002', 'シャツＢ'), (1, 200, 'B-001', 'パンツＡ'), (1, 200, 'B-009', 'パンツＺ');" &
               "INSERT INTO syohn VALUES (1, 1, 4900000000011, 23), (1, 1, 4900000000028, 5);" &
               "INSERT INTO hachu VALUES" &
               " (1, 1, 20261101, 1001, 1, 100, 'A-001', 23, 10, 1, 0, 1000, 500, 1100, 550, 10, 20261201, 20261130, 0)," &
               " (1, 1, 20261101, 1002, 1, 100, 'A-002', 23, 10, 1, 1, 1200, 600, 1320, 660, 5, 20261205, 20261205, 0)," &
               " (1, 2, 20261105, 1003, 1, 100, 'A-001', 23, 10, 1, 0, 1000, 500, 1100, 550, 6, 20261210, 20261215, 0)," &
               " (1, 1, 20261102, 1004, 1, 200, 'B-001', 5, 10, 2, 0, 3000, 1500, 3300, 1650, 7, 20261203, 20261225, 0)," &
               " (1, 1, 20261010, 901, 1, 200, 'B-001', 5, 10, 2, 0, 3000, 1500, 3300, 1650, 4, 20261101, 20261101, 0)," &
               " (1, 1, 20261012, 902, 1, 200, 'B-001', 5, 10, 2, 0, 3000, 1500, 3300, 1650, 2, 20261105, 20261105, 20261120);" &
               "INSERT INTO siire VALUES" &
               " (1, 1, 20261210, 5001, 1, 4900000000011, 100, 'A-001', 10, 1, 20261101, 1001, 1000, 500, 8)," &
               " (1, 1, 20261212, 5002, 1, 4900000000028, 200, 'B-009', 10, 1, 0, 0, 2000, 900, 3);")
    End Sub

    ''' <summary>
    ''' 基準日とアイテムを入れて出力キーを押す。
    ''' </summary>
    Public Sub subOut(ByVal frm As Frmプリント範囲, ByVal keyData As Keys, Optional ByVal str基準日 As String = "2026/12/16", Optional ByVal strアイテム As String = "10")
        ' The boxes are filled directly and the key then goes through subKey, so the form's
        ' KeyDown handling reads them as if they had been typed.
        frm.txt日付From.Text = str基準日
        frm.txt部門From.Text = strアイテム
        subKey(frm, keyData)
    End Sub

    ''' <summary>
    ''' 統合した行の値(列名)を並び順に。
    ''' </summary>
    Public Function fncMain(ByVal strCol As String) As Object()
        Return gdtbMain.Rows.Cast(Of DataRow).Select(Function(row) row(strCol)).ToArray()
    End Function

    Public Sub subSQL(ByVal strSQL As String)
        Using cnn As New NpgsqlConnection(gstr接続_TEST)
            cnn.Open()
            Using cmd As New NpgsqlCommand(strSQL, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' 出荷した初期設定を接続文字列だけ変えてプログラムの置き場所へ書く。
    ''' </summary>
    Public Sub subINI_Write(ByVal str接続 As String, Optional ByVal strPATH As String = Nothing)
        Dim objCommDB As New ClsCommDB

        ' Starting at the test assembly folder makes pfc共通開始 read the settings shipped there; only
        ' the connection string is then changed.
        objCommDB.mstrPATH = AppDomain.CurrentDomain.BaseDirectory
        Assert.True(objCommDB.pfc共通開始())
        objCommDB.Xml初期設定.Xmlオラクル = str接続
        ' mstrPATH is moved before psb共通終了 so that call writes to the target: the startup path by
        ' default, or fncProcess_Run's temporary copy.
        objCommDB.mstrPATH = If(strPATH, gstrStartupPath)
        Directory.CreateDirectory(objCommDB.mstrPATH & "/INI")
        objCommDB.psb共通終了()
    End Sub

    Public Function fncINI_Read() As ClsCommDB.Xml初期設定Data
        Dim objCommDB As New ClsCommDB

        objCommDB.mstrPATH = gstrStartupPath
        Assert.True(objCommDB.pfc共通開始())
        Return objCommDB.Xml初期設定
    End Function
#End Region

#Region "プログラム実行"
    ''' <summary>
    ''' 共通変数を起動時の状態に戻してプログラムを動かし、範囲画面が出たら actTest を呼ぶ。
    ''' 範囲画面が残っていれば F1 で終える。actTest の失敗はここで投げ直す。
    ''' </summary>
    Public Sub subRun(ByVal actTest As Action(Of Frmプリント範囲))
        Dim errTest As Exception = Nothing
        Dim thr As Thread

        ' Rebuilds every global the program uses, so no object, form or table from an earlier run
        ' reaches this one.
        Call subGlobal_New()
        gcolMsgBox.Clear()
        gstrSaveFile = Nothing
        gstrInput = Nothing
        gactDialog = Nothing
        ' Application.Run blocks until the main form closes, and Windows Forms wants a
        ' single-threaded apartment, so the program gets its own STA thread while the test thread
        ' waits on Join.
        thr = New Thread(
            Sub()
                ' The timer ticks on this thread's message loop every 200 ms, so subDialog_Answer
                ' runs on the UI thread and can answer modal boxes that would otherwise stop the
                ' program.
                Dim tmr As New System.Windows.Forms.Timer
                tmr.Interval = 200
                AddHandler tmr.Tick, AddressOf subDialog_Answer
                tmr.Start()
                ' The form is read after subGlobal_New, so Shown is hooked on the very form this
                ' run displays.
                Dim frm As Frmプリント範囲 = gFrmプリント範囲
                AddHandler frm.Shown,
                    Sub()
                        ' The exception is kept rather than thrown, because it would not reach the
                        ' test thread from here; it is thrown again after Join, wrapped with the
                        ' original as InnerException.
                        Try
                            actTest(frm)
                        Catch ex As Exception
                            errTest = ex
                        End Try
                        ' Pressing F1 on a range form the test left open ends the program, so
                        ' Application.Run returns and Join need not wait out its two minutes.
                        If frm.Visible Then
                            subKey(frm, Keys.F1)
                        End If
                    End Sub
                Application.Run(New mFrmSK5033)
                tmr.Dispose()
            End Sub)
        thr.SetApartmentState(ApartmentState.STA)
        thr.Start()
        Assert.True(thr.Join(120000), "プログラムが終わらない")
        If errTest IsNot Nothing Then
            Throw New Exception(errTest.Message, errTest)
        End If
    End Sub

    ''' <summary>
    ''' キーを押す(フォームやボックスの KeyDown を通す)。
    ''' </summary>
    Public Sub subKey(ByVal cnt As Control, ByVal keyData As Keys)
        ' OnKeyDown is protected, so it is called by reflection; the call still reaches overrides,
        ' so the form handles the key as if it were pressed, without needing focus.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cnt, {New KeyEventArgs(keyData)})
    End Sub

    ''' <summary>
    ''' 画面定義ファイルの文字を置き換える。
    ''' </summary>
    Public Sub subDefinition_Edit(ByVal strOld As String, ByVal strNew As String)
        Dim strFile As String = gstrStartupPath & "/INI/SK5033_発注進行表.xml"
        Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim strXml As String = File.ReadAllText(strFile, enc)

        ' Fails the test before anything is written when strOld is absent; otherwise every
        ' occurrence is replaced, with reading and writing both in Shift_JIS.
        Assert.Contains(strOld, strXml)
        File.WriteAllText(strFile, strXml.Replace(strOld, strNew), enc)
    End Sub

    ''' <summary>
    ''' 別プロセスで mono SK5033.exe を起動し(置き場所は一時フォルダ)、"SK5033" という題の
    ''' メッセージが出たら Enter で閉じる。範囲画面が出たかどうかと、終了コード・標準エラーを返す。
    ''' </summary>
    Public Function fncProcess_Run(ByVal actSetup As Action(Of String), ByRef blnMsg As Boolean, ByRef blnRange As Boolean, ByRef strErr As String) As Integer
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "sk5033_" & Guid.NewGuid().ToString("N"))
        Dim psi As New ProcessStartInfo("mono", "SK5033.exe")
        Dim datEnd As Date = Now.AddSeconds(60)

        Directory.CreateDirectory(strDir)
        ' Only top-level files are copied; subfolders such as db are not.
        For Each strFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(strFile, Path.Combine(strDir, Path.GetFileName(strFile)))
        Next
        ' The copy's settings point at the test database before actSetup runs, so actSetup can
        ' still change files in strDir.
        subINI_Write(gstr接続_TEST, strDir)
        actSetup(strDir)

        psi.WorkingDirectory = strDir
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using prc As Process = Process.Start(psi)
            Do Until prc.HasExited Or Now > datEnd
                ' Window titles are searched every half second; blnRange stays True once a title
                ' starting with SK5033発注 has been seen, and otherwise keeps the caller's starting
                ' value.
                blnRange = blnRange Or fncXdotool("search --name ^SK5033発注") <> ""
                ' A window titled exactly SK5033 is taken as the message box; Return goes to
                ' whichever window has focus.
                If fncXdotool("search --name ^SK5033$") <> "" Then
                    blnMsg = True
                    fncXdotool("key Return")
                End If
                Thread.Sleep(500)
            Loop
            If Not prc.HasExited Then
                ' A program still running at the deadline is killed, so the returned exit code
                ' then comes from the kill.
                prc.Kill()
            End If
            strErr = prc.StandardError.ReadToEnd()
            prc.WaitForExit()
            Directory.Delete(strDir, True)
            Return prc.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' xdotool search prints the ids of matching windows, so an empty trimmed result means no
    ''' match.
    ''' </summary>
    Private Function fncXdotool(ByVal strArgs As String) As String
        Dim psi As New ProcessStartInfo("xdotool", strArgs)

        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Using prc As Process = Process.Start(psi)
            prc.WaitForExit()
            Return prc.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    Private Sub subGlobal_New()
        gobjCommDB = New ClsCommDB
        gobjTenpo = New ClsTenpo
        gobjDbnri = New ClsDbnri
        gobjBunri = New ClsBunri
        gobjBumon = New ClsBumon
        gobjTanto = New ClsTanto
        gobjSiire = New ClsSiire
        gobjMaker = New ClsMaker
        gobjSyohn = New ClsSyohn
        gobjKmf = New ClsKmf
        gobjClass = New ClsClass
        gobjHinban = New ClsHinban
        gobjRegmf = New ClsRegmf
        gobjSystm = New ClsSystm
        gobj日付管理 = New Cls日付管理
        gFrmMs_Get = New FrmMs_Get
        gFrmモニター明細 = New Frmモニター明細
        gFrmプリント範囲 = New Frmプリント範囲
        mcnnMate = New NpgsqlConnection
        gdtbMain = New DataTable
        gdtbSub_H = New DataTable
        gdtbSub_S = New DataTable
    End Sub

    ''' <summary>
    ''' 開いたメッセージボックスは文言を控えて閉じ、保存ダイアログには gstrSaveFile を入れる。
    ''' </summary>
    Private Sub subDialog_Answer(ByVal sender As Object, ByVal e As EventArgs)
        Dim dlg As Object

        ' ToArray copies the list first, because closing a form changes Application.OpenForms
        ' during the loop.
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            ' Framework dialogs are told apart by their runtime type name and read through private
            ' fields with fncField, since these types and fields are not public.
            Select Case frm.GetType().Name
                Case "Form"
                    '入力ボックス
                    For Each cnt As Control In frm.Controls
                        If TypeOf cnt Is TextBox Then
                            cnt.Text = gstrInput
                        End If
                    Next
                    For Each cnt As Control In frm.Controls
                        ' Buttons are matched by their English texts: Cancel when gstrInput is
                        ' Nothing, otherwise OK.
                        If TypeOf cnt Is Button AndAlso cnt.Text = If(gstrInput Is Nothing, "Cancel", "OK") Then
                            CType(cnt, Button).PerformClick()
                        End If
                    Next
                Case "MessageBoxForm"
                    ' The text comes from the private msgbox_text field; the box is then closed
                    ' without any button being pressed.
                    gcolMsgBox.Add(CStr(fncField(frm, "msgbox_text")))
                    frm.Close()
                Case "DialogForm"
                    ' The owner field holds the file dialog, whose private combo box takes
                    ' gstrSaveFile and whose open/save button confirms it; when gstrSaveFile is
                    ' Nothing the form is just closed, as a cancel.
                    dlg = fncField(frm, "owner")
                    If gstrSaveFile Is Nothing Then
                        frm.Close()
                    Else
                        CType(fncField(dlg, "fileNameComboBox"), ComboBox).Text = gstrSaveFile
                        CType(fncField(dlg, "openSaveButton"), Button).PerformClick()
                    End If
                Case Else
                    ' Other open forms, apart from the main and range forms, go to gactDialog on
                    ' every tick while they stay open, so it is called again until that form
                    ' closes.
                    If gactDialog IsNot Nothing And Not (TypeOf frm Is mFrmSK5033 Or TypeOf frm Is Frmプリント範囲) Then
                        gactDialog(frm)
                    End If
            End Select
        Next
    End Sub

    Private Function fncField(ByVal obj As Object, ByVal strName As String) As Object
        Dim typ As Type = obj.GetType()

        ' GetField with NonPublic does not return private fields declared on a base class, so the
        ' search walks up the base types until one declares strName.
        Do Until typ.GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing
            typ = typ.BaseType
        Loop
        Return typ.GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function
#End Region

End Module
