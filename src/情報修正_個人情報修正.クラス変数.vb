' Declares the shared state of the 情報修正_個人情報修正 form, which derives from 情報修正_Basis: master-data
' tables, code and name constants, date-format settings, edit-state flags and a barcode textbox
' field. Its only executable code is the Dispose override, which releases the designer component
' container before handing off to the base class. Option Compare Text applies to this file only,
' so any Like, =, or InStr string comparison written here ignores case under the current culture.
Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class 情報修正_個人情報修正
    Inherits 情報修正_Basis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is True only on an explicit Dispose call. components stays Nothing
        ' when the designer created no components, so the check avoids a null dereference.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not disposing is True, so 情報修正_Basis always gets to release its own
        ' resources after this class's.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

#Region "クラス変数定義"

    ''' <summary>性別マスタ</summary>
    Public Mst性別() As CodeItemInteger

#Region "定数定義"

#Region "資格コードリテラル定数を定義する"

    ''' <summary>【資格マスタ】資格コード：「設定なし」のコード値</summary>
    Private Const LIC_CODE_N As String = "0"
    ''' <summary>【資格マスタ】資格コード：「１号資格者」のコード値</summary>
    Private Const LIC_CODE_1 As String = "1"
    ''' <summary>【資格マスタ】資格コード：「２号資格者」のコード値</summary>
    Private Const LIC_CODE_2 As String = "2"

    ''' <summary>【資格マスタ】資格名：「設定なし」名称</summary>
    Private Const LIC_NAME_N As String = "設定なし"
    ''' <summary>【資格マスタ】資格名：「１号資格者」名称</summary>
    Private Const LIC_NAME_1 As String = "１号資格者"
    ''' <summary>【資格マスタ】資格名：「２号資格者」名称</summary>
    Private Const LIC_NAME_2 As String = "２号資格者"

#End Region

#Region "個人枠設定"

    ''' <summary>個人枠境界線色</summary>
    Private PERSONAL_BORDER_COLOR As Color
    ''' <summary>個人枠線太さ：個人情報枠</summary>
    Private PERSONAL_BORDER_WIDTH As Integer
#End Region

#Region "データグリッドビュー設定"

#End Region

#Region "フォーマット設定"

    ''' <summary>確定日時フォーマット</summary>
    Private Const SETTLED_FORMAT As String = "gy年M月d日 HH:mm:ss.fff"

    ''' <summary>確定日時の年号表示種別</summary>
    Private Const SETTLED_FORMAT_ERA As EraNameTextKind = EraNameTextKind.NORMAL

#End Region

    '#2 フラグ有
#End Region

#Region "選挙マスタクラス"

#End Region

    Private Const ADD_ITEM_TEXT As String = "（新規登録）"

#Region "マスタ読込用データテーブルオブジェクト"
    ''' <summary>名簿区分マスタ</summary>
    Private mNameListMaster As DataTable
    ''' <summary>性別コードマスタ</summary>
    Private mSexMaster As DataTable
    ''' <summary>異動事由コードマスタ</summary>
    Private mExeDateIDMaster As DataTable
    ''' <summary>選挙の種類コードマスタ</summary>
    Private mVoteMaster As DataTable
    ''' <summary>国籍コードマスタ</summary>
    Private mCountryMaster As DataTable
    ''' <summary>選挙人属性コードマスタ</summary>
    Private mVotorAttrMaster As DataTable
    ''' <summary>登録市区町村情報コードマスタ</summary>
    Private mTzgaraMaster As DataTable
    ''' <summary>資格マスタ</summary>
    Private mLicenceMaster As DataTable
    ''' <summary>異動処理事由名称マスタ</summary>
    Private mEditReasonMaster As DataTable
#End Region

#Region "団体マスタクラス"
    ''' <summary>団体マスタ</summary>
    Public MstConstituency As Constituency
#End Region

#Region "検索条件設定"
    ''' <summary>
    ''' These three Boolean flags start as False by VB default until code assigns them.
    ''' </summary>
    Private mbEnableEvent As Boolean    'データグリッドへのデータ入力中フラグ
    Private mbModified As Boolean       'データグリッド値変更フラグ
    Private mbDataLinked As Boolean     'データグリッドとデータテーブルのデータ格納済フラグ
    ''' <summary>
    ''' Holds Nothing until a selection is stored, so a comparison against it must tolerate Nothing.
    ''' </summary>
    Private mtempKeyListDivide As String   'コンボボックス選択項目

#End Region

#Region "変更内容表示"
    ''' <summary>変更内容表示用データテーブル</summary>
    Private mDataTableIdoujouhou As DataTable
    ''' <summary>異動の内容ビューの区 選択Index</summary>
    Private mChangeInfoDGV_ZK_Row As Integer
#End Region

#Region "閲覧のみモード"
    '閲覧のみモードかどうか

#End Region

#Region "個人情報修正モジュール改修用（検索条件保持等）"
#End Region
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until a ReDim or an assignment gives it a
    ''' size.
    ''' </summary>
    Private mChangeFlg() As Boolean

    '異動日が手入力時にカレントDGVの該当データの「選挙」にFIXテキストを設定します
    Private mChangeDay1() As String   '1:手入力項目タイトル(異動日)
    ''' <summary>
    ''' Like mChangeDay1, it is Nothing until allocated.
    ''' </summary>
    Private mChangeDay2() As String   '2:選挙タイトル

    '異動情報欄の世帯主を更新する

#Region "バーコード検索用テキストボックス"
    ''' <summary>
    ''' Not declared WithEvents, so no Handles clause can bind to it, and any event wiring needs
    ''' AddHandler.
    ''' </summary>
    Private mTxtBarcode As ControlBasisTextbox

#End Region


#End Region
End Class
