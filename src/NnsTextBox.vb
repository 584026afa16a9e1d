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

        Public Enum CHAR_MODE
            hankaku = 0
        End Enum

        Public Enum USE_MODE
            hankaku = 0
            ALL_KIGOU = 1
        End Enum

        Private mintCharMode As CHAR_MODE = CHAR_MODE.hankaku
        Private mintDecimal As Integer = 0
        Private mstrDefault As String = ""
        Private mblnErrValue As Boolean = False
        Private mblnExitCheck As Boolean = False
        Private mstrFormat As String = ""
        Private mintMaxByte As Integer = 0
        Private mdecMaxValue As Decimal = 0D
        Private mdecMinValue As Decimal = 0D
        Private mintMode As USE_MODE = USE_MODE.hankaku
        Private mstrMsg As String = ""
        Private mblnNextFocus As Boolean = False
        Private mstrOnlyChar As String = ""
        Private mblnSelAll As Boolean = False
        Private mblnマイナス As Boolean = False

        Public Property NnsCharMode As CHAR_MODE
            Get
                Return mintCharMode
            End Get
            Set(value As CHAR_MODE)
                mintCharMode = value
            End Set
        End Property

        Public Property NnsDecimal As Integer
            Get
                Return mintDecimal
            End Get
            Set(value As Integer)
                mintDecimal = value
            End Set
        End Property

        Public Property NnsDefault As String
            Get
                Return mstrDefault
            End Get
            Set(value As String)
                mstrDefault = value
            End Set
        End Property

        Public Property NnsErrValue As Boolean
            Get
                Return mblnErrValue
            End Get
            Set(value As Boolean)
                mblnErrValue = value
            End Set
        End Property

        Public Property NnsExitCheck As Boolean
            Get
                Return mblnExitCheck
            End Get
            Set(value As Boolean)
                mblnExitCheck = value
            End Set
        End Property

        Public Property NnsFormat As String
            Get
                Return mstrFormat
            End Get
            Set(value As String)
                mstrFormat = value
            End Set
        End Property

        Public Property NnsMaxByte As Integer
            Get
                Return mintMaxByte
            End Get
            Set(value As Integer)
                mintMaxByte = value
            End Set
        End Property

        Public Property NnsMaxValue As Decimal
            Get
                Return mdecMaxValue
            End Get
            Set(value As Decimal)
                mdecMaxValue = value
            End Set
        End Property

        Public Property NnsMinValue As Decimal
            Get
                Return mdecMinValue
            End Get
            Set(value As Decimal)
                mdecMinValue = value
            End Set
        End Property

        Public Property NnsMode As USE_MODE
            Get
                Return mintMode
            End Get
            Set(value As USE_MODE)
                mintMode = value
            End Set
        End Property

        Public Property NnsMsg As String
            Get
                Return mstrMsg
            End Get
            Set(value As String)
                mstrMsg = value
            End Set
        End Property

        Public Property NnsNextFocus As Boolean
            Get
                Return mblnNextFocus
            End Get
            Set(value As Boolean)
                mblnNextFocus = value
            End Set
        End Property

        Public Property NnsOnlyChar As String
            Get
                Return mstrOnlyChar
            End Get
            Set(value As String)
                mstrOnlyChar = value
            End Set
        End Property

        Public Property NnsSelAll As Boolean
            Get
                Return mblnSelAll
            End Get
            Set(value As Boolean)
                mblnSelAll = value
            End Set
        End Property

        Public Property Nnsﾏｲﾅｽ As Boolean
            Get
                Return mblnマイナス
            End Get
            Set(value As Boolean)
                mblnマイナス = value
            End Set
        End Property

        '-------------------------------------------------------------------
        '  機能： フォーカス取得時の全選択
        '-------------------------------------------------------------------
        Protected Overrides Sub OnEnter(e As EventArgs)

            MyBase.OnEnter(e)

            If mblnSelAll Then
                Me.SelectAll()
            End If

        End Sub

        '-------------------------------------------------------------------
        '  機能： Enter で次のコントロールへ
        '-------------------------------------------------------------------
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)

            MyBase.OnKeyDown(e)

            If e.Handled Then Exit Sub

            If e.KeyCode = Keys.Enter And mblnNextFocus Then
                Dim frmParent As Form = Me.FindForm()

                e.Handled = True
                e.SuppressKeyPress = True
                If frmParent IsNot Nothing Then
                    frmParent.SelectNextControl(Me, True, True, True, True)
                End If
            End If

        End Sub

        '-------------------------------------------------------------------
        '  機能： 入力文字の制限
        '-------------------------------------------------------------------
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)

            Dim chrKey As Char = e.KeyChar

            If Not Char.IsControl(chrKey) Then
                Select Case mintMode
                    Case USE_MODE.hankaku
                        If Not (chrKey >= "0"c And chrKey <= "9"c) Then
                            e.Handled = True
                        End If

                    Case USE_MODE.ALL_KIGOU
                        If Not (chrKey >= "0"c And chrKey <= "9"c) And
                           Not (AscW(chrKey) >= &H21 And AscW(chrKey) <= &H7E And Not Char.IsLetterOrDigit(chrKey)) Then
                            e.Handled = True
                        End If
                End Select
            End If

            MyBase.OnKeyPress(e)

        End Sub

    End Class

End Namespace
