Imports Oracle.DataAccess.Client

'-------------------------------------------------------------------------------
'   マスタクラス（clsCommDB.clsTENPO 他）と消費税計算（cls共通TAX）
'   どのクラスも画面の Load で mcnnMate（開いた接続）と mobjcommDB（ログ出力）を受け取る。
'-------------------------------------------------------------------------------
Namespace Global.clsCommDB

    ''' <summary>
    ''' マスタクラス共通：接続と共通処理、SQL の読込（会社分を DataTable へ・一行取得）。
    ''' </summary>
    Public MustInherit Class clsMasterBase
        ''' <summary>
        ''' Every command in the derived classes is created on this connection, and nothing here
        ''' opens or closes it, so it must already be open before any query method is called.
        ''' </summary>
        Public mcnnMate As OracleConnection
        ''' <summary>
        ''' Used only in the Catch blocks to log the failing SQL, so it must be set before any query
        ''' that can fail.
        ''' </summary>
        Public mobjcommDB As CsvImportScreen.cls共通処理

        ''' <summary>
        ''' 会社のマスタ行を、呼出し側がキー列を付けた DataTable に読み込む（キー順）。
        ''' strKeys と strOthers の列は呼出し側の DataTable の列と同じ名前にする（Load は無い列を足すため）。
        ''' </summary>
        ''' <returns>True - 正常終了、False - 異常終了（ログ出力済）</returns>
        Protected Function fncKaisya_DataTable_Get(ByVal dt As DataTable, ByVal strTable As String, ByVal intKaisya As Integer,
                                                   ByVal strKeys As String, Optional ByVal strOthers As String = "") As Boolean
            ' Only KAISYA is a bind parameter; the table and column text are joined as given, so
            ' strOthers must start with a comma. For example, strKeys "CD" and strOthers ",
            ' Coalesce(NM, '') AS NM" give "SELECT CD, Coalesce(NM, '') AS NM FROM TENPO WHERE
            ' KAISYA = :KAISYA ORDER BY CD". An empty strOthers selects the key columns only, and
            ' a key list such as "MAKER, HINBAN" serves for both the select and the sort.
            Dim strSQL As String = "SELECT " & strKeys & strOthers & " FROM " & strTable &
                                   " WHERE KAISYA = :KAISYA ORDER BY " & strKeys
            Try
                Using cmd As New OracleCommand(strSQL, mcnnMate)
                    ' There is a single parameter, so it lines up whether ODP.NET binds by
                    ' position, its default, or by name.
                    cmd.Parameters.Add("KAISYA", intKaisya)
                    Using drd As OracleDataReader = cmd.ExecuteReader()
                        ' With OverwriteChanges, a row whose primary key already exists in dt has
                        ' its current and original values replaced; without a primary key every
                        ' row is appended. Loaded rows are left in the Unchanged state.
                        dt.Load(drd, LoadOption.OverwriteChanges)
                    End Using
                End Using
                ' Also True when the company has no rows; dt then gets no new rows.
                Return True
            Catch ex As Exception
                ' Only the SQL text is logged, not the company value. The exception is not
                ' rethrown, so the caller only sees False.
                mobjcommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' SQL の最初の一行を返す。パラメータは名前と値を交互に渡す（"KAISYA", 1, "CD", 10）。
        ''' </summary>
        ''' <returns>列の値（SQL の列順）、行が無いか異常終了（ログ出力済）の時は Nothing</returns>
        Protected Function fncRow_Get(ByVal strSQL As String, ByVal ParamArray objParam() As Object) As Object()
            Try
                Using cmd As New OracleCommand(strSQL, mcnnMate)
                    ' Reads the arguments as name/value pairs. With four items the loop runs for 0
                    ' and 2. With five, the last name has no value and is skipped. With none, the
                    ' loop does not run.
                    For intIdx As Integer = 0 To objParam.Length - 2 Step 2
                        ' Pairs must be passed in the same order as the placeholders in the SQL,
                        ' because by default ODP.NET binds parameters by position, not by name.
                        cmd.Parameters.Add(CStr(objParam(intIdx)), objParam(intIdx + 1))
                    Next
                    Using drd As OracleDataReader = cmd.ExecuteReader()
                        ' Only the first row is read, and any further rows are ignored. A missing
                        ' row returns Nothing, just as a failure does, so callers cannot tell the
                        ' two apart.
                        If Not drd.Read() Then Return Nothing
                        ' The upper bound FieldCount - 1 gives exactly one slot per selected
                        ' column, which GetValues fills in SQL column order.
                        Dim objRow(drd.FieldCount - 1) As Object
                        drd.GetValues(objRow)
                        Return objRow
                    End Using
                End Using
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
                Return Nothing
            End Try
        End Function
    End Class

    ''' <summary>店舗マスタ（CD, NM）</summary>
    Public Class clsTENPO
        Inherits clsMasterBase
        ''' <summary>
        ''' Set this before calling the list method; it is the only filter on the query.
        ''' </summary>
        Public mintKAISYA As Integer

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            ' Passes NM as an extra column, so the caller's DataTable receives NM alongside CD.
            Return fncKaisya_DataTable_Get(dt, "TENPO", mintKAISYA, "CD", ", Coalesce(NM, '') AS NM")
        End Function
    End Class

    ''' <summary>部門マスタ（一覧は CD、一件は mudtBUMON(0)）</summary>
    Public Class clsBUMON
        Inherits clsMasterBase
        Public Structure udtBUMON
            Public mintKAISYA, mintCD, mintSIRTAX, mintTAXNO As Integer
        End Structure
        Public mintKAISYA As Integer
        ''' <summary>
        ''' A one-element array; every method in this class reads and writes only element 0.
        ''' </summary>
        Public mudtBUMON(0) As udtBUMON

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncKaisya_DataTable_Get(dt, "BUMON", mintKAISYA, "CD")
        End Function

        Public Sub sub部門_Clear_All()
            ' ReDim without Preserve resets element 0 to all zeros, so KAISYA and CD must be set
            ' again before fnc部門_get.
            ReDim mudtBUMON(0)
        End Sub

        ''' <summary>mudtBUMON(0) の会社・部門で読み、見つかれば SIRTAX・TAXNO を入れて True</summary>
        Public Function fnc部門_get() As Boolean
            ' Coalesce turns a NULL into 0, so the CInt calls below never receive DBNull.
            Dim objRow() As Object = fncRow_Get("SELECT Coalesce(SIRTAX, 0), Coalesce(TAXNO, 0) FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD",
                                                "KAISYA", mudtBUMON(0).mintKAISYA, "CD", mudtBUMON(0).mintCD)
            ' When no row is found, SIRTAX and TAXNO keep their earlier values, because this
            ' method does not clear them first.
            If objRow Is Nothing Then Return False
            ' Oracle NUMBER comes back as Decimal. CInt rounds any fraction to the nearest even
            ' whole number, so 2.5 gives 2.
            mudtBUMON(0).mintSIRTAX = CInt(objRow(0))
            mudtBUMON(0).mintTAXNO = CInt(objRow(1))
            Return True
        End Function
    End Class

    ''' <summary>担当者マスタ（一覧は CD、一件は mlngCD）</summary>
    Public Class clsTANTO
        Inherits clsMasterBase
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrTANTO_Name As String = ""
        Public mintLevel As Integer
        Public mintPassWord As Integer      ' 0:パスワード無し

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncKaisya_DataTable_Get(dt, "TANTO", mintKAISYA, "CD")
        End Function

        ''' <summary>会社・担当者コードが有れば名前・レベル・パスワードを入れて True（無ければ空・0）</summary>
        Public Function fncTANTO_Check() As Boolean
            ' Cleared first, so a miss or a query failure leaves an empty name and zeros, not the
            ' previous operator's values.
            mstrTANTO_Name = "" : mintLevel = 0 : mintPassWord = 0
            Dim objRow() As Object = fncRow_Get("SELECT Coalesce(NM, ''), Coalesce(TLEVEL, 0), Coalesce(PASSWORD, 0) FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD",
                                                "KAISYA", mintKAISYA, "CD", mlngCD)
            If objRow Is Nothing Then Return False
            mstrTANTO_Name = CStr(objRow(0))
            mintLevel = CInt(objRow(1))
            mintPassWord = CInt(objRow(2))
            Return True
        End Function
    End Class

    ''' <summary>仕入先マスタ（CD）</summary>
    Public Class clsSIIRE
        Inherits clsMasterBase
        Public mintKAISYA As Integer

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncKaisya_DataTable_Get(dt, "SIIRE", mintKAISYA, "CD")
        End Function
    End Class

    ''' <summary>会社（システム）マスタ：mudtSYSTM(0).mintKAISYA で読む</summary>
    Public Class clsSYSTM
        Inherits clsMasterBase
        Public Structure udtSYSTM
            Public mintKAISYA, mintHASU, mintURDENGYO As Integer
        End Structure
        ''' <summary>
        ''' Element 0 holds both the input company and the looked-up results.
        ''' </summary>
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ' Resets the company to 0 as well, so mintKAISYA must be set again before fncシステム_get.
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>会社が有れば HASU（端数）・URDENGYO を入れて True</summary>
        Public Function fncシステム_get() As Boolean
            Dim objRow() As Object = fncRow_Get("SELECT Coalesce(HASU, 0), Coalesce(URDENGYO, 0) FROM SYSTM WHERE KAISYA = :KAISYA",
                                                "KAISYA", mudtSYSTM(0).mintKAISYA)
            If objRow Is Nothing Then Return False
            mudtSYSTM(0).mintHASU = CInt(objRow(0))
            mudtSYSTM(0).mintURDENGYO = CInt(objRow(1))
            Return True
        End Function
    End Class

    ''' <summary>メーカーマスタ（CD）</summary>
    Public Class clsMAKER
        Inherits clsMasterBase
        Public mintKAISYA As Integer

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncKaisya_DataTable_Get(dt, "MAKER", mintKAISYA, "CD")
        End Function
    End Class

    ''' <summary>分類マスタ（CD）</summary>
    Public Class clsCLASS
        Inherits clsMasterBase
        Public mintKAISYA As Integer

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncKaisya_DataTable_Get(dt, "CLASS", mintKAISYA, "CD")
        End Function
    End Class

    ''' <summary>品番マスタ（MAKER, HINBAN）</summary>
    Public Class clsHINBAN
        Inherits clsMasterBase
        Public mintKAISYA As Integer

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncKaisya_DataTable_Get(dt, "HINBAN", mintKAISYA, "MAKER, HINBAN")
        End Function
    End Class

    ''' <summary>その他名称マスタ（一覧は MAIN, SUB、一件は mudtSNAME(0)）</summary>
    Public Class clsSNAME
        Inherits clsMasterBase
        Public Structure udtSNAME
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
        End Structure
        Public mintKAISYA As Integer
        Public mudtSNAME(0) As udtSNAME

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncKaisya_DataTable_Get(dt, "SNAME", mintKAISYA, "MAIN, SUB")
        End Function

        ''' <summary>mudtSNAME(0) の会社・MAIN・SUB が有れば VALUE1 を入れて True</summary>
        Public Function fncその他名_get() As Boolean
            ' The three pairs follow the placeholder order KAISYA, MAIN, SUB, as positional
            ' binding requires.
            Dim objRow() As Object = fncRow_Get("SELECT Coalesce(VALUE1, 0) FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB",
                                                "KAISYA", mudtSNAME(0).mintKAISYA, "MAIN", mudtSNAME(0).mintMAIN, "SUB", mudtSNAME(0).mlngSUB)
            If objRow Is Nothing Then Return False
            ' CDec keeps any fraction in VALUE1, unlike the CInt used for the other masters.
            mudtSNAME(0).mdecVALUE1 = CDec(objRow(0))
            Return True
        End Function
    End Class

    ''' <summary>商品マスタ：画面は有効フラグと店舗固定の設定だけを持つ</summary>
    Public Class clsSYOHN
        Inherits clsMasterBase
        ''' <summary>
        ''' The bound 80 gives 81 flags, indices 0 through 80.
        ''' </summary>
        Public mbln有効(80) As Boolean
        Public mintSyohnTenpoLock As Integer
    End Class

    ''' <summary>消費税マスタ：会社・税番号（mintCD）で読む</summary>
    Public Class clsTAXMF
        Inherits clsMasterBase
        Public mintKAISYA, mintCD As Integer
        Public mintZDATE As Integer           ' 税率切替日（yyyyMMdd、0:切替無し）
        Public mdecRITU1, mdecRITU2 As Decimal ' 切替前・切替後の税率（%）

        ''' <summary>有れば ZDATE・RITU1・RITU2 を入れて True</summary>
        Public Function fncTAXMF_Check() As Boolean
            Dim objRow() As Object = fncRow_Get("SELECT Coalesce(ZDATE, 0), Coalesce(RITU1, 0), Coalesce(RITU2, 0) FROM TAXMF WHERE KAISYA = :KAISYA AND CD = :CD",
                                                "KAISYA", mintKAISYA, "CD", mintCD)
            If objRow Is Nothing Then Return False
            ' On a miss, the three fields keep whatever values they held before the call.
            mintZDATE = CInt(objRow(0))
            mdecRITU1 = CDec(objRow(1))
            mdecRITU2 = CDec(objRow(2))
            Return True
        End Function
    End Class

    ''' <summary>レジマスタ（TENPO, REGNO）</summary>
    Public Class clsREGMF
        Inherits clsMasterBase
        Public mintKAISYA As Integer

        Public Function FncREGMF_DataTable_Get_2(ByVal dt As DataTable) As Boolean
            Return fncKaisya_DataTable_Get(dt, "REGMF", mintKAISYA, "TENPO, REGNO")
        End Function
    End Class

    ''' <summary>顧客マスタ：mlngCd を客コード（CD）または希望客コード（CCD）として調べる</summary>
    Public Class clsKMF
        Inherits clsMasterBase
        Public mintKAISYA As Integer
        Public mlngCd As Long

        ''' <summary>客コードが有れば True</summary>
        Public Function fncKmf_Check() As Boolean
            ' Only existence is tested with SELECT 1. Because fncRow_Get returns Nothing on a
            ' database error too, an error reads as "not found".
            Return fncRow_Get("SELECT 1 FROM KMF WHERE KAISYA = :KAISYA AND CD = :CD",
                              "KAISYA", mintKAISYA, "CD", mlngCd) IsNot Nothing
        End Function

        ''' <summary>希望客コード（CCD）が mlngCd の顧客が有れば True</summary>
        Public Function fncKmf_Check2() As Boolean
            ' Same as fncKmf_Check, but matches the CCD column against the same mlngCd value.
            Return fncRow_Get("SELECT 1 FROM KMF WHERE KAISYA = :KAISYA AND CCD = :CCD",
                              "KAISYA", mintKAISYA, "CCD", mlngCd) IsNot Nothing
        End Function
    End Class

    ''' <summary>ミックスマスタ（TENPO, CD）</summary>
    Public Class clsMIXMT
        Inherits clsMasterBase
        Public mintKAISYA As Integer

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            Return fncKaisya_DataTable_Get(dt, "MIXMT", mintKAISYA, "TENPO, CD")
        End Function
    End Class

    ''' <summary>EOS コードマスタ：画面は接続と共通処理を渡すだけ（読込は画面側）</summary>
    Public Class clsEOSCD
        Inherits clsMasterBase
    End Class

    ''' <summary>
    ''' 消費税の込・抜計算。mintTAX は税率（%、8 なら 8%）、mintInType は端数処理
    ''' （SYSTM.HASU：0 切捨て、1 四捨五入、2 切上げ）。結果は円単位。mintInKeta は計算に使わない。
    ''' </summary>
    Public Class cls共通TAX
        Public mintInKeta As Integer
        Public mintInType As Integer
        ''' <summary>
        ''' Declared Decimal despite its int prefix, so a rate with a fraction is kept exactly.
        ''' </summary>
        Public mintTAX As Decimal
        Public mdecTAXInData As Decimal       ' 税込金額
        Public mdecTAXOutData As Decimal      ' 税抜金額

        ''' <summary>税抜（mdecTAXOutData）から税込（mdecTAXInData）を求める</summary>
        Public Sub subTAXIN()
            ' Multiplying before dividing keeps amounts exact where possible. Out 1000 at 8 gives
            ' 1080. Out 999 at 8 gives 1078.92, which becomes 1078 with type 0, 1079 with type 1
            ' and 1079 with type 2.
            mdecTAXInData = fnc端数処理(mdecTAXOutData * (100 + mintTAX) / 100)
        End Sub

        ''' <summary>税込（mdecTAXInData）から税抜（mdecTAXOutData）を求める</summary>
        Public Sub subTAXOut()
            ' In 1080 at 10 gives 1080 * 100 / 110 = 981.8181…, which becomes 981 with type 0, 982
            ' with type 1 and 982 with type 2.
            mdecTAXOutData = fnc端数処理(mdecTAXInData * 100 / (100 + mintTAX))
        End Sub

        ' 円未満を mintInType で処理する（負の金額は絶対値で切捨て・四捨五入・切上げ）
        Private Function fnc端数処理(ByVal decData As Decimal) As Decimal
            Select Case mintInType
                Case 1
                    ' AwayFromZero makes 2.5 give 3 and -2.5 give -3; the default banker's
                    ' rounding would give 2 and -2.
                    Return Math.Round(decData, MidpointRounding.AwayFromZero)
                Case 2
                    ' For a negative amount Floor moves away from zero, so -1.2 gives -2 and 1.2
                    ' gives 2.
                    Return If(decData < 0, Math.Floor(decData), Math.Ceiling(decData))
                Case Else
                    ' Any type other than 1 or 2, including 0, truncates toward zero, so 1.7 gives
                    ' 1 and -1.7 gives -1.
                    Return Decimal.Truncate(decData)
            End Select
        End Function
    End Class

End Namespace
