/*
 * Runs the billing close screen. F1 or the search button first checks that a business office and a
 * closing date are set. It then reads the customer master rows that act as billing destinations,
 * keeps in m_Result those that FK01_CheckSimeYmd accepts for the date, and shows them one per grid
 * row; F5 goes to SubSimeSyori. SubChangeMode clears m_Result, m_SelLst and the grid together, so
 * grid row i matches m_Result[i] after a search. The collection-schedule, closing-row and
 * master-update writers take their billing destinations from the terminal's DATA_FL = 1 work rows,
 * and where they sum amounts, from DATA_FL = 2 rows.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Globalization;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
	/// <summary>
	/// 請求締切処理：事業所と締日を指定して、その日が締日に当たる請求先（得意先マスタの締日・決済日）を一覧にし（F1 検索）、
	/// 選んだ請求先の請求締切を行う（F5 実行：SubSimeSyori）。
	/// </summary>
	public partial class FRM_LU10_001
	{
		/// <summary>
		/// Caption for every message box raised by this screen.
		/// </summary>
		private const string C_GAMEN_NAME = "請求締切処理";
		/// <summary>一括消費税の伝票の伝票No と、その明細の伝区（消費税）</summary>
		private const int C_IKKATUZEI_DEN_NO = 999999999;
		private const string C_DENKU_ZEI = "590";

		/// <summary>
		/// InitErr disables the condition panels and the grid after a failed load; Joken enables
		/// them for a new search.
		/// </summary>
		private enum MyMode
		{
			InitErr = 0,
			Joken = 1
		}

		/// <summary>締める請求先（得意先マスタの行）</summary>
		private struct typSeqsk
		{
			public string SEQSK_CD;
			public string TOKSK_NM1;
			public string TOKSK_NM2;
			public string TIKU_CD;
			public string EIG_TNT_CD;
			public FKDef.genmSimeType SIME_TYPE;
			/// <summary>前回の請求締切日</summary>
			public string SEIQ_SIM_YMD;
			/// <summary>この締日の回収方法</summary>
			public string KAISYU_CD;
			public int TAX_HSU_FL;
			/// <summary>検索したときの更新カウンタ</summary>
			public int CNTER;
		}

		/// <summary>
		/// Written only at the end of SubChangeMode.
		/// </summary>
		private MyMode m_Mode;
		private FRM_COM09_001 m_frmSyori;
		/// <summary>検索結果（一覧の行の順）と、締める請求先（一覧で選んだ行）</summary>
		private List<typSeqsk> m_Result = new List<typSeqsk>();
		/// <summary>
		/// Cleared together with m_Result by SubChangeMode; Insert_R13_KAISYU_YOTEI runs one
		/// schedule insert per entry.
		/// </summary>
		private List<typSeqsk> m_SelLst = new List<typSeqsk>();
		/// <summary>
		/// Slip writer on the main connection, created in the constructor.
		/// </summary>
		private CLS_D11_Uri m_clsUri;

		public FRM_LU10_001()
		{
			InitializeComponent();
			string strErrMsg = "";
			try
			{
				this.Text = this.lblFrmTitle.Text;
				// If this throws, the finally block shows the message and sets DialogResult.Abort.
				m_clsUri = new CLS_D11_Uri(FK01.gcnnMain);
			}
			catch (Exception ex)
			{
				strErrMsg = ErrText(ex);
			}
			finally
			{
				if (strErrMsg != "")
				{
					MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					this.DialogResult = DialogResult.Abort;
				}
			}
		}

		/// <summary>
		/// Every early return leaves blnInitOk false, so the finally block switches to InitErr; a
		/// message appears only when one was set, after Show() so it sits over a visible form.
		/// </summary>
		private void FRM_LU10_001_Load(object sender, EventArgs e)
		{
			string strErrMsg = "";
			bool blnInitOk = false;
			try
			{
				// A negative result from either setup call returns with strErrMsg filled by that
				// call.
				if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref strErrMsg) < 0)
				{
					return;
				}
				if (FK04.FK04_SetCombo_Jigyou(false, ref strErrMsg, this.cboJigyou) < 0)
				{
					return;
				}
				object cbo = this.cboJigyou;
				// Selects the office entry matching FK01.gstrInpJigyou.
				FK04.FK04_GetComboSelectIndex(ref cbo, FK01.gstrInpJigyou, true, 0, 0);

				// 締日は前回実行した締日、なければ今日
				string strIni = "";
				// A stored value the date control cannot read leaves Value empty, and the check
				// below then falls back to today.
				if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "SimeYmd", ref strIni) == 0 && strIni.Trim() != "")
				{
					this.txtSimeYmd.Text = strIni.Trim();
				}
				if (!this.txtSimeYmd.Value.HasValue)
				{
					this.txtSimeYmd.Value = DateTime.Today;
				}
				// The provisional closing date always starts empty.
				this.txtKariSimeYmd.Value = null;

				// Columns are defined once here; SubChangeMode then empties the rows and enables
				// the conditions.
				SetSpdDefine();
				SubChangeMode(MyMode.Joken);
				blnInitOk = true;
			}
			catch (Exception ex)
			{
				strErrMsg = ErrText(ex);
			}
			finally
			{
				if (!blnInitOk)
				{
					SubChangeMode(MyMode.InitErr);
				}
				if (strErrMsg != "")
				{
					this.Show();
					MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>F1 は検索</summary>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			// F1 is marked handled even when the search button is disabled, so it never reaches
			// the base handler; while the active control's dropdown is open, F1 goes to
			// base.OnKeyDown instead.
			if (e.KeyCode == Keys.F1 && e.Modifiers == Keys.None && this.Enabled && !CtlDef.GetCustomControlIsDroppedDown(this.ActiveControl))
			{
				e.Handled = true;
				if (this.btnSearch.Enabled)
				{
					this.btnSearch.PerformClick();
				}
				return;
			}
			base.OnKeyDown(e);
		}

		/// <summary>F5 実行：一覧で選んだ請求先の請求締切</summary>
		protected override void SubF5Syori()
		{
			// F5 is usable only after a search that found at least one row.
			SubSimeSyori();
		}

		private void btnSearch_Click(object sender, EventArgs e)
		{
			string strErrMsg = "";
			Control objFocus = null;
			try
			{
				// The form is disabled during the search and re-enabled in finally before focus is
				// set, because a control on a disabled form cannot take focus.
				this.Enabled = false;
				// Clears the previous result and grid and turns F5 off, so any failure below
				// leaves F5 unusable.
				SubChangeMode(MyMode.Joken);
				if (this.cboJigyou.SelectedItem == null)
				{
					strErrMsg = "事業所を選択して下さい。";
					objFocus = this.cboJigyou;
					return;
				}
				if (!this.txtSimeYmd.Value.HasValue)
				{
					strErrMsg = "締日を入力して下さい。";
					objFocus = this.txtSimeYmd;
					return;
				}
				// GetResult fills strErrMsg itself when the query fails.
				if (GetResult(ref strErrMsg) != 0)
				{
					return;
				}
				if (this.m_Result.Count == 0)
				{
					strErrMsg = "締切の対象となる請求先がありません。";
					objFocus = this.txtSimeYmd;
					return;
				}
				SetSpdFromResult();
				// This is the only path that turns F5 on.
				SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse);
				objFocus = this.spd1;
			}
			catch (Exception ex)
			{
				strErrMsg = ErrText(ex);
			}
			finally
			{
				this.Enabled = true;
				// Focus moves before the message box, so after closing it the user is on the field
				// to correct.
				if (objFocus != null && objFocus.CanFocus)
				{
					objFocus.Focus();
				}
				if (strErrMsg != "")
				{
					MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// 事業所の請求先（得意先コードが請求先コードになっている得意先）のうち、締日（月締め・週締めの締日、決済日、都度）が
		/// 指定の日に当たるものを m_Result に（コードの順）。0、-255（PO_ErrMsg）。
		/// </summary>
		private int GetResult(ref string PO_ErrMsg)
		{
			// m_Result is emptied first, so a failed query leaves no rows from an earlier search.
			PO_ErrMsg = "";
			this.m_Result.Clear();
			DataSet ds = new DataSet();
			// The WHERE keeps customers of the chosen office whose billing code is empty or their
			// own code. It also keeps customers that any customer in the company names as its
			// billing code. The rows come back ordered by customer code.
			Com01Def.Com01Err ret = FK01.gcnnMain.ExecuteAdapter(
				"SELECT TK.TOKSK_CD, TK.TOKSK_NM1, TK.TOKSK_NM2, TK.TIKU_CD, TK.EIG_TNT_CD, TK.SIME_TYPE, TK.SIME_YMD1, TK.SIME_YMD2, TK.SIME_YMD3, " +
				" TK.KAISYU_CD1, TK.KAISYU_CD2, TK.KAISYU_CD3, TK.KAISYU_CD_TUDO, TK.HONKET_MD, TK.HONKET_KAISYU_CD, TK.CHUKET_MD, TK.CHUKET_KAISYU_CD, " +
				" TK.SEIQ_SIM_YMD, TK.TAX_HSU_FL, TK.CNTER " +
				"FROM M32_TOKSK AS TK " +
				"WHERE TK.KAISYA_CD = @KAISYA_CD AND TK.JIGYOU_CD = @JIGYOU_CD AND " +
				" (ISNULL(TK.SEQSK_CD, '') IN ('', TK.TOKSK_CD) OR TK.TOKSK_CD IN (SELECT SEQSK_CD FROM M32_TOKSK WHERE KAISYA_CD = @KAISYA_CD)) " +
				"ORDER BY TK.TOKSK_CD", ref ds, "",
				new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd), new SqlParameter("@JIGYOU_CD", Strings.Trim(Conversions.ToString(this.cboJigyou.SelectedItem.Tag))));
			if (ret < 0)
			{
				PO_ErrMsg = "得意先マスタの読み込みに失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
				return -255;
			}
			string strSimeYmd = this.txtSimeYmd.Text;
			// A null column read with Convert.ToString becomes an empty string, but a null
			// SIME_TYPE, TAX_HSU_FL or CNTER makes Convert.ToInt32 throw, which ends the search in
			// the caller's catch.
			foreach (DataRow r in ds.Tables[0].Rows)
			{
				FK01.gtypSimeYmdChkArgs args = new FK01.gtypSimeYmdChkArgs();
				args.Initialize();
				args.SIME_TYPE = (FKDef.genmSimeType)Convert.ToInt32(r["SIME_TYPE"]);
				for (int i = 1; i <= 3; i++)
				{
					// Closing days are padded to two characters, e.g. 5 becomes 05 and an empty
					// value becomes 00; KAISYU_CD slot 0 is filled separately from KAISYU_CD_TUDO.
					args.SIME_YMD[i] = Convert.ToString(r["SIME_YMD" + i]).PadLeft(2, '0');
					args.KAISYU_CD[i] = Convert.ToString(r["KAISYU_CD" + i]).Trim();
				}
				args.KAISYU_CD[0] = Convert.ToString(r["KAISYU_CD_TUDO"]).Trim();
				// Slot 0 of KET_MD and KET_KAISYU_CD takes the HONKET columns, slot 1 the CHUKET
				// columns.
				args.KET_MD[0] = Convert.ToString(r["HONKET_MD"]).Trim();
				args.KET_MD[1] = Convert.ToString(r["CHUKET_MD"]).Trim();
				args.KET_KAISYU_CD[0] = Convert.ToString(r["HONKET_KAISYU_CD"]).Trim();
				args.KET_KAISYU_CD[1] = Convert.ToString(r["CHUKET_KAISYU_CD"]).Trim();

				string strKaisyuCd = "";
				string strSimeKbn = "売";
				string strMsg = "";
				// Rows for which FK01_CheckSimeYmd returns non-zero are skipped; on zero,
				// strKaisyuCd comes back filled and is kept as rec.KAISYU_CD.
				if (FK01.FK01_CheckSimeYmd(strSimeYmd, args, ref strKaisyuCd, ref strSimeKbn, ref strMsg) != 0)
				{
					continue;
				}
				typSeqsk rec = new typSeqsk();
				rec.SEQSK_CD = Convert.ToString(r["TOKSK_CD"]).Trim();
				rec.TOKSK_NM1 = Convert.ToString(r["TOKSK_NM1"]).Trim();
				rec.TOKSK_NM2 = Convert.ToString(r["TOKSK_NM2"]).Trim();
				rec.TIKU_CD = Convert.ToString(r["TIKU_CD"]).Trim();
				rec.EIG_TNT_CD = Convert.ToString(r["EIG_TNT_CD"]).Trim();
				rec.SIME_TYPE = args.SIME_TYPE;
				rec.SEIQ_SIM_YMD = Convert.ToString(r["SEIQ_SIM_YMD"]).Trim();
				rec.KAISYU_CD = strKaisyuCd ?? "";
				rec.TAX_HSU_FL = Convert.ToInt32(r["TAX_HSU_FL"]);
				rec.CNTER = Convert.ToInt32(r["CNTER"]);
				this.m_Result.Add(rec);
			}
			return 0;
		}

		/// <summary>一覧の列（請求先、締め、前回の締切）。行で選び、複数選べる。</summary>
		private void SetSpdDefine()
		{
			// titles and widths are parallel arrays, so a new column needs an entry in both.
			string[] titles = { "請求先コード", "請求先名", "締め", "前回締切日" };
			int[] widths = { 110, 360, 70, 100 };
			this.spd1_Main.ColumnCount = titles.Length;
			this.spd1_Main.RowCount = 0;
			for (int c = 0; c < titles.Length; c++)
			{
				this.spd1_Main.ColumnHeader.Cells[0, c].Text = titles[c];
				this.spd1_Main.Columns[c].Width = widths[c];
			}
			// ExtendedSelect lets several rows be picked with Shift and Ctrl.
			this.spd1_Main.OperationMode = OperationMode.ExtendedSelect;
		}

		private void SetSpdFromResult()
		{
			// Row i shows m_Result[i], so the order of m_Result is the grid order.
			this.spd1_Main.RowCount = this.m_Result.Count;
			for (int i = 0; i < this.m_Result.Count; i++)
			{
				typSeqsk rec = this.m_Result[i];
				this.spd1_Main.Cells[i, 0].Text = rec.SEQSK_CD;
				this.spd1_Main.Cells[i, 1].Text = (rec.TOKSK_NM1 + " " + rec.TOKSK_NM2).Trim();
				// Only Syu and Tudo get their own label; every other SIME_TYPE shows as monthly.
				this.spd1_Main.Cells[i, 2].Text = rec.SIME_TYPE == FKDef.genmSimeType.Syu ? "週締め" : rec.SIME_TYPE == FKDef.genmSimeType.Tudo ? "都度" : "月締め";
				this.spd1_Main.Cells[i, 3].Text = Com06.Com06_DayFmt(rec.SEIQ_SIM_YMD);
			}
			// The grid starts with no row selected.
			this.spd1_Main.Models.Selection.ClearSelection();
		}

		/// <summary>モード変更：条件入力（一覧は空、F5 は検索の後）と、開けなかったとき</summary>
		private void SubChangeMode(MyMode PI_Mode)
		{
			// F5 to F11 are turned off in both modes; btnSearch_Click turns F5 back on after a
			// successful search.
			SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse);
			SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse);
			SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse);
			SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse);
			SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse);
			SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse);
			SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse);
			bool blnJoken = PI_Mode == MyMode.Joken;
			this.pnlJoken1.Enabled = blnJoken;
			this.pnlSimeType.Enabled = blnJoken;
			this.spd1.Enabled = blnJoken;
			// Clearing the lists along with the grid stops results or selections from an earlier
			// search from being used.
			this.m_Result.Clear();
			this.m_SelLst.Clear();
			this.spd1_Main.RowCount = 0;
			this.spd1_Main.Models.Selection.ClearSelection();
			this.m_Mode = PI_Mode;
		}

		#region "締切の書き込み"

		/// <summary>
		/// 請求先 PI_Rec の掛売上（または前受）の一括消費税の伝票（伝票No 999999999、締日の日付）を、課税区分・税率ごとの
		/// 一括消費税と端数税 PI_Rows（WLU10_SEIQ_SIME_2 の集計）の明細（行No は消費税の行から）で作る。0、-255。
		/// </summary>
		private int MakeUriStruct(typSeqsk PI_Rec, FKDef.genmGenKakeFl PI_GenkakeFl, DataRow[] PI_Rows, ref CLS_D11_Uri.gtypUriHd PO_HdStruct, ref string PO_ErrMsg)
		{
			// Any exception, including one from a missing office selection, becomes -255 with the
			// message; PO_HdStruct is assigned only on success.
			try
			{
				PO_ErrMsg = "";
				CLS_D11_Uri.gtypUriHd hd = new CLS_D11_Uri.gtypUriHd();
				hd.Initialize();
				hd.KousinSiji = CLS_D11_Uri.enmKouSiji.Add;
				hd.DEN_NO = C_IKKATUZEI_DEN_NO;
				hd.DEN_YMD = this.txtSimeYmd.Text;
				hd.HAIT_YMD = this.txtSimeYmd.Text;
				// DEN_YMD and HAIT_YMD take the closing date as typed; SIME_YMD passes it through
				// Com06_DDto99.
				hd.SIME_YMD = Com06.Com06_DDto99(this.txtSimeYmd.Text);
				hd.TOKSK_CD = PI_Rec.SEQSK_CD;
				hd.TOKSK_NM1 = PI_Rec.TOKSK_NM1;
				hd.TOKSK_NM2 = PI_Rec.TOKSK_NM2;
				hd.SEQSK_CD = PI_Rec.SEQSK_CD;
				hd.GENKAKE_FL = PI_GenkakeFl;
				hd.TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto;
				hd.KEIJO_FL = FKDef.genmKeijoFl.Sumi;
				hd.TAN_CD = PI_Rec.EIG_TNT_CD;
				hd.TIKU_CD = PI_Rec.TIKU_CD;
				hd.JIGYOU_CD = Strings.Trim(Conversions.ToString(this.cboJigyou.SelectedItem.Tag));
				for (int i = 0; i < PI_Rows.Length; i++)
				{
					CLS_D11_Uri.gtypUriBd bd = new CLS_D11_Uri.gtypUriBd();
					bd.Initialize();
					bd.KousinSiji = CLS_D11_Uri.enmKouSiji.Add;
					// Line numbers count up from FK01.gunyTAX_LAST_LINE_NO, one per input row:
					// with three rows they are that value, that value plus 1 and that value plus
					// 2.
					bd.LINE_NO = FK01.gunyTAX_LAST_LINE_NO + i;
					bd.DENKU_CD = C_DENKU_ZEI;
					bd.HIN_CD = FK01.gunyZEI_CD;
					bd.KAZEI_CD = Convert.ToString(PI_Rows[i]["KAZEI_CD"]).Trim();
					bd.ZEIRIT = Convert.ToInt32(PI_Rows[i]["ZEIRIT"]);
					// The row's IKKATUZEI goes to the detail's IKKATUZEI, and HASU_ZEI goes to its
					// ZEI.
					bd.IKKATUZEI = Convert.ToDecimal(PI_Rows[i]["IKKATUZEI"]);
					bd.ZEI = Convert.ToDecimal(PI_Rows[i]["HASU_ZEI"]);
					hd.Bd.Add(bd);
				}
				PO_HdStruct = hd;
				return 0;
			}
			catch (Exception ex)
			{
				PO_ErrMsg = ErrText(ex);
				return -255;
			}
		}

		/// <summary>
		/// 回収予定：締める請求先のこの締日の予定を、掛売上（税抜と一括消費税）の合計で入れ直す（回収方法は締日の回収方法、
		/// 予定日は締日）。0、-255。
		/// </summary>
		private int Insert_R13_KAISYU_YOTEI(string PI_MntYmd, ref string PO_SaiWrnMsg, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			int cnt = 0;
			string strSimeYmd = this.txtSimeYmd.Text;
			// Schedules for this closing date are first deleted for every billing destination in
			// the terminal's DATA_FL = 1 rows, so running the same date again replaces them
			// instead of adding copies.
			if (FK01.gcnnMain.RunSql("DELETE FROM R13_KAISYU_YOTEI WHERE KAISYA_CD = @KAISYA_CD AND SIME_YMD = @SIME_YMD AND SEQSK_CD IN " +
				"(SELECT SEQSK_CD FROM WLU10_SEIQ_SIME_2 WHERE DATA_FL = 1 AND TANID = @TANID AND KAISYA_CD = @KAISYA_CD)", ref cnt,
				Prm("@KAISYA_CD", FK01.gstrKaiCd), Prm("@SIME_YMD", strSimeYmd), Prm("@TANID", FK01.gstrTanmatu)) < 0)
			{
				PO_ErrMsg = "回収予定データの削除に失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
				return -255;
			}
			foreach (typSeqsk rec in this.m_SelLst)
			{
				// Only credit-sale rows (GENKAKE_FL Kake) are summed. HAVING COUNT(*) > 0 keeps a
				// destination with no such rows from getting a schedule, because SUM over zero
				// rows would still return one row with a NULL amount. The scheduled date is the
				// closing date.
				if (FK01.gcnnMain.RunSql("INSERT INTO R13_KAISYU_YOTEI (KAISYA_CD, SEQSK_CD, SIME_YMD, YOTEI_YMD, KAISYU_CD, YOTEI_KIN, TRK_YMD, MNT_YMD, INPMAN, CNTER) " +
					"SELECT @KAISYA_CD, @SEQSK_CD, @SIME_YMD, @SIME_YMD, @KAISYU_CD, SUM(ZEIOFF + IKKATUZEI), @MNT_YMD, @MNT_YMD, @INPMAN, 0 " +
					"FROM WLU10_SEIQ_SIME_2 WHERE DATA_FL = 2 AND GENKAKE_FL = @GENKAKE_FL AND SEQSK_CD = @SEQSK_CD AND TANID = @TANID AND KAISYA_CD = @KAISYA_CD " +
					"HAVING COUNT(*) > 0", ref cnt,
					Prm("@KAISYA_CD", FK01.gstrKaiCd), Prm("@SEQSK_CD", rec.SEQSK_CD), Prm("@SIME_YMD", strSimeYmd), Prm("@KAISYU_CD", rec.KAISYU_CD),
					Prm("@MNT_YMD", ToDate(PI_MntYmd)), Prm("@INPMAN", FK01.gstrInpMan), Prm("@GENKAKE_FL", (int)FKDef.genmGenKakeFl.Kake),
					Prm("@TANID", FK01.gstrTanmatu)) < 0)
				{
					// The loop stops at the first failed insert; rows inserted before it are not
					// undone here.
					PO_ErrMsg = "回収予定データの作成に失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
					return -255;
				}
			}
			return 0;
		}

		/// <summary>会社・事業所の請求締切データを消す。0、-255。</summary>
		private int Delete_LU10_SEIQ(string PI_KaisyaCd, string PI_JigyouCd, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			int cnt = 0;
			// Removes every closing row of the company and office, whatever its closing date.
			if (FK01.gcnnMain.RunSql("DELETE FROM LU10_SEIQ WHERE KAISYA_CD = @KAISYA_CD AND JIGYOU_CD = @JIGYOU_CD", ref cnt,
				Prm("@KAISYA_CD", PI_KaisyaCd), Prm("@JIGYOU_CD", PI_JigyouCd)) < 0)
			{
				PO_ErrMsg = "請求締切データの削除に失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
				return -255;
			}
			return 0;
		}

		/// <summary>
		/// 請求締切ワークから、締める請求先ごとの請求締切データ（締日、税抜売上、一括消費税、得意先マスタの担当・地区）を作る。0、-255。
		/// </summary>
		private int Insert_LU10_SEIQ_Ikkatu(string PI_JigyouCd, string PI_MntYmd, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			int cnt = 0;
			// Writes one group per billing destination in the DATA_FL = 1 rows that exists in the
			// customer master. The LEFT JOIN to DATA_FL = 2 rows, together with ISNULL, gives
			// amounts of 0 when a destination has no sales. A destination missing from the master
			// is dropped by the INNER JOIN.
			if (FK01.gcnnMain.RunSql("INSERT INTO LU10_SEIQ (KAISYA_CD, JIGYOU_CD, SEQSK_CD, SIME_YMD, EIG_TNT_CD, TIKU_CD, URI_ZEIOFF, URI_ZEI, TRK_YMD, MNT_YMD, INPMAN, CNTER) " +
				"SELECT @KAISYA_CD, @JIGYOU_CD, WK.SEQSK_CD, @SIME_YMD, TK.EIG_TNT_CD, TK.TIKU_CD, ISNULL(SUM(W2.ZEIOFF), 0), ISNULL(SUM(W2.IKKATUZEI), 0), @MNT_YMD, @MNT_YMD, @INPMAN, 0 " +
				"FROM WLU10_SEIQ_SIME_2 AS WK " +
				" INNER JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = WK.SEQSK_CD AND TK.KAISYA_CD = WK.KAISYA_CD " +
				" LEFT JOIN WLU10_SEIQ_SIME_2 AS W2 ON W2.SEQSK_CD = WK.SEQSK_CD AND W2.DATA_FL = 2 AND W2.TANID = WK.TANID AND W2.KAISYA_CD = WK.KAISYA_CD " +
				"WHERE WK.DATA_FL = 1 AND WK.TANID = @TANID AND WK.KAISYA_CD = @KAISYA_CD " +
				"GROUP BY WK.SEQSK_CD, TK.EIG_TNT_CD, TK.TIKU_CD", ref cnt,
				Prm("@KAISYA_CD", FK01.gstrKaiCd), Prm("@JIGYOU_CD", PI_JigyouCd), Prm("@SIME_YMD", this.txtSimeYmd.Text),
				Prm("@MNT_YMD", ToDate(PI_MntYmd)), Prm("@INPMAN", FK01.gstrInpMan), Prm("@TANID", FK01.gstrTanmatu)) < 0)
			{
				PO_ErrMsg = "請求締切データの作成に失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
				return -255;
			}
			return 0;
		}

		/// <summary>締めた請求先の得意先マスタ：最終締切日をこの締日に、請求書は未発行に、更新カウンタを進める。0、-255。</summary>
		private int Update_M32_TOKSK_Ikkatu(string PI_MntYmd, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			int cnt = 0;
			// Raising CNTER by one makes it differ from the value held in typSeqsk.CNTER since the
			// search.
			if (FK01.gcnnMain.RunSql("UPDATE M32_TOKSK SET SEIQ_SIM_YMD = @SIME_YMD, SEIQ_FL = 0, MNT_YMD = @MNT_YMD, INPMAN = @INPMAN, CNTER = CNTER + 1 " +
				"WHERE KAISYA_CD = @KAISYA_CD AND TOKSK_CD IN " +
				"(SELECT SEQSK_CD FROM WLU10_SEIQ_SIME_2 WHERE DATA_FL = 1 AND TANID = @TANID AND KAISYA_CD = @KAISYA_CD)", ref cnt,
				Prm("@SIME_YMD", this.txtSimeYmd.Text), Prm("@MNT_YMD", ToDate(PI_MntYmd)), Prm("@INPMAN", FK01.gstrInpMan),
				Prm("@KAISYA_CD", FK01.gstrKaiCd), Prm("@TANID", FK01.gstrTanmatu)) < 0)
			{
				PO_ErrMsg = "得意先マスタの更新に失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
				return -255;
			}
			return 0;
		}

		#endregion

		private static SqlParameter Prm(string PI_Name, object PI_Value)
		{
			// Null becomes DBNull.Value, because a SqlParameter whose Value is null counts as not
			// supplied.
			return new SqlParameter(PI_Name, PI_Value ?? DBNull.Value);
		}

		/// <summary>サーバー時刻（yyyy/MM/dd HH:mm:ss）の日時</summary>
		private static object ToDate(string PI_Ymd)
		{
			DateTime d;
			// Parsing uses the invariant culture; a null or unparseable string becomes
			// DBNull.Value, so the column is stored as NULL.
			return DateTime.TryParse(PI_Ymd ?? "", CultureInfo.InvariantCulture, DateTimeStyles.None, out d) ? (object)d : DBNull.Value;
		}

		private static string ErrText(Exception ex)
		{
			// Frame 1 is the caller of ErrText, so the message names the method that caught the
			// exception.
			StackFrame sf = new StackTrace().GetFrame(1);
			return ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
		}
	}
}
