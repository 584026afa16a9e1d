''' <summary>
''' パスワード入力画面（gobjPassWord として一つを使い回す）。
''' OK（Enter）で入力した数値を mintPassWord に入れて閉じる。
''' キャンセル（Esc、×）では mintPassWord = -1（登録されたパスワードと一致しない値）。
''' </summary>
Public Class FrmPassWord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Also reset to -1 on every show, so a value from an earlier use never remains.
    ''' </summary>
    Public mintPassWord As Integer '   入力されたパスワード（キャンセル時 -1）

    Friend WithEvents lblPassWord As System.Windows.Forms.Label
    Friend WithEvents txtPassWord As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()

        lblPassWord = New System.Windows.Forms.Label
        txtPassWord = New System.Windows.Forms.TextBox
        btnOK = New System.Windows.Forms.Button
        btnCancel = New System.Windows.Forms.Button

        Me.SuspendLayout()

        lblPassWord.Name = "lblPassWord"
        lblPassWord.Text = "パスワードを入力してください"
        lblPassWord.AutoSize = True
        lblPassWord.Location = New Point(16, 16)

        txtPassWord.Name = "txtPassWord"
        txtPassWord.PasswordChar = "*"c
        ' Nine digits go up to 999,999,999, which is below the Integer maximum of 2,147,483,647,
        ' so the CInt in btnOK_Click cannot overflow on typed input.
        txtPassWord.MaxLength = 9 '   Integer に収まる桁数
        ' The IME is turned off so full-width input cannot reach the digit-only box.
        txtPassWord.ImeMode = ImeMode.Disable
        txtPassWord.Location = New Point(16, 44)
        txtPassWord.Size = New Size(220, 23)

        btnOK.Name = "btnOK"
        btnOK.Text = "OK"
        btnOK.Location = New Point(56, 84)
        btnOK.Size = New Size(86, 30)

        btnCancel.Name = "btnCancel"
        btnCancel.Text = "キャンセル"
        btnCancel.Location = New Point(150, 84)
        btnCancel.Size = New Size(86, 30)
        ' Cancel also gets its DialogResult here, so ShowDialog returns Cancel even before the
        ' click handler runs.
        btnCancel.DialogResult = DialogResult.Cancel

        Me.Name = "FrmPassWord"
        Me.Text = "パスワード入力"
        Me.ClientSize = New Size(254, 128)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        ' Enter triggers btnOK and Esc triggers btnCancel.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.Add(lblPassWord)
        Me.Controls.Add(txtPassWord)
        Me.Controls.Add(btnOK)
        Me.Controls.Add(btnCancel)

        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' 表示のたびに入力欄を空にしてフォーカスを置く。OK 以外で閉じた時は -1 のまま。
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)

        If Me.Visible = False Then
            Exit Sub
        End If

        ' Starting at -1 means that closing with × (no button handler runs) still reports -1.
        mintPassWord = -1
        txtPassWord.Text = ""
        ' ActiveControl and Focus both point at the box so typing can start at once when the form
        ' appears.
        Me.ActiveControl = txtPassWord
        txtPassWord.Focus()

    End Sub

    ''' <summary>
    ''' 数字と制御キー（BackSpace 等）のみ受け付ける。
    ''' </summary>
    Private Sub txtPassWord_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPassWord.KeyPress
        ' Control characters such as BackSpace pass through; any other non-digit key is dropped.
        If Not Char.IsControl(e.KeyChar) AndAlso (e.KeyChar < "0"c OrElse e.KeyChar > "9"c) Then
            e.Handled = True
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Val reads the leading digits. An empty box gives 0, so OK with nothing typed returns 0,
        ' not -1.
        mintPassWord = CInt(Val(txtPassWord.Text))
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' The same -1 as for ×, so every way of leaving without OK reports the same value.
        mintPassWord = -1
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
