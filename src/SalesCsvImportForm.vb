' Holds the designer-side state of a Windows Forms screen: the labels, text boxes, combo box and
' panel controls, an Oracle connection, command, transaction and reader, several Boolean flags,
' and the XML screen-definition settings. Field initializers run first and create the connection,
' command, encoding and serializer objects. The constructor then runs InitializeComponent to build
' the controls. Dispose releases the component container before handing off to the base form.
Imports System.Windows.Forms
Imports System.Drawing
Imports cls共通処理
Imports cls画面

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel
Imports GrapeCity.ActiveReports.Export.Pdf
Imports Oracle.DataAccess.Client

Imports clsURTZ

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class SalesCsvImportForm
    Inherits System.Windows.Forms.Form

#Region "宣言および定数定義"
    ''' <summary>
    ''' Container for designer-created components; Dispose releases it only when it is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents lblMemo1 As System.Windows.Forms.Label
    Friend WithEvents CntHP As cntHeadPanel.cntHeadPanel
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblRead_Co As System.Windows.Forms.Label
    Friend WithEvents OkCountLabel As System.Windows.Forms.Label
    Friend WithEvents lblOKNG_Co As System.Windows.Forms.Label
    Friend WithEvents lblSyori_Co As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblTouroku_Co As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtOK_File As System.Windows.Forms.TextBox
    Friend WithEvents lblERR_Memo As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNG_File As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRead_File As System.Windows.Forms.TextBox
    Friend WithEvents CboTENPO As System.Windows.Forms.ComboBox
    Friend WithEvents txtTENPO As NnsTextBox.NnsTextBox
    Friend WithEvents lblTenpo As System.Windows.Forms.Label
    Friend WithEvents txtREGNO As NnsTextBox.NnsTextBox
    Friend WithEvents lblREGNO As System.Windows.Forms.Label
    Friend WithEvents txtSDATE As NnsTextBox.NnsTextBox
    Friend WithEvents lblSDATE As System.Windows.Forms.Label
    Friend WithEvents txtMeisai As NnsTextBox.NnsTextBox
    Friend WithEvents lblMeisai As System.Windows.Forms.Label
    Friend WithEvents NgCountLabel As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label

    Private mblnDBOpen As Boolean '   DB Open フラグ
    Private mstrCommand As String '   SQL文
    ''' <summary>
    ''' The connection object exists from construction but nothing here opens it, so it must be
    ''' opened before the command or transaction are used; being Public, other code can share it.
    ''' </summary>
    Public mcnnMate As New Oracle.DataAccess.Client.OracleConnection '   SQL接続

    Public mtrnOracle As Oracle.DataAccess.Client.OracleTransaction '   データベーストランザクション
    Private mcmdMate As New Oracle.DataAccess.Client.OracleCommand '   DBコマンド
    Private drdMate As OracleDataReader '   データ受取用リーダー
    ''' <summary>
    ''' VB array bounds are upper indexes, so Fkey(24) has 25 elements, 0 through 24.
    ''' </summary>
    Private Fkey(24) As Boolean
    '    Fキー制御配列      コマンドボタンのENABLED ﾌﾟﾛﾊﾟﾃｨを直接制御しないこと
    Private mblnChk_Cancel As Boolean '   警告メッセージキャンセル有無 = True
    Private mblnERR_On As Boolean '   入力チェックエラー有 = True
    Private mblnFButton_On As Boolean '   システムボタン制御  True/False コントロール
    Private mconCONTROL As System.Windows.Forms.Control = New System.Windows.Forms.Control
    Private mlbl処理区分 As New System.Windows.Forms.Label
    Private mintBumon As Integer
    Private mintHasu As Integer

    '** XMLﾄﾞｷｭﾒﾝﾄ項目構造体
    Public mXml画面定義 As XmlData
    Public mstr画面定義_File As String = "\INI\H0596OH_売上売掛CSV取込.xml"

    Public mstrXml画面定義_File As String

    ''' <summary>
    ''' Created once per form instance while the field initializers run, ahead of the constructor
    ''' body.
    ''' </summary>
    Public Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ' XmlSerializerを宣言
    Public serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

#End Region

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents control fields stay Nothing until
    ''' it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' When disposing is True the managed components are released; on the finalizer path (False)
    ''' they are skipped. MyBase.Dispose still runs in both cases, so the base form always cleans up
    ''' its own resources.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
