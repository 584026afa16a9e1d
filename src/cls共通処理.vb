Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

''' <summary>
''' 起動時の初期設定（INI\初期設定.xml）。値はすべて文字列で持つ。
''' </summary>
Public Class cls初期設定
    Public Xml会社, Xml店舗, Xml名称, Xml端末, Xml端末名称, Xml担当者, Xml複数起動, Xmlオラクル As String
    Public XmlCSV_READ_PATH, XmlCSV_READ_PATHLast, XmlCSV_READ_Last As String
    Public XmlCSV_WRITE_PATH, XmlCSV_WRITE_PATHLast, XmlCSV_WRITE_Last As String
    Public XmlEXCEL_PATH, XmlPDF_PATH, XmlLOG_PATH, XmlLOG As String
    Public Xml端末Level, Xml担当Level, XmlメンテMode, Xml実行チェック, XmlSuperPassWord, XmlPrintNo As String
    Public Xml検索, Xml処理店舗, Xmlプリンター, Xml週開始曜日, Xml下代表示, XmlTotalPage, Xml履歴実行 As String
End Class

''' <summary>
''' 共通処理：初期設定、データベース接続、メッセージ、ログ、CSV ファイルの選択と書込み、採番。
''' </summary>
Public Class cls共通処理

    ''' <summary>
    ''' Both file paths are appended to mstrPATH, so mstrPATH must be set before any settings or
    ''' message file is read. A trailing backslash in mstrPATH would give a doubled separator,
    ''' because each constant already starts with one.
    ''' </summary>
    Private Const mstr初期設定_File As String = "\INI\初期設定.xml"
    Private Const mstrMSG_File As String = "\INI\メッセージ.txt"

    Public mstrPATH As String                       ' 実行パス
    ''' <summary>
    ''' pfc共通開始 replaces this whole object after a successful read. Until then it is a fresh
    ''' instance whose fields are all Nothing.
    ''' </summary>
    Public Xml初期設定 As New cls初期設定
    ''' <summary>
    ''' pfcDBOpen replaces this with a new connection built from Xmlオラクル. FncSQL_Scalar and the
    ''' callers that share the field use whichever connection is current.
    ''' </summary>
    Public mcnnMate As New OracleConnection
    Public gintSYS_TYPE As Integer                  ' 0:実行フォルダ 1:システムフォルダ
    Public mstrSYSTEM_DIR As String = ""
    ''' <summary>
    ''' Filled by pfcGetSysdate from the database clock, not from the local PC clock.
    ''' </summary>
    Public mintSYSDATE As Integer                   ' yyyyMMdd
    Public mintSYSDATE_Time As Integer              ' HHmmss
    Public mstrMsg_1 As String

    Public mstrCSV_Read_Title, mstrCSV_Read_Path, mstrCSV_Read_File_Name, mstrCSV_Read_Name As String
    Public mintCSV_Read_Status As Integer           ' 0:選択 1:対象なし 2:エラー 3:戻る
    Public mstrCSV_Write_Title, mstrCSV_Write_Path, mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter, mstrCSV_Write_Filter_Chk, mstrCSV_Write_File_Name As String
    Public mintCSV_Write_Status As Integer          ' 0:選択 1:キャンセル 2:パスエラー その他:エラー
    Public mintUritzSEQ_999 As Integer              ' 伝票番号
    Public mintUritzSEQ_888 As Integer              ' 内部通番

    ''' <summary>
    ''' One serializer is built once and reused for both reading and writing, so the XML element
    ''' names always follow the public field names of cls初期設定.
    ''' </summary>
    Private ReadOnly mSerializer As New XmlSerializer(GetType(cls初期設定))
    ''' <summary>
    ''' The settings file is read and written with this same encoding, so it round-trips.
    ''' </summary>
    Private ReadOnly mShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    ''' <summary>初期設定を読む。読めなければ False（画面は終了する）。</summary>
    Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        ' Any failure (missing file, bad XML, unreadable text) only yields False. Nothing is
        ' logged, since psbログ出力 takes its folder and file from these very settings.
        Try
            Using objSR As New StreamReader(mstrPATH & mstr初期設定_File, mShift_JIS)
                ' The whole object is replaced, so any setting absent from the file becomes
                ' Nothing rather than keeping its earlier value.
                Xml初期設定 = CType(mSerializer.Deserialize(objSR), cls初期設定)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>初期設定を書き戻す（終了時。呼出し側が担当者・前回パスを入れてから呼ぶ）。</summary>
    Public Sub psb共通終了()
        ' Writes Xml初期設定 exactly as it stands, so values changed during the session must be stored
        ' in it before this call.
        Call psb初期設定_Write()
    End Sub

    Public Sub psb初期設定_Write()
        ' False means overwrite, not append. There is no Try here, so a write failure propagates
        ' to the caller.
        Using objSW As New StreamWriter(mstrPATH & mstr初期設定_File, False, mShift_JIS)
            mSerializer.Serialize(objSW, Xml初期設定)
        End Using
    End Sub

    Public Function pfcDBOpen() As Boolean
        Try
            ' The connection string is taken verbatim from Xmlオラクル. On failure the error is logged
            ' and the field keeps the new, unopened connection.
            mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            psbログ出力ERR_LOG("pfcDBOpen", "データベースに接続できませんでした。", ex)
            Return False
        End Try
    End Function

    Public Sub pfcGetSysdate()
        ' Date and time come from one query, so both parts describe the same instant. The time
        ' part is stored as an Integer, so 093005 becomes 93005, and callers must pad it back to
        ' six digits when formatting.
        Dim strNow As String = CStr(FncSQL_Scalar("SELECT TO_CHAR(CURRENT_TIMESTAMP, 'YYYYMMDDHH24MISS')"))
        mintSYSDATE = CInt(strNow.Substring(0, 8))
        mintSYSDATE_Time = CInt(strNow.Substring(8, 6))
    End Sub

    Public Sub pfcGetUritzSEQ_999()
        ' Each call consumes one sequence value and stores it in the field. Nothing is returned,
        ' so callers read mintUritzSEQ_999 afterwards; the same applies to the 888 variant below.
        mintUritzSEQ_999 = CInt(FncSQL_Scalar("SELECT NEXTVAL('URITZ_SEQ_999')"))
    End Sub

    Public Sub pfcGetUritzSEQ_888()
        mintUritzSEQ_888 = CInt(FncSQL_Scalar("SELECT NEXTVAL('URITZ_SEQ_888')"))
    End Sub

    Private Function FncSQL_Scalar(ByVal strSQL As String) As Object
        ' Runs on mcnnMate, so pfcDBOpen must have succeeded first. It returns the first column of
        ' the first row, and exceptions propagate because none of the callers catch them.
        Using cmd As New OracleCommand(strSQL, mcnnMate)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>メッセージ intFrom を mstrMsg_1 に入れる（INI\メッセージ.txt：番号,文言）。</summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        ' Cleared first, so a message number that is not found leaves an empty message rather than
        ' the previous one.
        mstrMsg_1 = ""
        ' The whole file is reread on every call. Lines without a comma, or whose comma is the
        ' first character, are skipped.
        For Each strLine As String In File.ReadAllLines(mstrPATH & mstrMSG_File, Encoding.UTF8)
            Dim intPos As Integer = strLine.IndexOf(","c)
            ' Val reads the leading number, so "010,text" matches intFrom 10. The first matching
            ' line wins, and everything after its first comma, including further commas, becomes
            ' the message.
            If intPos > 0 AndAlso Val(strLine.Substring(0, intPos)) = intFrom Then
                mstrMsg_1 = strLine.Substring(intPos + 1)
                Return True
            End If
        Next
        Return False
    End Function

#Region "ログ"
    Public Sub psbログ出力(ByVal strMsg As String)
        ' The folder and file come from the settings, so pfc共通開始 must have loaded them. Each call
        ' appends one line, a timestamp and then the message, in UTF-8 without a byte-order mark.
        Dim strFile As String = Xml初期設定.XmlLOG_PATH & "\" & Xml初期設定.XmlLOG
        File.AppendAllText(strFile, Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strMsg & vbCrLf, New UTF8Encoding(False))
    End Sub

    Public Sub psbログ出力ERR(ByVal strPGM As String, ByVal strSQL As String, Optional ByVal ex As Exception = Nothing)
        ' Produces the line "timestamp,ERR,program,SQL" followed by ",message" only when an
        ' exception is given.
        psbログ出力("ERR," & strPGM & "," & strSQL & If(ex Is Nothing, "", "," & ex.Message))
    End Sub

    ''' <summary>
    ''' Writes the same layout as psbログ出力ERR; only the meaning of the third field differs.
    ''' </summary>
    Public Sub psbログ出力ERR_LOG(ByVal strPGM As String, ByVal strMsg As String, ByVal ex As Exception)
        psbログ出力("ERR," & strPGM & "," & strMsg & If(ex Is Nothing, "", "," & ex.Message))
    End Sub
#End Region

#Region "CSV"
    ''' <summary>読込ファイルの選択。mstrCSV_Read_Path の mstrCSV_Read_Name に合うファイルから選ぶ。</summary>
    Public Sub pfcCSV_READ_Main()
        ' A missing folder gives status 2 and no dialog.
        If Not Directory.Exists(mstrCSV_Read_Path) Then
            mintCSV_Read_Status = 2
            Exit Sub
        End If
        ' Like treats the name as a VB wildcard pattern, and both sides are lower-cased, so
        ' "*.csv" matches "DATA.CSV". When nothing matches, status 1 is set and the dialog is
        ' never shown.
        If Not Directory.GetFiles(mstrCSV_Read_Path).Any(Function(f) LCase(Path.GetFileName(f)) Like LCase(mstrCSV_Read_Name)) Then
            mintCSV_Read_Status = 1
            Exit Sub
        End If
        Using dlg As New OpenFileDialog
            dlg.Title = mstrCSV_Read_Title
            dlg.InitialDirectory = mstrCSV_Read_Path
            ' The filter description is the pattern itself, and the pattern list holds it both as
            ' given and in lower case, e.g. "*.CSV|*.CSV;*.csv".
            dlg.Filter = mstrCSV_Read_Name & "|" & mstrCSV_Read_Name & ";" & LCase(mstrCSV_Read_Name)
            If dlg.ShowDialog() = DialogResult.OK Then
                mstrCSV_Read_File_Name = dlg.FileName
                mintCSV_Read_Status = 0
            Else
                ' Any result other than OK gives status 3 and leaves mstrCSV_Read_File_Name
                ' unchanged.
                mintCSV_Read_Status = 3
            End If
        End Using
    End Sub

    ''' <summary>書込みファイルの選択（名前を付けて保存）。</summary>
    Public Sub pfcCSV_Write_Main()
        If Not Directory.Exists(mstrCSV_Write_Path) Then
            mintCSV_Write_Status = 2
            Exit Sub
        End If
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                If dlg.ShowDialog() <> DialogResult.OK Then
                    ' A cancel leaves both the file name and the path untouched.
                    mintCSV_Write_Status = 1
                    Exit Sub
                End If
                mstrCSV_Write_File_Name = dlg.FileName
                ' Adds the expected extension when the typed name lacks it, so "sales" with ".csv"
                ' becomes "sales.csv". The comparison ignores case, so "SALES.CSV" is kept as it
                ' is.
                If Not mstrCSV_Write_File_Name.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                    mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk
                End If
                ' The chosen folder is stored back, so the next call opens there.
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                mintCSV_Write_Status = 0
            End Using
        Catch ex As Exception
            psbログ出力ERR_LOG("pfcCSV_Write_Main", mstrCSV_Write_Title, ex)
            ' 9 is the only error status set by this method apart from 1 and 2.
            mintCSV_Write_Status = 9
        End Try
    End Sub

    ''' <summary>
    ''' mstrCSV_Write_File_Name へ書く。blnAppend False：ファイルを新しく始め、文字列をそのまま書く。
    ''' True：一行として追加する。
    ''' </summary>
    Public Function pfcCSV_Write_Item(ByVal strPGM As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' Append mode adds CRLF after the data. Overwrite mode writes the data as given, so
            ' the caller supplies any line breaks. Both use the system default encoding, unlike
            ' the log and the settings file.
            If blnAppend Then
                File.AppendAllText(mstrCSV_Write_File_Name, strData & vbCrLf, Encoding.Default)
            Else
                File.WriteAllText(mstrCSV_Write_File_Name, strData, Encoding.Default)
            End If
            Return True
        Catch ex As Exception
            ' The file name is logged in the field that psbログ出力ERR_LOG uses for the message.
            psbログ出力ERR_LOG(strPGM, mstrCSV_Write_File_Name, ex)
            Return False
        End Try
    End Function
#End Region

End Class
