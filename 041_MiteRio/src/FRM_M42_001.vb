' Declares the designer-side portion of a form derived from FRM_COM01_001: named style keys for
' the list grid, fields that track list data, the active cell and editor, column positions and
' screen mode, and the WithEvents controls for the Fb account entry group. Nothing here assigns
' the fields, so each starts at Nothing or 0 until set elsewhere in the class.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FRM_M42_001
    Inherits MiteRio.FRM_COM01_001

    '============================================================================================================*
    '   定数定義
    '============================================================================================================*

    'スタイル名称
    Private Const C_STYLENAME_DELCHK As String = "styDelChk"            '一覧 削除チェックボックス用
    ''' <summary>
    ''' Each style key is a plain string, so every place that registers or looks up a style must use
    ''' the same constant.
    ''' </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"                '一覧 テキストボックス用
    Private Const C_STYLENAME_TEXT_RIGHT As String = "styTextRight"     '一覧 テキストボックス用（右寄せ）
    Private Const C_STYLENAME_YMD As String = "styYmd"                  '一覧 日付項目用
    Private Const C_STYLENAME_INTEGER As String = "styNum"              '一覧 数値項目用

    '============================================================================================================*
    '   変数宣言
    '============================================================================================================*
    Private m_sirskData As List(Of CLS_M42_Sirsk.gtypSirsk)

    '詳細（条件指定フレーム）表示状態
    Private m_grpSyosaiHeight As Integer    '展開時の高さを保持

    '詳細（条件指定フレーム）現在選択中の対象
    Private m_curTaisyo As enmTaisyo

    ''' <summary>
    ''' Both indexes start at 0, which cannot be told apart from a real first row or column until a
    ''' value is assigned.
    ''' </summary>
    Private m_curRow As Integer         '現在アクティブな行
    Private m_curCol As Integer         '現在アクティブな列
    ''' <summary>
    ''' Stays Nothing until an editor is selected, so code that reads it must check for Nothing
    ''' first.
    ''' </summary>
    Private m_curEditor As Control      '現在選択されているエディター

    '履歴一覧のマウスダウンフラグ

    Private m_chgCol As Integer     '共通列（変更）
    ''' <summary>
    ''' All of these column indexes default to 0, so before they are assigned every one of them
    ''' points at column 0.
    ''' </summary>
    Private m_delCol As Integer     '共通列（有効/無効）
    Private m_cdCol As Integer      '共通列（得意先コード）
    Private m_nmCol As Integer      '共通列（得意先名１）
    Private m_rmCol As Integer      '共通列（得意先名２）
    Private m_trkCol As Integer     '共通列（取引区分）

    'モード（画面）
    Private m_mode As MyMode        '現在（最後）のモード
    ''' <summary>
    ''' Starts as Nothing rather than an empty string.
    ''' </summary>
    Private m_DefaultSirskBnrCd As String

    Private m_targetHjo As hjoCheck

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, assigning a new control to one of them moves
    ''' its Handles-bound handlers from the old instance to the new one.
    ''' </summary>
    Friend WithEvents txtFbTesuryo As Ctl_GcColorNum
    Friend WithEvents DropDownButton1 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents cboFbTesuryoFl As Ctl_GcColorCombo
    Friend WithEvents txtFbKozaKn As Ctl_GcColorText
    Friend WithEvents lblFbBankCd As System.Windows.Forms.Label
    Friend WithEvents cboFbKozaSyu As Ctl_GcColorCombo
    Friend WithEvents lblFbBankNm As System.Windows.Forms.Label
    Friend WithEvents txtFbSitenKn As Ctl_GcColorText
    Friend WithEvents lblFbSitenCd As System.Windows.Forms.Label
    Friend WithEvents txtFbSitenNm As Ctl_GcColorText
    Friend WithEvents lblFbSitenNm As System.Windows.Forms.Label
    Friend WithEvents txtFbSitenCd As Ctl_GcColorText
    Friend WithEvents lblFbKozaNo As System.Windows.Forms.Label
    Friend WithEvents txtFbBankkn As Ctl_GcColorText
    Friend WithEvents lblFbKozaKn As System.Windows.Forms.Label
    Friend WithEvents txtFbBankNm As Ctl_GcColorText
    Friend WithEvents lblFbTesuryoFl As System.Windows.Forms.Label
    Friend WithEvents txtFbBankCd As Ctl_GcColorText
    Friend WithEvents chkFbFl As Ctl_ColorCheck
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents lblFbBankkn As System.Windows.Forms.Label
    Friend WithEvents lblFbFuriHouFl As System.Windows.Forms.Label
    Friend WithEvents lblFbSitenKn As System.Windows.Forms.Label
    Friend WithEvents lblFbKozaSyu As System.Windows.Forms.Label

End Class
