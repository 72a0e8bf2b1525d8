' Declares this part of a form class derived from FRM_COM01_001: the string keys used as Spread
' style names, the form's working state, and the designer-created controls. Option Strict On makes
' every narrowing conversion and late-bound call in this file a compile error, so values taken
' from editors or cells must be converted explicitly. Because the class is Partial, every field
' here is a member of the whole FRM_M52_001 class and is visible to its other partial
' declarations. The WithEvents fields let handlers with Handles clauses attach to these controls.
Option Strict On

Imports MiteRio.CLS_M52_Hin
Imports GrapeCity.Win.Editors
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_M52_001
    Inherits MiteRio.FRM_COM01_001

#Region "コンスタント"

    ''' <summary>
    ''' The nine style-name constants hold distinct strings, so each one can serve as its own key
    ''' when a style is registered or looked up by name; being Private Const, they can only be used
    ''' inside this class.
    ''' </summary>
    Private Const C_STYLENAME_DELCHK As String = "styDelChk"
    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_TEXT_RIGHT As String = "styRight"
    Private Const C_STYLENAME_YMD As String = "styYmd"
    Private Const C_STYLENAME_INTEGER As String = "styNum"
    Private Const C_STYLENAME_IRISUR As String = "styIrisur"
    Private Const C_STYLENAME_SUR As String = "stySur"
    Private Const C_STYLENAME_JUR As String = "styJur"
    Private Const C_STYLENAME_TANKA As String = "styTnk"

#End Region

#Region "変数定義"

    '表示した資材情報の配列を保持
    Private m_hinData As List(Of CLS_M52_Hin.gtypHin)

    'グループボックスの前の高さを退避（GrpJokenSyosai用）
    Private m_grpSyosaiHeight As Integer

    ''' <summary>
    ''' These four fields together hold one position and its editor; until they are assigned, the
    ''' enum field holds its zero-valued member, the row and column hold 0, and the editor is
    ''' Nothing.
    ''' </summary>
    Private m_curTaisyo As enmTaisyo
    Private m_curRow As Integer
    Private m_curCol As Integer
    ''' <summary>
    ''' Typed as the base Control class so it can hold any kind of editor control; callers must test
    ''' for Nothing before using it.
    ''' </summary>
    Private m_curEditor As Control

    'スプレッドのマウス押下状態

    '   表示列番号
    Private m_chgCol As Integer
    ''' <summary>
    ''' The column-number fields default to 0 until they are set, and 0 is the first valid index in
    ''' Spread's zero-based columns, so reading one too early addresses column 0 instead of raising
    ''' an error.
    ''' </summary>
    Private m_delCol As Integer
    Private m_cdCol As Integer
    Private m_nmCol As Integer
    Private m_rmCol As Integer
    Private m_trkCol As Integer

    ''' <summary>
    ''' Holds the enum member whose value is 0 until the form assigns a mode.
    ''' </summary>
    Private m_mode As MyMode

#End Region

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' With WithEvents, assigning a new instance to one of these fields detaches the Handles-clause
    ''' handlers from the old control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents txtTokskCd As Ctl_GcCdBox
    Friend WithEvents lblTokskRm As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtTaniJur As Ctl_GcColorNum
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents lblCnter As System.Windows.Forms.Label
    Friend WithEvents lblCaseTanka As System.Windows.Forms.Label
    Friend WithEvents lblCaseKomi As System.Windows.Forms.Label
    Friend WithEvents lblCaseNuki As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    ''' <summary>
    ''' A progress control field, declared next to the background worker below.
    ''' </summary>
    Friend WithEvents Ani_ProgressRev1 As Ani_ProgressRev
    Friend WithEvents cboJigyou As Ctl_GcColorCombo
    Friend WithEvents cboItiranJigyou As Ctl_GcColorCombo
    Friend WithEvents cboTaniNm As Ctl_GcColorCombo
    ''' <summary>
    ''' DoWork handlers for this worker run on a thread-pool thread, so they must not touch the
    ''' form's controls directly. When the worker is started from the UI thread, ProgressChanged and
    ''' RunWorkerCompleted are raised back on that thread, where control updates are allowed.
    ''' </summary>
    Friend WithEvents bgWorkerHyoji As System.ComponentModel.BackgroundWorker
    Friend WithEvents cboJurTaniNm As Ctl_GcColorCombo
    Friend WithEvents cboItiranTaniNm As Ctl_GcColorCombo
    Friend WithEvents radSiyoOn As Ctl_ColorRadio
    Friend WithEvents radSiyoOff As Ctl_ColorRadio
    Friend WithEvents txtHatuLotto As Ctl_GcColorNum
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents btnSoukoTouroku As System.Windows.Forms.Button
    Friend WithEvents txtHinBnrCd3 As Ctl_GcCdBox
    Friend WithEvents lblHinBnrNm3 As System.Windows.Forms.Label
    Friend WithEvents txtHinBnrCd2 As Ctl_GcCdBox
    Friend WithEvents lblHinBnrNm2 As System.Windows.Forms.Label
    ''' <summary>
    ''' GrapeCity side buttons attached to editor controls. Holding them as WithEvents fields lets
    ''' their clicks be handled by name; the gaps in their numbering have no effect on behaviour.
    ''' </summary>
    Friend WithEvents DropDownButton9 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton7 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton6 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton5 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton4 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton3 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton2 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton1 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton20 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton14 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton13 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton12 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton11 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton10 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton18 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton19 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton17 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton15 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents SpinButton4 As GrapeCity.Win.Editors.SpinButton
    Friend WithEvents DropDownButton21 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents SpinButton3 As GrapeCity.Win.Editors.SpinButton
    Friend WithEvents SpinButton2 As GrapeCity.Win.Editors.SpinButton
    Friend WithEvents DropDownButton36 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurHgenTnkNuki As Ctl_GcColorNum
    Friend WithEvents DropDownButton37 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents lblJurTanka As System.Windows.Forms.Label
    ''' <summary>
    ''' Setting Visible or Enabled on a WinForms panel also applies to every control inside it, so
    ''' each of these panels can show, hide or lock its group of fields in one step.
    ''' </summary>
    Friend WithEvents pnlKobetu8 As System.Windows.Forms.Panel
    Friend WithEvents pnlKobetu7 As System.Windows.Forms.Panel
    Friend WithEvents pnlKobetu6 As System.Windows.Forms.Panel
    Friend WithEvents pnlKobetu5 As System.Windows.Forms.Panel
    Friend WithEvents pnlKobetu4_Kamoku As System.Windows.Forms.Panel
    Friend WithEvents txtBugyoKariHjo As Ctl_GcColorText
    Friend WithEvents txtYayoiKariHjo As Ctl_GcColorText
    Friend WithEvents txtBugyoKariKmk As Ctl_GcColorText
    Friend WithEvents txtYayoiKariKmk As Ctl_GcColorText
    Friend WithEvents chkKariHjoFl As Ctl_ColorCheck
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents txtDaijinKariKmk As Ctl_GcColorText
    Friend WithEvents txtDaijinKariHjo As Ctl_GcColorText
    Friend WithEvents pnlKobetu3 As System.Windows.Forms.Panel
    Friend WithEvents pnlKobetu2 As System.Windows.Forms.Panel
    Friend WithEvents pnlKobetu1 As System.Windows.Forms.Panel
    Friend WithEvents txtItiranDaijinHjo As Ctl_GcColorText
    Friend WithEvents txtItiranDaijinKmk As Ctl_GcColorText
    Friend WithEvents txtItiranYayoiHjo As Ctl_GcColorText
    Friend WithEvents txtItiranBugyoHjo As Ctl_GcColorText
    Friend WithEvents txtItiranBugyoKmk As Ctl_GcColorText
    ''' <summary>
    ''' A check box paired with the title label below it. Its checked state has to be converted
    ''' explicitly wherever Option Strict requires a Boolean.
    ''' </summary>
    Friend WithEvents chkSyokeihiFl As Ctl_ColorCheck
    Friend WithEvents lblSyokeihiTitle As System.Windows.Forms.Label
    Friend WithEvents txtBikou3 As Ctl_GcColorText
    Friend WithEvents txtBikou2 As Ctl_GcColorText
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label

End Class
