''' <summary>
''' 共通ＤＢクラス。初期設定XMLの読み書き、ＤＢ接続、システム日付、メッセージ、
''' 保存ダイアログとＣＳＶ１行書出し、印字ＳＥＱを受け持つ。
''' </summary>
Public Class ClsCommDB

#Region "変数定義"
    ''' <summary>アプリケーションフォルダ(INI の親)</summary>
    Public mstrPATH As String
    ''' <summary>
    ''' Connection opened by pfcDBOpen; pfcGetSysdate, FncGET_MSG and mintPrintSEQ_999 all run their
    ''' commands on it, so pfcDBOpen has to succeed before any of them is used.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    ''' <summary>
    ''' Server date as an eight-digit yyyymmdd integer, filled only by pfcGetSysdate.
    ''' </summary>
    Public mintSYSDATE As Integer
    ''' <summary>
    ''' Server time as hhmmss turned into an integer, so leading zeros drop: 09:05:03 becomes 90503.
    ''' </summary>
    Public mintSYSDATE_Time As Integer
    ''' <summary>
    ''' Filled by FncGET_MSG; either text is Nothing when its message number has no row.
    ''' </summary>
    Public mstrMsg_1 As String
    Public mstrMsg_2 As String

    ''' <summary>
    ''' Appended straight onto mstrPATH by string concatenation, which is why it starts with a
    ''' backslash.
    ''' </summary>
    Private mstr初期設定_File As String = "\INI\共通設定.xml"
    ''' <summary>
    ''' One Shift_JIS encoding serves the settings XML read and write and every CSV line, so all
    ''' these files share it.
    ''' </summary>
    Private mencShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Built once per instance and reused by both pfc共通開始 and psb共通終了.
    ''' </summary>
    Private mserializer As New XmlSerializer(GetType(Xml初期設定Data))

    ''' <summary>初期設定(すべて文字列で持つ)</summary>
    Public Structure Xml初期設定Data
        Dim Xml会社 As String
        Dim Xml店舗 As String
        Dim Xml名称 As String
        Dim Xml端末 As String
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml複数起動 As String
        ''' <summary>ＤＢ接続文字列(Npgsql)</summary>
        Dim Xmlオラクル As String
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As String
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As String
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim Xml端末Level As String
        Dim Xml担当Level As String
        Dim XmlメンテMode As String
        Dim Xml実行チェック As String
        Dim XmlSuperPassWord As String
        Dim XmlPrintNo As String
        Dim Xml検索 As String
        Dim Xml処理店舗 As String
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As String
        Dim Xml下代表示 As String
    End Structure
    ''' <summary>
    ''' Loaded by pfc共通開始 and written back whole by psb共通終了, so values changed in between are saved
    ''' on exit.
    ''' </summary>
    Public Xml初期設定 As Xml初期設定Data

    '保存ダイアログ
    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    ''' <summary>
    ''' Extension, dot included, that pfcCSV_Write_Main compares case-insensitively with the chosen
    ''' file: ".csv" accepts "list.CSV" but rejects "list.txt".
    ''' </summary>
    Public mstrCSV_Write_Filter_Chk As String
    Public mstrCSV_Write_File_Name As String
    ''' <summary>0 選択 / 1 キャンセル / 2 拡張子違い・書込不可</summary>
    Public mintCSV_Write_Status As Integer
#End Region

#Region "開始・終了"
    ''' <summary>
    ''' 初期設定XMLを読む。ファイルが無い・壊れているときは False。
    ''' </summary>
    Public Function pfc共通開始() As Boolean
        ' A missing file, unreadable XML or any other exception returns False; Xml初期設定 is assigned
        ' only after Deserialize succeeds, so it keeps its earlier value on failure.
        Try
            Using xoReader As New StreamReader(mstrPATH + mstr初期設定_File, mencShift_JIS)
                Xml初期設定 = DirectCast(mserializer.Deserialize(xoReader), Xml初期設定Data)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 初期設定XMLを書き戻す。
    ''' </summary>
    Public Sub psb共通終了()
        ' Overwrites the whole file; unlike the reader there is no Try, so a write failure reaches
        ' the caller.
        Using xoWriter As New StreamWriter(mstrPATH + mstr初期設定_File, False, mencShift_JIS)
            mserializer.Serialize(xoWriter, Xml初期設定)
        End Using
    End Sub

    ''' <summary>
    ''' Xmlオラクル の接続文字列でＤＢを開く。開けないときは False。
    ''' </summary>
    Public Function pfcDBOpen() As Boolean
        Try
            ' A bad connection string fails in the constructor and an unreachable server in Open;
            ' both come back as False.
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ＤＢサーバーの日付(yyyymmdd)と時刻(hhmmss)を取得する。
    ''' </summary>
    Public Sub pfcGetSysdate()
        ' Date and time come from the database server rather than the local clock, and both
        ' columns use now() of the same statement, so they cannot straddle midnight.
        Using cmd As New NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
            Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                dr.Read()
                mintSYSDATE = CInt(dr.GetString(0))
                mintSYSDATE_Time = CInt(dr.GetString(1))
            End Using
        End Using
    End Sub
#End Region

#Region "メッセージ"
    ''' <summary>
    ''' メッセージ番号 intMsg1・intMsg2 の文言を mstrMsg_1・mstrMsg_2 に取得する。両方あれば True。
    ''' </summary>
    Public Function FncGET_MSG(ByVal intMsg1 As Integer, ByVal intMsg2 As Integer) As Boolean
        ' Both lookups always run, even when the first number is missing.
        mstrMsg_1 = FncMSG_Read(intMsg1)
        mstrMsg_2 = FncMSG_Read(intMsg2)
        Return mstrMsg_1 IsNot Nothing AndAlso mstrMsg_2 IsNot Nothing
    End Function

    Private Function FncMSG_Read(ByVal intMsg As Integer) As String
        Using cmd As New NpgsqlCommand("SELECT msg FROM msg WHERE msg_no = @msg_no", mcnnMate)
            cmd.Parameters.AddWithValue("msg_no", intMsg)
            ' ExecuteScalar returns Nothing when no row matches, which is what FncGET_MSG tests.
            Return CType(cmd.ExecuteScalar(), String)
        End Using
    End Function
#End Region

#Region "保存ダイアログ・ＣＳＶ書出し"
    ''' <summary>
    ''' 保存ダイアログでファイルを選ばせ、mstrCSV_Write_File_Name・mstrCSV_Write_Path と
    ''' mintCSV_Write_Status(0 選択 / 1 キャンセル / 2 拡張子違い・書込不可)をセットする。
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
        Using dlgSave As New SaveFileDialog
            dlgSave.Title = mstrCSV_Write_Title
            dlgSave.InitialDirectory = mstrCSV_Write_Path
            dlgSave.FileName = mstrCSV_Write_Name
            dlgSave.Filter = mstrCSV_Write_Filter
            ' Cancel or closing sets status 1 and leaves the file name and path fields as they
            ' were.
            If dlgSave.ShowDialog() <> DialogResult.OK Then
                mintCSV_Write_Status = 1
                Exit Sub
            End If
            mstrCSV_Write_File_Name = dlgSave.FileName
        End Using

        ' The name is already stored at this point, so after status 2 mstrCSV_Write_File_Name
        ' holds the rejected choice.
        If UCase(Path.GetExtension(mstrCSV_Write_File_Name)) <> UCase(mstrCSV_Write_Filter_Chk) Then
            mintCSV_Write_Status = 2
            Exit Sub
        End If
        ' OpenOrCreate creates an empty file when none exists and leaves an existing one
        ' untouched; a read-only, locked or denied target throws and gives status 2.
        Try
            '書込めるか確認する
            Using fs As New FileStream(mstrCSV_Write_File_Name, FileMode.OpenOrCreate, FileAccess.Write)
            End Using
        Catch ex As Exception
            mintCSV_Write_Status = 2
            Exit Sub
        End Try
        ' The chosen folder becomes InitialDirectory the next time the dialog opens.
        mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
        mintCSV_Write_Status = 0
    End Sub

    ''' <summary>
    ''' 選んだファイルに１行を Shift_JIS で書く。blnAppend が False なら新しいファイルにする。
    ''' </summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' Each call opens and closes the file: write the first line with blnAppend False to
            ' start a new file, then the rest with True to add to it.
            Using xoWriter As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, mencShift_JIS)
                ' CRLF line ends whatever the platform default is.
                xoWriter.NewLine = vbCrLf
                xoWriter.WriteLine(strData)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "印字ＳＥＱ"
    ''' <summary>
    ''' 帳票に印字する通番。読むたびにＤＢの順序(1～999 循環)から次の番号を取る。
    ''' </summary>
    Public ReadOnly Property mintPrintSEQ_999 As Integer
        Get
            ' Every read of the property consumes a sequence value, so reading it twice gives two
            ' different numbers.
            Using cmd As New NpgsqlCommand("SELECT nextval('print_seq')", mcnnMate)
                Return CInt(cmd.ExecuteScalar())
            End Using
        End Get
    End Property
#End Region

End Class
