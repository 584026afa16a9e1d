Namespace FrmMCalendar

    ''' <summary>
    ''' 日付選択画面：日付のクリック（または Enter）でその日を mdtmOutDate に返して閉じる。
    ''' Esc では mblnOutFlag = False のまま閉じる。
    ''' 呼び出し側が mclMCalendar1 の FirstDayOfWeek と SelectionEnd、StartPosition、Location、Text を設定する。
    ''' </summary>
    Public Class mFrmMCalendar
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Public so the caller can set FirstDayOfWeek and SelectionEnd before showing the form.
        ''' </summary>
        Public WithEvents mclMCalendar1 As System.Windows.Forms.MonthCalendar

        Public mblnOutFlag As Boolean '   選択有 = True
        ''' <summary>
        ''' Holds the date only; any time part is removed in subSelect.
        ''' </summary>
        Public mdtmOutDate As Date '   選択された日付

        Public Sub New()

            mclMCalendar1 = New System.Windows.Forms.MonthCalendar

            Me.SuspendLayout()

            ' 12 pt MS UI Gothic with character set 128; the calendar's size, and so the form's
            ' size, depends on this font.
            mclMCalendar1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            mclMCalendar1.Name = "mclMCalendar1"
            ' With only one day selectable, SelectionEnd and e.End are both the chosen day.
            mclMCalendar1.MaxSelectionCount = 1
            mclMCalendar1.Location = New Point(0, 0)

            Me.Name = "mFrmMCalendar"
            Me.Text = "年月日の選択"
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.Controls.Add(mclMCalendar1)
            ' The form is sized to the calendar here and again on each show, because the caller's
            ' settings can change the calendar's size.
            Me.ClientSize = mclMCalendar1.Size

            Me.ResumeLayout(False)

        End Sub

        ''' <summary>
        ''' This runs on both show and hide; only the show branch resets state.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)

            If Me.Visible = True Then
                ' Reset on every show so a choice from a previous showing is not reported again
                ' after Esc.
                mblnOutFlag = False
                '選択日の月を表示する（SelectionEnd の設定だけでは表示月が変わらない環境がある）
                mclMCalendar1.SetDate(mclMCalendar1.SelectionEnd)
                Me.ClientSize = mclMCalendar1.Size
                mclMCalendar1.Focus()
            End If
        End Sub

        ''' <summary>
        ''' 日付を返して閉じる。
        ''' </summary>
        Private Sub subSelect(ByVal dtmDate As Date)
            ' .Date drops any time of day, so callers always get midnight.
            mdtmOutDate = dtmDate.Date
            mblnOutFlag = True
            ' Setting DialogResult lets ShowDialog return OK alongside mblnOutFlag.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        ''' <summary>
        ''' DateSelected fires when a day is clicked with the mouse; Enter is handled in
        ''' ProcessDialogKey.
        ''' </summary>
        Private Sub mclMCalendar1_DateSelected(sender As Object, e As DateRangeEventArgs) Handles mclMCalendar1.DateSelected
            Call subSelect(e.End)
        End Sub

        ''' <summary>
        ''' Enter は選択中の日付で確定、Esc は選択なしで閉じる。
        ''' </summary>
        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            ' Enter and Esc are handled here, before the calendar control gets them, and return
            ' True so no further handling happens.
            Select Case keyData
                Case Keys.Enter
                    Call subSelect(mclMCalendar1.SelectionEnd)
                    Return True
                Case Keys.Escape
                    mblnOutFlag = False
                    Me.DialogResult = DialogResult.Cancel
                    Me.Close()
                    Return True
            End Select
            ' Every other key gets the normal dialog-key handling.
            Return MyBase.ProcessDialogKey(keyData)
        End Function

    End Class

End Namespace
