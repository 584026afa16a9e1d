Imports Oracle.DataAccess.Client

''' <summary>
''' 店舗選択画面（gFrm店舗選択）：会社 gintIni会社 の店舗ごとのチェックを mstr名称 の見出しで示す。
''' 一覧は subProc_Ｇ全解除 が（空の時）読み込む。今の画面からは表示されない。
''' </summary>
Public Class Frm店舗選択
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before the first call to subProc_Ｇ全解除, because subTenpo_Read runs its query on
    ''' this connection.
    ''' </summary>
    Public mcnnMate As Oracle.DataAccess.Client.OracleConnection '   SQL接続
    ''' <summary>
    ''' Used only to write the error log when reading the store list fails.
    ''' </summary>
    Public gobjcommDB As cls共通処理 '   共通処理（エラーログ用）
    Public mstr名称 As String = "" '   見出し

    Friend WithEvents chkTenpo As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnOK As System.Windows.Forms.Button

    Public Sub New()

        chkTenpo = New System.Windows.Forms.CheckedListBox
        btnOK = New System.Windows.Forms.Button

        Me.SuspendLayout()

        chkTenpo.Name = "chkTenpo"
        ' One click toggles an item's check without first selecting it.
        chkTenpo.CheckOnClick = True
        chkTenpo.IntegralHeight = False
        chkTenpo.Location = New Point(8, 8)
        chkTenpo.Size = New Size(284, 300)
        chkTenpo.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        btnOK.Name = "btnOK"
        btnOK.Text = "OK"
        btnOK.Location = New Point(206, 316)
        btnOK.Size = New Size(86, 30)
        btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ' OK is both AcceptButton and CancelButton, so Enter and Esc both close with
        ' DialogResult.OK.
        btnOK.DialogResult = DialogResult.OK

        Me.Name = "Frm店舗選択"
        Me.ClientSize = New Size(300, 354)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = btnOK
        Me.CancelButton = btnOK
        Me.Controls.Add(chkTenpo)
        Me.Controls.Add(btnOK)

        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' 全解除：一覧が空なら店舗を読み込み、見出しを mstr名称 にし、全てのチェックを外す。
    ''' </summary>
    Public Sub subProc_Ｇ全解除()
        Dim intI As Integer

        ' The store list is read only once. Later calls keep the loaded items and just clear the
        ' checks. A failed read that left the list empty is retried on the next call.
        If chkTenpo.Items.Count = 0 Then
            Call subTenpo_Read()
        End If

        ' The title is refreshed on every call so the caller can change mstr名称 between showings.
        Me.Text = mstr名称

        For intI = 0 To chkTenpo.Items.Count - 1
            chkTenpo.SetItemChecked(intI, False)
        Next

    End Sub

    ''' <summary>
    ''' 会社 gintIni会社 の店舗を CD 順に「コード 名称」で一覧に入れる。
    ''' </summary>
    Private Sub subTenpo_Read()
        ' The company is passed as a bound parameter, and the stores come back ordered by CD.
        Dim strSQL As String = "SELECT CD, NM FROM TENPO WHERE KAISYA = :KAISYA ORDER BY CD"
        Dim cmdMate As New OracleCommand
        Dim drdMate As OracleDataReader = Nothing

        Try
            cmdMate.Connection = mcnnMate
            cmdMate.CommandText = strSQL
            cmdMate.Parameters.Add("KAISYA", gintIni会社)
            drdMate = cmdMate.ExecuteReader()

            Do While drdMate.Read()
                ' CD is padded to three digits and a NULL name becomes empty. For example, CD 5
                ' with name "本店" gives "005 本店", and CD 5 with no name gives "005 ".
                chkTenpo.Items.Add(Format(drdMate("CD"), "000") & " " & If(IsDBNull(drdMate("NM")), "", CStr(drdMate("NM"))))
            Loop

        Catch ex As Exception
            ' An error is logged instead of raised, and the list keeps any rows added before the
            ' failure.
            gobjcommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
        Finally
            ' drdMate is still Nothing when ExecuteReader failed, so Close is called only on a
            ' reader that was opened.
            If drdMate IsNot Nothing Then
                drdMate.Close()
            End If
            cmdMate.Dispose()
        End Try

    End Sub

End Class
