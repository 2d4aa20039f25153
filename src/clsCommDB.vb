''' <summary>
''' 共通処理クラス：初期設定ファイル、データベース接続、システム日付、メッセージ、ログ、ＣＳＶ／ＰＤＦ書出し先の選択
''' </summary>
Namespace clsCommDB
    ''' <summary>
    ''' Callers set mstrPATH, call pfc共通開始 to load settings, and then call pfcDBOpen, which needs
    ''' the loaded connection string. FncGET_MSG needs the open connection and psbログ出力 needs the
    ''' loaded log settings. For export, set the mstrCSV_Write_* fields, call pfcCSV_Write_Main
    ''' once, then call pfcCSV_Write_Item once per line.
    ''' </summary>
    Public Class mclsCommDB

#Region "変数"
        ''' <summary>初期設定ファイル（mstrPATH からの相対）</summary>
        Private ReadOnly mc初期設定_File As String = Path.Combine("INI", "初期設定.xml")
        ''' <summary>
        ''' The settings file, the log and the export files are all read and written with this one
        ''' encoding.
        ''' </summary>
        Private ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ''' <summary>
        ''' Reading and writing share one serializer, so the file keeps the same XML shape. Each
        ''' public field of Xml初期設定 is an element with the same name.
        ''' </summary>
        Private ReadOnly serializer As New System.Xml.Serialization.XmlSerializer(GetType(Xml初期設定))

        ''' <summary>データベース接続（接続文字列は Xml初期設定.Xmlオラクル）</summary>
        Public mcnnMate As New OracleConnection
        ''' <summary>初期設定ファイルの内容（pfc共通開始で読込み、subXML初期設定_WRITE で書込み）</summary>
        Public Xml初期設定 As New Xml初期設定
        ''' <summary>FncGET_MSG で取得したメッセージ</summary>
        Public mstrMsg_1 As String
        ''' <summary>アプリケーションのパス（初期設定ファイルの基準）</summary>
        Public mstrPATH As String
        ''' <summary>システム日付 yyyyMMdd（pfcGetSysdate）</summary>
        Public mintSYSDATE As Integer
        ''' <summary>システム時刻 HHmmss（pfcGetSysdate）</summary>
        Public mintSYSDATE_Time As Integer
        ''' <summary>複数税率（1:あり）</summary>
        Public MultipleTax As Integer
        ''' <summary>システム区分（1:共通ディレクトリ mstrSYSTEM_DIR を使う）</summary>
        Public gintSYS_TYPE As Integer
        ''' <summary>共通ディレクトリ</summary>
        Public mstrSYSTEM_DIR As String

        ''' <summary>書出しダイアログのタイトル</summary>
        Public mstrCSV_Write_Title As String
        ''' <summary>書出しダイアログの初期フォルダ（選択後は選ばれたフォルダ）</summary>
        Public mstrCSV_Write_Path As String
        ''' <summary>書出しダイアログの初期ファイル名</summary>
        Public mstrCSV_Write_Name As String
        ''' <summary>書出しダイアログのフィルタ</summary>
        Public mstrCSV_Write_Filter As String
        ''' <summary>拡張子（例 ".CSV"）。選ばれたファイル名に無ければ付ける</summary>
        Public mstrCSV_Write_Filter_Chk As String
        ''' <summary>選ばれたファイル（フルパス）</summary>
        Public mstrCSV_Write_File_Name As String
        ''' <summary>書出しダイアログの結果（0:選択 1:キャンセル 2:エラー）</summary>
        Public mintCSV_Write_Status As Integer
#End Region

#Region "開始・終了"
        ''' <summary>
        ''' 共通開始：初期設定ファイル（mstrPATH \INI\初期設定.xml、Shift_JIS）を Xml初期設定 へ読込む
        ''' </summary>
        ''' <param name="objForm">呼出し元（未使用）</param>
        ''' <returns>読込めなかった時 False</returns>
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
            Try
                ' If mstrPATH is unset, Path.Combine throws. A missing or malformed file also
                ' throws, and every such failure ends in the Catch.
                Using fs As New StreamReader(Path.Combine(mstrPATH, mc初期設定_File), Shift_JIS)
                    Xml初期設定 = CType(serializer.Deserialize(fs), Xml初期設定)
                End Using
            Catch ex As Exception
                ' When loading fails, Xml初期設定 keeps its earlier value, which at startup is an
                ' instance whose fields are all Nothing.
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' 共通終了：初期設定を書き戻す（接続は開いた側が閉じる）
        ''' </summary>
        Public Sub psb共通終了()
            ' Writes back the current Xml初期設定, so any fields callers changed at runtime are saved.
            subXML初期設定_WRITE()
        End Sub

        ''' <summary>
        ''' Xml初期設定 を初期設定ファイルへ書込む（読込みと同じ形式・Shift_JIS、上書き）
        ''' </summary>
        Public Sub subXML初期設定_WRITE()
            ' False means the file is replaced rather than appended to. There is no Try, so write
            ' errors reach the caller. After a failed load, this writes the unloaded instance over
            ' the file.
            Using fs As New StreamWriter(Path.Combine(mstrPATH, mc初期設定_File), False, Shift_JIS)
                serializer.Serialize(fs, Xml初期設定)
            End Using
        End Sub
#End Region

#Region "データベース"
        ''' <summary>
        ''' mcnnMate を Xml初期設定.Xmlオラクル で開く
        ''' </summary>
        ''' <returns>開けなかった時 False</returns>
        Public Function pfcDBOpen() As Boolean
            Try
                ' Every failure returns False with no detail: an empty connection string, a
                ' connection that is already open, or a server that cannot be reached.
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' システム日付（mintSYSDATE yyyyMMdd）と時刻（mintSYSDATE_Time HHmmss）を取得
        ''' </summary>
        Public Function pfcGetSysdate() As Boolean
            ' Now is read once, so the date and the time describe the same instant even near
            ' midnight.
            Dim dtmNow As Date = Now
            mintSYSDATE = CInt(dtmNow.ToString("yyyyMMdd"))
            ' Leading zeros are lost as an Integer: 09:05:07 becomes 90507.
            mintSYSDATE_Time = CInt(dtmNow.ToString("HHmmss"))
            Return True
        End Function

        ''' <summary>
        ''' メッセージマスター（MSGMF）から NO1, NO2 のメッセージを mstrMsg_1 へ取得
        ''' </summary>
        ''' <returns>見つかった時 True</returns>
        Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
            Try
                ' Only the first matching row is used. mstrMsg_1 is left unchanged when nothing is
                ' found or an error occurs, so check the return value before using it.
                Using cmd As New OracleCommand("SELECT MSG FROM MSGMF WHERE NO1 = :NO1 AND NO2 = :NO2", mcnnMate)
                    cmd.Parameters.Add(":NO1", intNo1)
                    cmd.Parameters.Add(":NO2", intNo2)
                    Using rdr As OracleDataReader = cmd.ExecuteReader()
                        If Not rdr.Read() Then
                            Return False
                        End If
                        ' A NULL MSG becomes an empty string, because DBNull.ToString returns "".
                        mstrMsg_1 = rdr.Item("MSG").ToString
                    End Using
                End Using
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function
#End Region

#Region "ログ"
        ''' <summary>
        ''' ログファイル（XmlLOG_PATH \ XmlLOG）へ日時付きで１行追記する
        ''' </summary>
        Public Sub psbログ出力(ByVal strLog As String)
            ' Each call opens, appends to and closes the file. There is no Try, so a missing
            ' folder or unset settings throws to the caller.
            File.AppendAllText(Path.Combine(Xml初期設定.XmlLOG_PATH, Xml初期設定.XmlLOG),
                               Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strLog & vbCrLf, Shift_JIS)
        End Sub
#End Region

#Region "ＣＳＶ／ＰＤＦ書出し"
        ''' <summary>
        ''' 保存ダイアログで書出しファイルを選ぶ。選ばれたファイルは空で作り直す（pfcCSV_Write_Item が追記する）。
        ''' 結果は mstrCSV_Write_File_Name、mstrCSV_Write_Path（選ばれたフォルダ）、mintCSV_Write_Status
        ''' </summary>
        ''' <returns>ファイルを選んで作れた時 True</returns>
        Public Function pfcCSV_Write_Main() As Boolean
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    ' On cancel, status is 1, no file is touched and mstrCSV_Write_File_Name keeps
                    ' its previous value.
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Return False
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                ' The comparison ignores case. With ".CSV", "a.csv" is kept and "a" becomes
                ' "a.CSV". A Nothing extension throws, which sets status 2.
                If Not mstrCSV_Write_File_Name.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                    mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk
                End If
                ' The chosen folder becomes the initial folder for the next dialog.
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                ' An existing file is emptied here, so the appends from pfcCSV_Write_Item start
                ' from nothing.
                File.WriteAllText(mstrCSV_Write_File_Name, "", Shift_JIS)
            Catch ex As Exception
                mintCSV_Write_Status = 2
                Return False
            End Try
            mintCSV_Write_Status = 0
            Return True
        End Function

        ''' <summary>
        ''' 書出しファイル（mstrCSV_Write_File_Name）へ追記する（Shift_JIS）
        ''' </summary>
        ''' <param name="strPGMID">呼出し元のプログラムID（書込みには使わない）</param>
        ''' <param name="blnCrLf">True:末尾に改行を付ける（False はデータ自身が改行を持つ）</param>
        ''' <param name="strData">書込む文字列</param>
        ''' <returns>書込めなかった時 False</returns>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnCrLf As Boolean, ByVal strData As String) As Boolean
            ' Only IOException is caught. Other errors, such as access denied or an unset file
            ' name, propagate to the caller.
            Try
                If blnCrLf Then
                    ' "a,b" with blnCrLf True is written as "a,b" followed by CRLF.
                    strData &= vbCrLf
                End If
                ' AppendAllText creates the file if it is missing and closes it after every call.
                File.AppendAllText(mstrCSV_Write_File_Name, strData, Shift_JIS)
            Catch ex As IOException
                Return False
            End Try
            Return True
        End Function
#End Region

    End Class

    ''' <summary>
    ''' 初期設定ファイル（INI\初期設定.xml）の内容。値はすべて文字列で持ち、数値・真偽は呼出し側で変換する
    ''' </summary>
    Public Class Xml初期設定
        ''' <summary>
        ''' XmlSerializer matches elements in the file to these field names. An element with no
        ''' matching field is ignored, and a field with no element stays Nothing.
        ''' </summary>
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        ''' <summary>データベースの接続文字列（User Id=…;Password=…;Data Source=host:port/db）</summary>
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        ''' <summary>前回のＣＳＶ書出しフォルダ（XmlCSV_WRITE_Last が 1 の時に初期フォルダとなる）</summary>
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        ''' <summary>ログファイルのフォルダ</summary>
        Public XmlLOG_PATH As String
        ''' <summary>ログファイル名</summary>
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        ''' <summary>"True" / "False"</summary>
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public XmlTotalPage As String
    End Class
End Namespace
