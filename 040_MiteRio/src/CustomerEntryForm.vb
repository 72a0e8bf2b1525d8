Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread
Imports GrapeCity.Win.Editors.Fields
Imports GrapeCity.Win.Editors.Services
Imports GrapeCity.Win.Editors.Events
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

    ''' <summary>
    ''' These are named-style keys. Any place that registers or looks up these styles must use
    ''' the constants rather than repeating the strings, so that a rename reaches both sides.
    ''' </summary>
    Private Const C_STYLENAME_DELCHK As String = "styDelChk"
    ''' <summary>
    ''' All four keys are different strings, and any new key must differ from each of them, because
    ''' two constants with the same value would name one and the same style.
    ''' </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_TEXT_RIGHT As String = "styTextRight"
    ''' <summary>
    ''' Callers must use this constant and not a string built from its name. Its value is "styNum",
    ''' so a key typed as "styInteger" would not match the registered style.
    ''' </summary>
    Private Const C_STYLENAME_INTEGER As String = "styNum"

    ''' <summary>
    ''' This is Nothing until a list is assigned. Code that enumerates or counts it must check
    ''' for Nothing first. An empty list and Nothing are different states.
    ''' </summary>
    Private m_tokskData As List(Of CLS_M32_Toksk.gtypToksk)
    ''' <summary>
    ''' This starts at 0 until it is set.
    ''' </summary>
    Private m_grpSyosaiHeight As Integer

    ''' <summary>
    ''' An unassigned enum field holds the member whose value is 0.
    ''' </summary>
    Private m_curTaisyo As enmTaisyo

    ''' <summary>
    ''' Like the column indexes below, these start at 0, which is a real cell position. A zero
    ''' value does not mean that no cell has been chosen yet.
    ''' </summary>
    Private m_curRow As Integer                 ' 現在の行
    ''' <summary>
    ''' Read this with m_curRow as one cell position. If one is set without the other, the pair can
    ''' name a cell nobody selected, for example the new row paired with the old column.
    ''' </summary>
    Private m_curCol As Integer                 ' 現在の列
    ''' <summary>
    ''' This is Nothing until an editor is assigned, so callers must test it before calling
    ''' members on it.
    ''' </summary>
    Private m_curEditor As Control              ' 現在のエディター

    ''' <summary>
    ''' These column indexes start at 0, which is itself a valid zero-based Spread column. Until
    ''' they are assigned, every one of them points at the first column, so they must be set
    ''' before any cell is read or written through them.
    ''' </summary>
    Private m_chgCol As Integer                 ' 変更列
    ''' <summary>
    ''' All six column fields share the default 0. Before they are assigned, a write through
    ''' m_delCol and a read through m_cdCol both reach column 0, so they would touch the same cell.
    ''' </summary>
    Private m_delCol As Integer                 ' 削除列
    Private m_cdCol As Integer                  ' コード列
    Private m_nmCol As Integer                  ' 区分名
    Private m_rmCol As Integer                  ' 内容１列
    ''' <summary>
    ''' Nothing in these declarations keeps the six indexes distinct or inside the sheet. Each one
    ''' must be a zero-based column below the sheet's column count, so with ten columns the valid
    ''' values are 0 through 9.
    ''' </summary>
    Private m_trkCol As Integer                 ' 変更履歴列

    'モード変数
    Private m_mode As MyMode
    ''' <summary>
    ''' Until it is assigned, this holds the default for hjoCheck. That is Nothing if hjoCheck is a
    ''' class, all-default fields if it is a structure, and the member whose value is 0 if it is an
    ''' enum.
    ''' </summary>
    Private m_targetHjo As hjoCheck

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any Handles clause that names one binds to
    ''' whatever control the field holds. Assigning a new control moves those handlers to it, and
    ''' assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents lblCurrentName As Label
    Friend WithEvents btnUrl As Button
    Friend WithEvents btnMail As Button
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, so it must not touch any control on this form.
    ''' Screen updates belong in ProgressChanged or RunWorkerCompleted. Calling RunWorkerAsync
    ''' again while IsBusy is True throws InvalidOperationException.
    ''' </summary>
    Friend WithEvents bgWorkerKousin As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Every control field holds Nothing until a control is assigned to it, so reading a property
    ''' or calling a method on one before then raises NullReferenceException.
    ''' </summary>
    Friend WithEvents txtItiranKm As Ctl_GcColorText
    Friend WithEvents txtBikou As Ctl_GcColorText
    Friend WithEvents pnlSetumei As Panel
    Friend WithEvents txtTokskBnrCd1 As Ctl_GcCdBox
    Friend WithEvents lblTokskBnrNm1 As Label
    Friend WithEvents cboTokskSyubetu As Ctl_GcColorCombo
    ''' <summary>
    ''' The order of these declarations has no effect on layout, tab order or z-order, so listing
    ''' the fields from 5 down to 1 changes nothing on screen. Those come from each control's
    ''' properties and from the order controls are added to their containers.
    ''' </summary>
    Friend WithEvents txtTokskKbn5 As Ctl_GcColorText
    Friend WithEvents txtTokskKbn4 As Ctl_GcColorText
    Friend WithEvents txtTokskKbn3 As Ctl_GcColorText
    Friend WithEvents txtTokskKbn2 As Ctl_GcColorText
    Friend WithEvents txtTokskKbn1 As Ctl_GcColorText
    ''' <summary>
    ''' Friend makes this field reachable from any code in the same assembly. Code outside this form
    ''' can therefore read the control or replace it, and replacing it also moves the handlers bound
    ''' through Handles.
    ''' </summary>
    Friend WithEvents BillingCustomerCodeBox As Ctl_GcCdBox
    Friend WithEvents lblSeqskRm As Label
    Friend WithEvents lblSeiqSim As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents lblTokskKbn5 As Label
    Friend WithEvents lblTokskKbn4 As Label
    Friend WithEvents lblTokskKbn3 As Label
    Friend WithEvents lblTokskKbn2 As Label
    Friend WithEvents lblTokskKbn1 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents txtItiranNum As Ctl_GcColorNum
    Friend WithEvents txtItiranDate As Ctl_GcColorDate
    Friend WithEvents cboItiranCombo As Ctl_GcColorCombo
    Friend WithEvents cboTaxProcFl As Ctl_GcColorCombo
    Friend WithEvents cboGenkakeFl As Ctl_GcColorCombo
    ''' <summary>
    ''' A Handles clause refers to a WithEvents field by name, so renaming a field here means
    ''' updating every Handles clause that names it. Otherwise those handlers stop compiling.
    ''' </summary>
    Friend WithEvents _taxRoundingCombo As Ctl_GcColorCombo
    Friend WithEvents _amountRoundingCombo As Ctl_GcColorCombo
    Friend WithEvents cboTkaSyurui As Ctl_GcColorCombo
    Friend WithEvents Label34 As Label
    Friend WithEvents lblSoufu As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents txtSoufuCd As Ctl_GcCdBox
    Friend WithEvents lblSoufuRm As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents Label41 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents txtTkaKakeRate As Ctl_GcColorNum
    Friend WithEvents lblUnsou As Label
    Friend WithEvents txtTegataSite As Ctl_GcColorNum
    Friend WithEvents Label44 As Label
    Friend WithEvents _yayoiSlipLabel As Label
    Friend WithEvents cboSokudenFl As Ctl_GcColorCombo
    Friend WithEvents YayoiSubsidiaryText As Ctl_GcColorText
    Friend WithEvents Label64 As Label
    Friend WithEvents _invoicePrintCombo As Ctl_GcColorCombo
    Friend WithEvents Label65 As Label
    Friend WithEvents _sealPrintCombo As Ctl_GcColorCombo
    Friend WithEvents Label66 As Label
    Friend WithEvents Label73 As Label
    Friend WithEvents Label71 As Label
    Friend WithEvents cboTesuuryoFl As Ctl_GcColorCombo
    Friend WithEvents cboSimeYmd3 As Ctl_GcColorCombo
    Friend WithEvents cboSimeYmd2 As Ctl_GcColorCombo
    Friend WithEvents cboSimeYmd1 As Ctl_GcColorCombo
    Friend WithEvents Label45 As Label
    Friend WithEvents pnlSime As Panel
    Friend WithEvents Label49 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents Label53 As Label
    Friend WithEvents Label51 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents txtUnsouCd As Ctl_GcCdBox
    Friend WithEvents lblUnsouRm As Label
    Friend WithEvents Ani_ProgressRev1 As Ani_ProgressRev
    Friend WithEvents txtKeisyoNm As Ctl_GcColorText
    Friend WithEvents cboItiranJigyou As Ctl_GcColorCombo
    Friend WithEvents _businessCombo As Ctl_GcColorCombo
    Friend WithEvents BankAccountCodeBox As Ctl_GcCdBox
    Friend WithEvents lblKozaNm As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents radSimeTuki As Ctl_ColorRadio
    Friend WithEvents radSimeSyu As Ctl_ColorRadio
    Friend WithEvents radSimeTudo As Ctl_ColorRadio
    Friend WithEvents radSearchKm As Ctl_ColorRadio
    Friend WithEvents radSearchCd As Ctl_ColorRadio
    Friend WithEvents radSearchNm As Ctl_ColorRadio
    Friend WithEvents Label32 As Label
    ''' <summary>
    ''' This is a separate worker from bgWorkerKousin, and the same threading rule applies.
    ''' DoWork must not reach the controls, and RunWorkerAsync must not be called while IsBusy
    ''' is True. Nothing here stops both workers from running at once.
    ''' </summary>
    Friend WithEvents bgWorkerHyoji As System.ComponentModel.BackgroundWorker
    Friend WithEvents cboKeisyoNm As Ctl_GcColorCombo
    Friend WithEvents cboItiranKeisyoNm As Ctl_GcColorCombo
    Friend WithEvents lblCnter As Label
    Friend WithEvents cboChuketM As Ctl_GcColorCombo
    Friend WithEvents Label35 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents cboChuketD As Ctl_GcColorCombo
    Friend WithEvents cboHonketD As Ctl_GcColorCombo
    Friend WithEvents Label77 As Label
    Friend WithEvents Label78 As Label
    Friend WithEvents cboHonketM As Ctl_GcColorCombo
    Friend WithEvents Label79 As Label
    Friend WithEvents txtItiranYayoiHjo As Ctl_GcColorText
    Friend WithEvents txtBugyoTorisk As Ctl_GcColorText
    Friend WithEvents lblBugyoTorisk As Label
    Friend WithEvents txtItiranBugyoTorisk As Ctl_GcColorText
    Friend WithEvents txtKaisyuCd1 As Ctl_GcCdBox
    Friend WithEvents Label80 As Label
    Friend WithEvents txtSousaiSirskCd As Ctl_GcCdBox
    Friend WithEvents lblSousaiSirskRm As Label
    Friend WithEvents txtKaisyuCd3 As Ctl_GcCdBox
    Friend WithEvents txtKaisyuCd2 As Ctl_GcCdBox
    Friend WithEvents Label47 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents Label54 As Label
    Friend WithEvents Label48 As Label
    Friend WithEvents txtHonketKaisyuCd As Ctl_GcCdBox
    Friend WithEvents txtChuketKaisyuCd As Ctl_GcCdBox
    Friend WithEvents btnYoteiKakunin As Button
    Friend WithEvents txtYsn_t_gak As Ctl_GcColorNum
    Friend WithEvents txtYsn_r_gak As Ctl_GcColorNum
    Friend WithEvents Label31 As Label
    Friend WithEvents Label56 As Label
    Friend WithEvents Label55 As Label
    Friend WithEvents txtYsn_r_day As Ctl_GcColorDate
    Friend WithEvents txtYsn_t_day As Ctl_GcColorDate
    Friend WithEvents txtItiranYmd As Ctl_GcColorDate
    ''' <summary>
    ''' GcShortcut is a non-visual component, so it has no position or size on the form. It is still
    ''' a WithEvents field, so handlers can bind to its events in the same way as for the controls.
    ''' </summary>
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents Label57 As Label
    Friend WithEvents DropDownButton7 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents DropDownButton8 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents Label58 As Label
    Friend WithEvents ParentCheck As Ctl_ColorCheck
    Friend WithEvents lblKaisyuTudo As Label
    Friend WithEvents PerInvoiceCollectionCodeBox As Ctl_GcCdBox
    Friend WithEvents TreasurySubsidiaryText As Ctl_GcColorText
    Friend WithEvents lblDaijinHjo As Label
    Friend WithEvents txtItiranDaijinHjo As Ctl_GcColorText
    Friend WithEvents txtAdr3 As Ctl_GcColorText
    Friend WithEvents txtAdr4 As Ctl_GcColorText
    Friend WithEvents pnlGaikoku As Panel
    Friend WithEvents radGaikoku_No As Ctl_ColorRadio
    Friend WithEvents radGaikoku_Yes As Ctl_ColorRadio
    Friend WithEvents Label59 As Label
    Friend WithEvents txtTukaCd As Ctl_GcCdBox
    Friend WithEvents Label60 As Label
    Friend WithEvents txtGotantou As Ctl_GcColorText
    Friend WithEvents cboMitPrnFl As Ctl_GcColorCombo
    Friend WithEvents Label61 As Label
    Friend WithEvents txtTokskBnrCd5 As Ctl_GcCdBox
    Friend WithEvents lblTokskBnrNm5 As Label
    Friend WithEvents txtTokskBnrCd4 As Ctl_GcCdBox
    Friend WithEvents lblTokskBnrNm4 As Label
    Friend WithEvents txtTokskBnrCd3 As Ctl_GcCdBox
    Friend WithEvents lblTokskBnrNm3 As Label
    Friend WithEvents txtTokskBnrCd2 As Ctl_GcCdBox
    Friend WithEvents lblTokskBnrNm2 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents pnlItiranJoken As Panel
    Friend WithEvents btnJokenSyosai As Button
    Friend WithEvents grpJokenSyosai As GroupBox
    Friend WithEvents txtFindTokskBnrCd5 As Ctl_GcCdBox
    Friend WithEvents txtFindTikuCd As Ctl_GcCdBox
    Friend WithEvents txtFindTokskBnrCd4 As Ctl_GcCdBox
    Friend WithEvents txtFindTokskBnrCd3 As Ctl_GcCdBox
    Friend WithEvents txtFindTokskBnrCd2 As Ctl_GcCdBox
    Friend WithEvents txtFindTokskBnrCd1 As Ctl_GcCdBox
    Friend WithEvents lblItiranHinBnr5 As Label
    Friend WithEvents Label63 As Label
    Friend WithEvents lblItiranHinBnr4 As Label
    Friend WithEvents lblItiranHinBnr3 As Label
    Friend WithEvents lblItiranHinBnr2 As Label
    Friend WithEvents lblItiranHinBnr1 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents chkFindGakikokuSoto As Ctl_ColorCheck
    Friend WithEvents chkFindGakikokuUti As Ctl_ColorCheck
    Friend WithEvents Label26 As Label
    Friend WithEvents Label67 As Label
    Friend WithEvents txtFindSimebi As Ctl_GcColorText
    Friend WithEvents Panel4 As Panel
    Friend WithEvents chkFindSimeTudo As Ctl_ColorCheck
    Friend WithEvents chkFindSimeSyu As Ctl_ColorCheck
    Friend WithEvents chkFindSimeTuki As Ctl_ColorCheck
    Friend WithEvents Label69 As Label
    Friend WithEvents Label68 As Label
    Friend WithEvents Panel5 As Panel
    Friend WithEvents chkFindTaxProcIkkatu As Ctl_ColorCheck
    Friend WithEvents chkFindTaxProcUti As Ctl_ColorCheck
    Friend WithEvents chkFindTaxProcSoto As Ctl_ColorCheck
    Friend WithEvents txtFindSeqskCd As Ctl_GcCdBox
    Friend WithEvents Label70 As Label
    Friend WithEvents Label62 As Label
    Friend WithEvents txtFindAdr As Ctl_GcColorText
    Friend WithEvents Label72 As Label
    Friend WithEvents chkFindTaxProcNasi As Ctl_ColorCheck
    Friend WithEvents cboGaiJyuPrnFl As Ctl_GcColorCombo
    Friend WithEvents Label74 As Label
    Friend WithEvents lblSeiqKakutei As Label
    Friend WithEvents Panel6 As Panel
    Friend WithEvents cboNyukinGrpKbn As Ctl_GcColorCombo
    Friend WithEvents Label75 As Label
    Friend WithEvents Panel8 As Panel
    Friend WithEvents Panel9 As Panel
    Friend WithEvents Panel10 As Panel
    Friend WithEvents cboItiranNyukinGrpKbn As Ctl_GcColorCombo
    Friend WithEvents _usageTypeCombo As Ctl_GcColorCombo
    ''' <summary>
    ''' As with the Kbn fields above, declaring txtBikou3 before txtBikou2 does not decide which one
    ''' the user reaches first. That order comes from the controls' tab settings.
    ''' </summary>
    Friend WithEvents txtBikou3 As Ctl_GcColorText
    Friend WithEvents txtBikou2 As Ctl_GcColorText
    Friend WithEvents Label81 As Label
    Friend WithEvents Label76 As Label
    Friend WithEvents Panel11 As Panel
    Friend WithEvents pnlFurikae As Panel
    Friend WithEvents Label82 As Label
    Friend WithEvents AutoDebitRequiredCheck As Ctl_ColorCheck
    Friend WithEvents Label92 As Label
    Friend WithEvents pnlJidoHikiKozaFl As Panel
    Friend WithEvents radJidoHikiKozaFl_KozaCd As Ctl_ColorRadio
    Friend WithEvents radJidoHikiKozaFl_Toksk As Ctl_ColorRadio
    Friend WithEvents pnlJidoKozaSyu As Panel
    Friend WithEvents radJidoKozaSyu_Toza As Ctl_ColorRadio
    Friend WithEvents radJidoKozaSyu_Futu As Ctl_ColorRadio
    Friend WithEvents Label85 As Label
    Friend WithEvents Label86 As Label
    Friend WithEvents Label87 As Label
    Friend WithEvents Label88 As Label
    Friend WithEvents Label83 As Label
    Friend WithEvents Label89 As Label
    Friend WithEvents Label90 As Label
    Friend WithEvents Label91 As Label
    Friend WithEvents txtJidoMeigi As Ctl_GcColorText
    Friend WithEvents txtJidoKozaNo As Ctl_GcColorText
    Friend WithEvents txtJidoSitenNm As Ctl_GcColorText
    Friend WithEvents txtJidoSitenCd As Ctl_GcColorText
    Friend WithEvents txtJidoBankNm As Ctl_GcColorText
    Friend WithEvents txtJidoBankCd As Ctl_GcColorText
    Friend WithEvents Label84 As Label
    Friend WithEvents txtIraininNm As Ctl_GcColorText
    Friend WithEvents lblTitle_IraininNm As Label
    Friend WithEvents Label93 As Label
    ''' <summary>
    ''' A field declared here shows nothing by itself. The control must also be created, assigned to
    ''' the field and added to a container before it appears or raises events.
    ''' </summary>
    Friend WithEvents Label94 As Label

End Class
