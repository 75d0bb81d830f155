' Declares the designer-managed half of a Windows Forms class: the controls (a panel, a radio
' button, a set of vote-state check boxes and a button typed as ControlBasisButton), the private
' fields for dates, election data, the transfer file, the database and the SQL text, and the text
' constants for item labels, suffixes and conversion kinds. Option Compare Text makes string
' comparisons in this file, such as = and InStr, ignore case according to the system locale.
Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ホスト連携_ホスト転送
    Inherits Mirenia.ホスト連携_Basis


    'フォームがコンポーネントの一覧をクリーンアップするのに使用します。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose (disposing is True), not during
        ' finalization; the base Dispose still runs in every case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents so that Handles clauses can bind its events.
    ''' </summary>
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents opt選挙人条件_返戻 As System.Windows.Forms.RadioButton
    Friend WithEvents chk投票状態_名簿対照 As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票状態_当日投票 As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票状態_交付 As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票状態_受理 As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票状態_期日前 As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票状態_拒否 As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票状態_保留 As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票状態_交付無効 As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票状態_受理無効 As System.Windows.Forms.CheckBox
    Friend WithEvents chk投票状態_返票 As System.Windows.Forms.CheckBox
    Friend WithEvents cmd転送ﾌｧｲﾙ結合 As Mirenia.ControlBasisButton


    Private mdat執行日 As Date

    Private mdat３ヶ月前 As Date

    Private mstr選挙ID() As String
    Private mint選挙区分() As ElectionWorkKind
    Private mstr執行日() As String

    Private mobj転送ファイル As Cテキスト作成


    Private mdat抽出実行日 As Date

    Private MySql As String  'SQL文
    Private mobjAdoDB As CDB

    Private mobjホスト転送管理 As Cホスト転送管理
    Private mint名簿区分 As ElectionListKind
    Private mintColumnIndexSave As Integer

    ''' <summary>
    ''' These constants are held only in this form, so any text they must match has to be updated
    ''' here as well.
    ''' </summary>
    Private Const mstr転送項目_資格NEC As String = "【資格（NEC）】"
    Private Const mstr転送項目_投票処理区分NEC As String = "【投票処理区分（NEC）】"
    Private Const mstr転送項目_投票状態別日付 As String = "【投票状態別日付】"
    Private Const mstr転送項目_投票状態別交付日 As String = "【投票状態別交付日】"

    Private Const mstr転送項目_抄本区分AGS As String = "【抄本区分（AGS）】"
    Private Const mstr転送項目_入場券返送情報有無 As String = "入場券返送情報"
    Private Const mstr転送項目_入場券返送フラグ As String = "入場券返送フラグ"
    Private Const mstr転送項目_入場券再発行フラグ As String = "入場券再発行フラグ"
    Private Const mstr転送項目_年齢 As String = "年齢"


    Private Const mstr付加文字_投票処理区分 As String = "_TSK_"
    Private Const mstr付加文字_投票状態別日付 As String = "_TJD_"

    Private Const mstr全選挙抽出 As String = "all"

    Private Const mstr変換区分_改行 As String = "改行"
    Private Const mstr変換区分_TJ As String = "TJ"
    Private Const mstr変換区分_Jx As String = "J"

End Class
