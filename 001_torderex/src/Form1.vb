' Partial part of the main form that declares the text boxes and labels for certificate and
' revocation-list fields, together with the log location settings and the data objects the rest of
' the class shares. Construction runs InitializeComponent, and disposal releases the components
' container before handing off to the base Form.
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The TextBox and Label fields are declared WithEvents, so other parts of this partial class
    ''' can attach handlers to them with Handles clauses.
    ''' </summary>
    Friend WithEvents TextBoxPolicyOID As System.Windows.Forms.TextBox
    Friend WithEvents LabelPolicyOID As System.Windows.Forms.Label
    Friend WithEvents TextBoxCRLDistributionPoints As System.Windows.Forms.TextBox
    Friend WithEvents LabelCRLDistributionPointos As System.Windows.Forms.Label
    Friend WithEvents TextBoxAuthorityInfoAccess As System.Windows.Forms.TextBox
    Friend WithEvents LabelAuthorityInfoAccess As System.Windows.Forms.Label
    Friend WithEvents TextBoxCryptographicProviderNames As System.Windows.Forms.TextBox
    Friend WithEvents LabelCryptgraphicProviderNames As System.Windows.Forms.Label
    Friend WithEvents TextBoxKeySize As System.Windows.Forms.TextBox
    Friend WithEvents LabelKeySize As System.Windows.Forms.Label
    Friend WithEvents LabelCertificateRevocationList As System.Windows.Forms.Label
    Friend WithEvents TextBoxRevocateDate As System.Windows.Forms.TextBox
    Friend WithEvents LabelRevocateDate As System.Windows.Forms.Label
    Friend WithEvents TextBoxReasonCode As System.Windows.Forms.TextBox
    Friend WithEvents LabelReasonCode As System.Windows.Forms.Label
    Friend WithEvents TextBoxThisUpdate As System.Windows.Forms.TextBox
    Friend WithEvents LabelThisUpdate As System.Windows.Forms.Label
    Friend WithEvents TextBoxNextUpdate As System.Windows.Forms.TextBox
    Friend WithEvents LabelNextUpdate As System.Windows.Forms.Label
    Friend WithEvents LabelNotBefore As System.Windows.Forms.Label
    Friend WithEvents LabelSignatureAlgorithm As System.Windows.Forms.Label
    Friend WithEvents LabelLast As System.Windows.Forms.Label

    ''' <summary>
    ''' ログファイルの格納先
    ''' </summary>
    Public LogDirectory As String
    ''' <summary>
    ''' ログファイル名
    ''' </summary>
    Public LogName As String
    ''' <summary>
    ''' 基本情報の管理オブジェクト
    ''' </summary>
    Private BIdata As BaseInfoData
    ''' <summary>
    ''' 登録順の管理オブジェクト
    ''' </summary>
    Private RGdata As RegistData
    ''' <summary>
    ''' ログ表示の管理オブジェクト
    ''' </summary>
    Private LOGdata As LogFile
    ''' <summary>
    ''' TreeView の数
    ''' </summary>
    Private TreeMax As Integer
    ''' <summary>
    ''' 選択されたメニューの証明書の区分
    ''' </summary>
    Private CertType As Integer

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor. In the designer pattern,
    ''' InitializeComponent is what creates the controls, so the WithEvents fields stay Nothing
    ''' until it has run.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs even if disposing the container throws.
        Try
            ' The container is released only on an explicit Dispose, when disposing is True, and
            ' is skipped when components is Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The same flag is passed on, so the base Form can release its own resources either
            ' way.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
