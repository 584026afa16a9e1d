Namespace NnsTextBox

    '-------------------------------------------------------------------
    '  入力制御付きテキストボックス
    '   NnsNextFocus : Enter で次のコントロールへ移動
    '   NnsSelAll    : フォーカス取得時に全選択
    '   NnsMode      : 入力可能文字（hankaku=数字のみ、ALL_KIGOU=数字と記号）
    '  その他の Nns プロパティは値を保持するのみ。
    '-------------------------------------------------------------------
    Public Class NnsTextBox
        Inherits TextBox

        ''' <summary>
        ''' Has only one value, and NnsCharMode is just stored; input filtering uses NnsMode.
        ''' </summary>
        Public Enum CHAR_MODE
            hankaku = 0
        End Enum

        Public Enum USE_MODE
            hankaku = 0
            ''' <summary>
            ''' Digits plus printable ASCII symbols, handled in OnKeyPress.
            ''' </summary>
            ALL_KIGOU = 1
        End Enum

        Public Property NnsCharMode As CHAR_MODE = CHAR_MODE.hankaku
        Public Property NnsDecimal As Integer
        Public Property NnsDefault As String = ""
        Public Property NnsErrValue As Boolean
        Public Property NnsExitCheck As Boolean
        Public Property NnsFormat As String = ""
        Public Property NnsMaxByte As Integer
        Public Property NnsMaxValue As Decimal
        Public Property NnsMinValue As Decimal
        Public Property NnsMode As USE_MODE = USE_MODE.hankaku
        Public Property NnsMsg As String = ""
        Public Property NnsNextFocus As Boolean
        Public Property NnsOnlyChar As String = ""
        Public Property NnsSelAll As Boolean
        Public Property Nnsﾏｲﾅｽ As Boolean

        '-------------------------------------------------------------------
        '  機能： フォーカス取得時の全選択
        '-------------------------------------------------------------------
        Protected Overrides Sub OnEnter(e As EventArgs)

            ' The base call runs first so Enter event handlers run before the text is selected.
            MyBase.OnEnter(e)

            ' Selecting all lets the next typed character replace the whole value.
            If NnsSelAll Then
                Me.SelectAll()
            End If

        End Sub

        '-------------------------------------------------------------------
        '  機能： Enter で次のコントロールへ
        '-------------------------------------------------------------------
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)

            ' The base call raises KeyDown first; a handler that sets Handled stops the focus move
            ' below.
            MyBase.OnKeyDown(e)

            If e.Handled Then Exit Sub

            If e.KeyCode = Keys.Enter And NnsNextFocus Then
                Dim frmParent As Form = Me.FindForm()

                ' SuppressKeyPress keeps the Enter character out of KeyPress, so it is neither
                ' typed into the box nor beeped.
                e.Handled = True
                e.SuppressKeyPress = True
                If frmParent IsNot Nothing Then
                    ' Moves forward through tab stops only, including nested containers, and wraps
                    ' from the last control back to the first.
                    frmParent.SelectNextControl(Me, True, True, True, True)
                End If
            End If

        End Sub

        '-------------------------------------------------------------------
        '  機能： 入力文字の制限
        '-------------------------------------------------------------------
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)

            Dim chrKey As Char = e.KeyChar

            ' Control characters (BackSpace, Ctrl+C, Ctrl+V and so on) always pass, in every mode.
            If Not Char.IsControl(chrKey) Then
                Select Case NnsMode
                    Case USE_MODE.hankaku
                        ' Only 0 to 9 are accepted; letters, symbols, spaces and full-width
                        ' characters are dropped.
                        If Not (chrKey >= "0"c And chrKey <= "9"c) Then
                            e.Handled = True
                        End If

                    ' A key passes if it is a digit, or printable ASCII from 0x21 to 0x7E that is
                    ' not a letter or digit, such as "-" or "/". Letters and the space (0x20) are
                    ' dropped.
                    Case USE_MODE.ALL_KIGOU
                        If Not (chrKey >= "0"c And chrKey <= "9"c) And
                           Not (AscW(chrKey) >= &H21 And AscW(chrKey) <= &H7E And Not Char.IsLetterOrDigit(chrKey)) Then
                            e.Handled = True
                        End If
                End Select
            End If

            ' The base call comes after filtering, so KeyPress handlers already see Handled = True
            ' for a dropped key.
            MyBase.OnKeyPress(e)

        End Sub

    End Class

End Namespace
