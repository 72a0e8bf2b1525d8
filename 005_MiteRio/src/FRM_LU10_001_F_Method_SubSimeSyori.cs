/*
 * Runs the billing close for the customers selected in the result grid: it recomputes consumption
 * tax for each customer, then rewrites the lump-sum tax slips, collection schedule, close data and
 * customer master in one database transaction. SubSimeSyori drives the run. It gathers the
 * selection into m_SelLst and has MakeWLU10_SEIQ_SIME_2 fill a work table keyed by terminal and
 * company. It then locks and version-checks the customer master and calls
 * UpdateIkkatuZeiDenpyo_Ikkatu once for credit sales and once for advance sales before the
 * remaining steps. The helpers report failure through a nonzero return value and a ref message
 * string, and the driver then just returns. Its finally block rolls back any open transaction,
 * closes the progress form, restores focus and shows the message. SqlEsc doubles quotes in the
 * string values spliced into SQL literals here.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using System.Data;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.Model;
using FarPoint.Win.Spread.CellType;
using static MiteRio.FK01;
using static MiteRio.FK02;
using GrapeCity.Win.Editors;

namespace MiteRio
{
	public partial class FRM_LU10_001
		: FRM_COM01_001
	{
		#region "集計データ作成
		/// <summary>
		/// Any return after BeginTrans succeeds and before Commit leaves blnTransStart true, so
		/// finally rolls back everything written so far. A message placed in strW_ErrMsg is shown
		/// only at the very end.
		/// </summary>
		private void SubSimeSyori()
		{
			// Built here so the catch block can name this method: frame 0 of a trace created
			// inside a method is that method itself.
			StackTrace st = new StackTrace();
			StackFrame sf;
			
			string strW_ErrMsg = "";
			System.Text.StringBuilder strSQL = new System.Text.StringBuilder();
			Com01Def.Com01Err intTransErr;
			DataSet ds;
			string strNow;
			bool blnTransStart = false;

			string strSaiWrnMsg = "";
			Control objSetMouse = null;   // マウスポインタ再セット用
			try
			{
				System.Windows.Forms.Form frmOwner = this;
				// The progress form gets five step labels, and its CancelClicked flag is polled
				// after each major step.
				this.m_frmSyori = new FRM_COM09_001(ref frmOwner, true, new string[] { "ワーク作成", "請求時消費税伝票作成（掛売）", "請求時消費税伝票作成（前受）", "回収予定データ作成", "得意先マスタ更新、請求締切データ更新" });
				//失敗した時に今の状態が解らないようにここではマウスポインタを変えない

				this.Enabled = false;
				
				// 選択した行数が1行以上
				this.m_SelLst.Clear();
				
				FarPoint.Win.Spread.Model.CellRange[] rngCell;
				rngCell = this.spd1_Main.GetSelections();
				// Each selection block contributes rows Row through Row+RowCount-1, so a block
				// starting at row 2 with RowCount 3 adds m_Result[2], [3] and [4]. Grid row
				// numbers are used directly as indexes into m_Result.
				foreach (FarPoint.Win.Spread.Model.CellRange rng in rngCell)
				{
					for (int cnt = rng.Row; cnt <= rng.Row + rng.RowCount - 1; cnt++)
					{
						this.m_SelLst.Add(this.m_Result[cnt]);
					}
				}

				// Checked before any database work, so an empty selection ends with only this
				// message and no transaction.
				if (this.m_SelLst.Count < 1)
				{
					strW_ErrMsg = "選択されていません。";
					return;
				}

				// Server time, not the client clock, is passed on to every later step as the
				// maintenance timestamp.
				strNow = FK01.gcnnMain.GetSvrTime(false);

				// 得意先ごとに集計（（掛売上＋前受売上）×消費税入力区分）＝（掛一括消費税＋掛端数税＋前一括消費税＋前端数税）
				// （掛一括消費税＋掛端数税＋前一括消費税＋前端数税）の伝票を作成
				Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "SimeYmd", this.txtSimeYmd.Text);

				// ワークテーブルに得意先の締め日ベースの集計
				if (MakeWLU10_SEIQ_SIME_2(ref strW_ErrMsg) != 0)
				{
					// A return of 15 (no sales matched) leaves strW_ErrMsg empty, so the run stops
					// with no message shown and no transaction opened.
					return;
				}

				// トランザクションのスタート
				intTransErr = FK01.gcnnMain.BeginTrans();
				
				if (intTransErr != Com01Def.Com01Err.Ok)
				{
					strW_ErrMsg = "トランザクションの開始に失敗しました。";
					return;
				}
				// Set only after BeginTrans succeeds, so finally never rolls back a transaction
				// that was not opened.
				blnTransStart = true;

				//請求締切タ更新対象得意先マスタのロック取得
				strSQL.Length = 0;
				// UPDLOCK holds the customer rows until commit or rollback, so the counter check
				// below still holds when the master is written later. The subquery limits the lock
				// to customers whose key rows (DATA_FL = 1) this terminal put in the work table.
				strSQL.AppendLine("SELECT TOKSK_CD, CNTER FROM M32_TOKSK WITH (UPDLOCK) ");
				strSQL.AppendLine("WHERE ");
				strSQL.AppendLine(" TOKSK_CD IN ");
				strSQL.AppendLine("   (SELECT SEQSK_CD AS TOKSK_CD FROM WLU10_SEIQ_SIME_2 ");
				strSQL.AppendLine("    WHERE ");
				strSQL.AppendLine("     DATA_FL = 1 AND ");
				strSQL.AppendLine("     TANID = '" + SqlEsc(FK01.gstrTanmatu) + "' AND ");
				strSQL.AppendLine("     KAISYA_CD = '" + SqlEsc(FK01.gstrKaiCd) + "') AND ");
				strSQL.AppendLine(" KAISYA_CD = '" + SqlEsc(FK01.gstrKaiCd) + "' ");
				ds = new DataSet();
				intTransErr = FK01.gcnnMain.ExecuteAdapter(strSQL.ToString(), ref ds);
				switch (intTransErr)
				{
					case Com01Def.Com01Err.LockErr:
						strW_ErrMsg = "他端末もしくは自端末で処理中のため更新できません（タイムアウト）\r\n再度検索から行ってください";
						return;
					case Com01Def.Com01Err.Ok:
						// The CNTER read now is compared with the value captured when the grid was
						// searched. A missing row or a changed counter means another session
						// touched that customer since then, and the whole run stops and is rolled
						// back.
						for (int i = 0; i <= this.m_SelLst.Count - 1; i++)
						{
							DataRow[] objRows;
							objRows = ds.Tables[0].Select("TOKSK_CD = '" + SqlEsc(this.m_SelLst[i].SEQSK_CD) + "' ");

							if (objRows.Length == 0)
							{
								strW_ErrMsg = "対象の得意先は他端末もしくは自端末により削除されています\r\n再度検索から行ってください";
								return;
							}
							else
							{
								if (Conversions.ToInteger(objRows[0]["CNTER"]) != this.m_SelLst[i].CNTER)
								{
									strW_ErrMsg = "対象の得意先マスタに対して他端末もしくは自端末から更新処理が行われています\r\n(得意先マスタ　得意先コード[" + this.m_SelLst[i].SEQSK_CD + "])\r\n再度検索から行ってください";
									return;
								}
							}
						}
						break;
					// The Inv result is reported with the same deleted-customer message as a
					// missing row.
					case Com01Def.Com01Err.Inv:
						strW_ErrMsg = "対象の得意先は他端末もしくは自端末により削除されています\r\n再度検索から行ってください";
						return;
					default:
						strW_ErrMsg = "得意先マスタのロックに失敗しました\r\n再度検索から行ってください";
						return;
				}

				// 得意先マスタ更新、請求締切データ更新

				//掛売の一括消費税伝票更新
				if (UpdateIkkatuZeiDenpyo_Ikkatu(FKDef.genmGenKakeFl.Kake, strNow, ref strSaiWrnMsg, ref strW_ErrMsg) != 0)
				{
					return;
				}
                //前受の一括消費税伝票更新
                if (UpdateIkkatuZeiDenpyo_Ikkatu(FKDef.genmGenKakeFl.Mae, strNow, ref strSaiWrnMsg, ref strW_ErrMsg) != 0)
                {
					return;
				}

				// 回収予定データを作成
				// ※ワークテーブル作成時に対象入力区分のデータのみ抽出するようにしたので
				// 回収予定取り込みのみ処理を残してあります
				this.m_frmSyori.ShowProgress(3, 0, 1);  // プログレスバーを表示
                // Both tax slip passes must finish before the collection schedule is built. All of
                // these steps share one transaction, so a failure here also discards the slips
                // written above.
                if (Insert_R13_KAISYU_YOTEI(strNow, ref strSaiWrnMsg, ref strW_ErrMsg) != 0)
				{
					return;
				}

				// 処理年月日削除して挿入
				// 請求締切データ削除
				this.m_frmSyori.ShowProgress(5, 0, 3);  // プログレスバーを表示
				// Close data for the company and for the division held in the Tag of cboJigyou's
				// selected item is deleted and then rebuilt from the work table, so rerunning the
				// close replaces rows rather than adding them. With no item selected, SelectedItem
				// is null and the exception goes to the catch block.
				if (Delete_LU10_SEIQ(FK01.gstrKaiCd, Strings.Trim(Conversions.ToString(this.cboJigyou.SelectedItem.Tag)), ref strW_ErrMsg) != 0)
				{
					return;
				}
				
				// 請求締切ワークから請求締切データを作成
				if (Insert_LU10_SEIQ_Ikkatu(Strings.Trim(Conversions.ToString(this.cboJigyou.SelectedItem.Tag)), strNow, ref strW_ErrMsg) != 0)
				{
					return;
				}

				// DoEvents lets a click on the progress form's cancel button be processed. A
				// cancel here returns with the transaction still open, so finally rolls it back.
				this.m_frmSyori.CountUp(5);
				System.Windows.Forms.Application.DoEvents();
				if (m_frmSyori.CancelClicked)
				{
					strW_ErrMsg = "処理を中止しました";
					return;
				}

				if (Update_M32_TOKSK_Ikkatu(strNow, ref strW_ErrMsg) != 0)
				{
					return;
				}
                
				m_frmSyori.CountUp(5);
				System.Windows.Forms.Application.DoEvents();
				if (m_frmSyori.CancelClicked)
				{
					strW_ErrMsg = "処理を中止しました";
					return;
				}
				
				// コミット
				FK01.gcnnMain.Commit();
				// Cleared right after Commit so that finally does not roll back committed work.
				blnTransStart = false;

				// Warnings returned by the slip and collection steps are shown only after a
				// successful commit.
				if (strSaiWrnMsg != "")
				{
					MessageBox.Show(strSaiWrnMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
			catch (Exception ex)
			{
				// The exception text is combined with this class and method name, and finally
				// still rolls back the open transaction.
				sf = st.GetFrame(0);
				strW_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
			}
			finally
			{
				if (blnTransStart)
				{
					FK01.gcnnMain.RollBack();
					blnTransStart = false;
				}

				try
				{
					// Closing errors are swallowed so that mode reset, re-enabling and the error
					// message still happen.
					if (this.m_frmSyori != null)
					{
						this.m_frmSyori.Close();
						this.m_frmSyori = null;
					}
				}
				catch (Exception)
				{
					// とりあえず無視する
				}

				try
				{
					// The screen returns to condition-entry mode and pnlSimeType becomes the focus
					// target, whether the run succeeded or failed.
					SubChangeMode(MyMode.Joken);

					objSetMouse = pnlSimeType;
				}
				catch (Exception)
				{
					// とりあえず無視する
				}

				// The form is re-enabled before focus is moved, because controls on a disabled
				// form cannot take focus.
				this.Enabled = true;

				try
				{
					if (objSetMouse != null && objSetMouse.Enabled)
					{
						// Activeにならないので明示的に指定
						string strName;
						strName = Information.TypeName(objSetMouse);
						// Panels and group boxes do not take focus themselves. SelectNextControl
						// therefore moves to the next tab stop, descending into child controls,
						// and ActiveControl then holds it.
						if (strName == "Panel" || strName == "GroupBox")
						{
							this.SelectNextControl(objSetMouse, true, true, true, true);
							this.ActiveControl.Focus();
						}
						else
						{
							objSetMouse.Focus();
						}
					}
					else
					{
						// 選択モードに戻す
						// pnlJoken1が通常使用されるパネル
						// まれにパネルの移動とフォーカスが重なって失敗することがあるのでTry
						this.SelectNextControl(pnlJoken1, true, true, true, true);
						this.ActiveControl.Focus();
					}
					objSetMouse = null;
				}
				catch (Exception)
				{
					// とりあえず無視する
				}

				// Shown last, so the message appears over an enabled form that already has focus
				// set.
				if (strW_ErrMsg != "")
				{
					MessageBox.Show(strW_ErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
		}

		/// <summary>
		/// 集計タイプ2（得意先の締め日ベース）集計ワーク作成
		/// </summary>
		private int MakeWLU10_SEIQ_SIME_2(
			ref string PO_ErrMsg
		)
		{
			// Early exits return -255. A return of 15 means no sales matched, and 0 is set only
			// after every step has finished.
			int functionReturnValue = -255;

			Com01Def.Com01Err intRetCD;

			System.Text.StringBuilder objSQL = new System.Text.StringBuilder();
			int intRecCnt = 0;
			// intProgress stays 0 throughout, so each progress call here reports the same step.
			// The total of 5 matches the five CountUp calls below.
			int intProgressTotal = 5;

			int intProgress = 0;  // Progress計測用

			try
			{
				PO_ErrMsg = "";

				m_frmSyori.ShowProgress(intProgress, 0, intProgressTotal);

				// 集計ワークテーブルクリア
				objSQL.Length = 0;
				// Only rows for this terminal and company are cleared; rows written by other
				// terminals stay in the shared table.
				objSQL.Append("DELETE FROM WLU10_SEIQ_SIME_2 WHERE TANID = '" + SqlEsc(FK01.gstrTanmatu) + "' AND KAISYA_CD = '" + SqlEsc(FK01.gstrKaiCd) + "'");
				intRetCD = FK01.gcnnMain.RunSql(objSQL.ToString(), ref intRecCnt);
				if (intRetCD < 0)
				{
					PO_ErrMsg = "ワークテーブルのクリアに失敗しました";
					return functionReturnValue;
				}
				m_frmSyori.CountUp(intProgress);
				System.Windows.Forms.Application.DoEvents();
				if (m_frmSyori.CancelClicked)
				{
					PO_ErrMsg = "処理を中止しました";
					return functionReturnValue;
				}

				// One key row (DATA_FL = 1) per selected customer records the grid's counter and
				// TAX_HSU_FL, which the lock query and the aggregation below read.
				for (int i = 0; i <= this.m_SelLst.Count - 1; i++)
				{
					// 集計ワークに請求先コードを挿入
					objSQL.Length = 0;
					objSQL.AppendLine("INSERT INTO WLU10_SEIQ_SIME_2 ");
					objSQL.AppendLine("(TANID, KAISYA_CD, SEQSK_CD, DATA_FL, TOKSK_CNTER, TAX_HSU_FL) VALUES ");
					objSQL.AppendLine("('" + SqlEsc(FK01.gstrTanmatu) + "','" + SqlEsc(FK01.gstrKaiCd) + "','" + SqlEsc(this.m_SelLst[i].SEQSK_CD) + "',1 ," + Conversions.ToString(this.m_SelLst[i].CNTER) + "," + Conversions.ToString(this.m_SelLst[i].TAX_HSU_FL) + ")");
					intRetCD = FK01.gcnnMain.RunSql(objSQL.ToString(), ref intRecCnt);
					if (intRetCD < 0)
					{
						PO_ErrMsg = "ワークテーブルの請求先コード追加に失敗しました";
						return functionReturnValue;
					}
				}

				m_frmSyori.CountUp(intProgress);
				System.Windows.Forms.Application.DoEvents();
				if (m_frmSyori.CancelClicked)
				{
					PO_ErrMsg = "処理を中止しました";
					return functionReturnValue;
				}

				// 各データを集計
				objSQL.Length = 0;
				// This runs after the old rows are cleared and the key rows inserted, so WK joins
				// only this run's DATA_FL = 1 rows. Sums of pre-tax amount and line tax are
				// written back as DATA_FL = 2 rows, one per customer, GENKAKE_FL, TAX_HSU_FL, tax
				// class and rate. Only posted credit and advance slips for the close date with
				// TAX_PROC_FL 0 are included.
				objSQL.AppendLine("INSERT INTO WLU10_SEIQ_SIME_2 ");
				objSQL.AppendLine("(TANID, KAISYA_CD,  ");
				objSQL.AppendLine(" SEQSK_CD, ");
				objSQL.AppendLine(" DATA_FL, ");
				objSQL.AppendLine(" GENKAKE_FL, ");
				objSQL.AppendLine(" TAX_HSU_FL,");
				objSQL.AppendLine(" ZEIRIT, ");
				objSQL.AppendLine(" KAZEI_CD, ");
				objSQL.AppendLine(" ZEIOFF, ");
				objSQL.AppendLine(" ZEI  ");
				objSQL.AppendLine(" ) ");
				objSQL.AppendLine(" SELECT ");
				objSQL.AppendLine(" '" + SqlEsc(FK01.gstrTanmatu) + "','" + SqlEsc(FK01.gstrKaiCd) + "', ");
				objSQL.AppendLine(" WK.SEQSK_CD,");
				objSQL.AppendLine(" 2,");
				objSQL.AppendLine(" UH.GENKAKE_FL, ");
				objSQL.AppendLine(" WK.TAX_HSU_FL,");
				objSQL.AppendLine(" UB.ZEIRIT AS ZEIRIT, ");
				objSQL.AppendLine(" UB.KAZEI_CD AS KAZEI_CD, ");
				objSQL.AppendLine(" SUM(UB.ZEIOFF) AS ZEIOFF, ");
				objSQL.AppendLine(" SUM(UB.ZEI) AS ZEI ");
				objSQL.AppendLine("FROM ");
				objSQL.AppendLine(" WLU10_SEIQ_SIME_2 AS WK ");
				objSQL.AppendLine(" INNER JOIN D11_URI_HD AS UH ON ");
				objSQL.AppendLine("  (UH.SEQSK_CD = WK.SEQSK_CD AND ");
				objSQL.AppendLine("   UH.KAISYA_CD = WK.KAISYA_CD) ");
				objSQL.AppendLine(" INNER JOIN D12_URI_BD AS UB ON ");
				objSQL.AppendLine("  (UH.KAISYA_CD = UB.KAISYA_CD AND ");
				objSQL.AppendLine("   UH.DATA_NO = UB.DATA_NO) ");
				objSQL.AppendLine("WHERE ");
				objSQL.AppendLine(" WK.TANID = '" + SqlEsc(FK01.gstrTanmatu) + "' AND ");
				objSQL.AppendLine(" UH.SIME_YMD = '" + SqlEsc(Com06.Com06_DDto99(this.txtSimeYmd.Text)) + "' AND ");
				// 2019/10/01 消費税
				objSQL.AppendLine(" UH.TAX_PROC_FL = " + Conversions.ToString(0) + " AND ");
				objSQL.AppendLine(" UH.GENKAKE_FL IN (" + Conversions.ToString(FKDef.genmGenKakeFl.Kake) + "," + Conversions.ToString(FKDef.genmGenKakeFl.Mae) + ") AND ");
				objSQL.AppendLine(" UH.KEIJO_FL = " + Conversions.ToString(FKDef.genmKeijoFl.Sumi) + " AND ");
				// NULLは入ってないはず
				if (this.txtKariSimeYmd.Value.HasValue)
				{
					// When the provisional close date has a value, slips dated after it are left
					// out.
					objSQL.AppendLine(" UH.DEN_YMD <= '" + SqlEsc(this.txtKariSimeYmd.Text) + "' AND ");
				}
				// 2019/10/01 消費税
				objSQL.AppendLine(" UB.LINE_NO < " + Conversions.ToString(FK01.gunyTAX_LAST_LINE_NO) + " AND ");
				objSQL.AppendLine(" WK.KAISYA_CD = '" + SqlEsc(FK01.gstrKaiCd) + "' ");
				objSQL.AppendLine("GROUP BY ");
				objSQL.AppendLine(" WK.SEQSK_CD, ");
				objSQL.AppendLine(" UH.GENKAKE_FL, ");
				objSQL.AppendLine(" WK.TAX_HSU_FL, ");
				objSQL.AppendLine(" UB.KAZEI_CD, ");
				objSQL.AppendLine(" UB.ZEIRIT ");
				intRetCD = FK01.gcnnMain.RunSql(objSQL.ToString(), ref intRecCnt);
				if (intRetCD == Com01Def.Com01Err.Ok && intRecCnt == 0) intRetCD = Com01Def.Com01Err.Inv;  // RunSql は行がなくても Ok、件数で見る

				// An empty aggregation therefore returns 15 with no message, and the caller treats
				// that as a silent stop.
				if (intRetCD != Com01Def.Com01Err.Ok)
				{
					if (intRetCD == Com01Def.Com01Err.Inv)
					{
						// Continue：呼出元で終了とする
						functionReturnValue = 15;
						return functionReturnValue;
					}
					else
					{
						PO_ErrMsg = "売上データの読み込みに失敗しました。";
						return functionReturnValue;
					}
				}

				m_frmSyori.CountUp(intProgress);
				System.Windows.Forms.Application.DoEvents();
				if (m_frmSyori.CancelClicked)
				{
					PO_ErrMsg = "処理を中止しました";
					return functionReturnValue;
				}

				// 一括
				objSQL.Length = 0;
				objSQL.AppendLine("UPDATE WLU10_SEIQ_SIME_2 SET ");
				objSQL.AppendLine(" IKKATUZEI = (CASE TAX_HSU_FL");
				// ZEIRIT is treated as a percentage. For Ari, 0.99 is added away from zero and
				// ROUND(...,0,1) truncates, so any fraction from 0.01 rounds up: ZEIOFF 1234 at
				// rate 10 gives 123.4, then 124.39, then 124. For Nashi the value is truncated to
				// 123. Any other flag rounds half away from zero, so 123.4 gives 123 and 123.5
				// gives 124.
				objSQL.AppendLine(" WHEN " + Conversions.ToString((int)FKDef.gcstrNashiAri.Ari) + " THEN ( ROUND(ROUND( (ZEIOFF*ZEIRIT / 100.0000) + (0.99) * SIGN(ZEIOFF*ZEIRIT / 100.0000), 2),0,1))  ");
				objSQL.AppendLine(" WHEN " + Conversions.ToString((int)FKDef.gcstrNashiAri.Nashi) + " THEN ( ROUND( (ZEIOFF*ZEIRIT / 100.0000) , 0, 1) )  ");
				objSQL.AppendLine(" ELSE ( ROUND( (ZEIOFF*ZEIRIT / 100.0000) , 0) ) END) ");
				objSQL.AppendLine("WHERE ");
				objSQL.AppendLine(" DATA_FL = 2 AND ");
				objSQL.AppendLine(" TANID = '" + SqlEsc(FK01.gstrTanmatu) + "' AND ");
				objSQL.AppendLine(" KAISYA_CD = '" + SqlEsc(FK01.gstrKaiCd) + "' ");
				intRetCD = FK01.gcnnMain.RunSql(objSQL.ToString(), ref intRecCnt);

				if (intRetCD != Com01Def.Com01Err.Ok)
				{
					if (intRetCD == Com01Def.Com01Err.Inv)
					{
						// Continue：呼出元で終了とする
						functionReturnValue = 15;
						return functionReturnValue;
					}
					else
					{
						PO_ErrMsg = "一括消費税の更新に失敗しました";
						return functionReturnValue;
					}
				}

				m_frmSyori.CountUp(intProgress);
				System.Windows.Forms.Application.DoEvents();
				if (m_frmSyori.CancelClicked)
				{
					PO_ErrMsg = "処理を中止しました";
					return functionReturnValue;
				}

				// 端数税
				objSQL.Length = 0;
				objSQL.AppendLine("UPDATE WLU10_SEIQ_SIME_2 SET ");
				// HASU_ZEI is the gap between the recomputed lump-sum tax and the summed line tax.
				// For example, IKKATUZEI 124 against ZEI 122 gives 2, and the gap is negative when
				// the line taxes add up to more.
				objSQL.AppendLine(" HASU_ZEI = (IKKATUZEI-ZEI) ");
				objSQL.AppendLine("WHERE ");
				objSQL.AppendLine(" DATA_FL = 2 AND ");
				objSQL.AppendLine(" TANID = '" + SqlEsc(FK01.gstrTanmatu) + "' AND ");
				objSQL.AppendLine(" KAISYA_CD = '" + SqlEsc(FK01.gstrKaiCd) + "' ");
				intRetCD = FK01.gcnnMain.RunSql(objSQL.ToString(), ref intRecCnt);

				if (intRetCD != Com01Def.Com01Err.Ok)
				{
					if (intRetCD == Com01Def.Com01Err.Inv)
					{
						// Continue：呼出元で終了とする
						functionReturnValue = 15;
						return functionReturnValue;
					}
					else
					{
						PO_ErrMsg = "端数税の更新に失敗しました";
						return functionReturnValue;
					}
				}

				m_frmSyori.CountUp(intProgress);
				System.Windows.Forms.Application.DoEvents();
				if (m_frmSyori.CancelClicked)
				{
					PO_ErrMsg = "処理を中止しました";
					return functionReturnValue;
				}
				// Reached only when every step succeeded without a cancel.
				functionReturnValue = 0;
			}
			catch (Exception ex)
			{
				StackTrace st = new StackTrace();
				StackFrame sf = st.GetFrame(0);
				// Frame 0 of a trace built here names this method in the message.
				PO_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
			}
			return functionReturnValue;
		}

		// 一括消費税伝票更新
		// 一括消費税伝票を削除して新しく挿入する
		// ワークテーブルから読み出し
		private int UpdateIkkatuZeiDenpyo_Ikkatu(FKDef.genmGenKakeFl PI_GenkakeFl, string PI_MntYmd, ref string PO_SaiWrnMsg, ref string PO_ErrMsg)
		{
			// Stays -255 for every failure, including a nonzero result from GetDenpyoLst other
			// than 15, in which case the message it left in PO_ErrMsg is kept.
			int functionReturnValue = -255;
			
			int intRet;
			List<CLS_D11_Uri.gtypUriHd> objUriHd = new List<CLS_D11_Uri.gtypUriHd>();
			CLS_D11_Uri.gtypUriHd objDelUriHd = new CLS_D11_Uri.gtypUriHd();
			
			try
			{
				PO_SaiWrnMsg = "";
				PO_ErrMsg = "";

				int intProgress;
				// Step 1 is used for credit sales and step 2 for advance sales, matching the order
				// of labels given to the progress form. The bar's total is the number of selected
				// customers.
				if (PI_GenkakeFl == FKDef.genmGenKakeFl.Kake)
				{
					intProgress = 1;
				}
				else
				{
					intProgress = 2;
				}
				m_frmSyori.ShowProgress(intProgress, 0, this.m_SelLst.Count);  // プログレスバーを表示

				// 一括消費税データを削除
				System.Text.StringBuilder objSQL;
				DataSet ds;
				// A ref local, so Initialize and the assignments below write straight into
				// m_clsUri.m_Joken on the same object that GetDenpyoLst is called on.
				ref CLS_D11_Uri.gtypSearch objJoken = ref this.m_clsUri.m_Joken;
				objJoken.Initialize();
				objJoken.DenNo_Fr = Conversions.ToString(999999999);
				objJoken.DenNo_To = objJoken.DenNo_Fr;
				objJoken.GenkakeFl = PI_GenkakeFl;
				// A single customer code is set as it is. Several codes are each quoted and joined
				// with commas, so codes 001 and 002 give '001','002'.
				if (this.m_SelLst.Count == 1)
				{
					objJoken.SeqskCd = this.m_SelLst[0].SEQSK_CD;
				}
				else
				{
					for (int i = 0; i <= this.m_SelLst.Count - 1; i++)
					{
						if (i != 0)
						{
							objJoken.SeqskCd += ",";
						}
						objJoken.SeqskCd += "'" + this.m_SelLst[i].SEQSK_CD + "'";
					}
				}
				objJoken.SimeYmd_Fr = txtSimeYmd.Text;
				objJoken.SimeYmd_To = objJoken.SimeYmd_Fr;
				
				// Lists the existing lump-sum tax slips for these customers, this close date and
				// this GENKAKE_FL. A result of 15 means none exist, and deleting nothing is then
				// correct.
				intRet = this.m_clsUri.GetDenpyoLst(ref objUriHd, ref PO_ErrMsg, true);
				switch (intRet)
				{
					case 0:
						foreach (CLS_D11_Uri.gtypUriHd objRec in objUriHd)
						{
							// 削除
							objDelUriHd = objRec.Clone();
							objDelUriHd.KousinSiji = CLS_D11_Uri.enmKouSiji.Del;
							intRet = this.m_clsUri.DeleteOneDenpyo_IkkatuZei(ref objDelUriHd, PI_MntYmd, false, ref PO_ErrMsg, false);
							if (intRet != 0)
							{
								return functionReturnValue;
							}
						}
						break;
					case 15:
						// データ無し
						break;
					default:
						return functionReturnValue;
				}

				// ワークテーブルから請求データを取出し、一括消費税＋端数は0は作成しない
				objSQL = new System.Text.StringBuilder();
				objSQL.Length = 0;
				// Sums the work rows for this GENKAKE_FL per customer, tax class and rate. Rows
				// whose lump-sum tax and fraction tax are both zero are dropped before summing, so
				// a customer with nothing to adjust gets no slip.
				objSQL.Append("SELECT ");
				objSQL.Append(" SEQSK_CD, ZEIRIT, KAZEI_CD, SUM(IKKATUZEI) AS IKKATUZEI, SUM(HASU_ZEI) AS HASU_ZEI ");
				objSQL.Append("FROM ");
				objSQL.Append(" WLU10_SEIQ_SIME_2 ");
				objSQL.Append("WHERE");
				objSQL.Append(" DATA_FL = 2 AND ");
				objSQL.Append(" NOT (IKKATUZEI = 0 AND HASU_ZEI = 0 ) AND ");
				objSQL.Append(" GENKAKE_FL = " + Conversions.ToString((int)PI_GenkakeFl) + " AND ");
				objSQL.Append(" TANID = '" + SqlEsc(FK01.gstrTanmatu) + "' AND KAISYA_CD = '" + SqlEsc(FK01.gstrKaiCd) + "'");
				objSQL.Append("GROUP BY SEQSK_CD, KAZEI_CD, ZEIRIT ");

				ds = new DataSet();
				if (FK01.gcnnMain.ExecuteAdapter(objSQL.ToString(), ref ds) < 0)
				{
					PO_ErrMsg = "ワークテーブルの読み込みに失敗しました";
					return functionReturnValue;
				}

				// When the query returns no rows, the customer loop and its cancel checks are
				// skipped. Otherwise customers without matching rows get no slip but still advance
				// the progress bar.
				if (ds.Tables[0].Rows.Count != 0)
				{
					for (int i = 0; i <= this.m_SelLst.Count - 1; i++)
					{
						DataRow[] objRows;
						objRows = ds.Tables[0].Select("SEQSK_CD = '" + SqlEsc(this.m_SelLst[i].SEQSK_CD) + "'");

						if (objRows.Length > 0)
						{
							// データ作成 
							intRet = MakeUriStruct(this.m_SelLst[i], PI_GenkakeFl, objRows, ref objDelUriHd, ref PO_ErrMsg);
							if (intRet != 0)
							{
								return functionReturnValue;
							}
							// 挿入
							intRet = this.m_clsUri.InsertOneDenpyo_IkkatuZei(ref objDelUriHd, PI_MntYmd, false, 
							                                                 ref PO_ErrMsg, ref PO_SaiWrnMsg, false);
							if (intRet != 0)
							{
								return functionReturnValue;
							}
						}

						// プログレスバー
						m_frmSyori.CountUp(intProgress);
						System.Windows.Forms.Application.DoEvents();
						if (m_frmSyori.CancelClicked)
						{
							PO_ErrMsg = "処理を中止しました";
							return functionReturnValue;
						}	
					}
				}
				functionReturnValue = 0;
			}
			catch (Exception ex)
			{
				StackTrace st = new StackTrace();
				StackFrame sf = st.GetFrame(0);
				// Exception text plus the class and method name taken from frame 0.
				PO_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
			}
			return functionReturnValue;
		}

		// SQL文字列リテラル用に単一引用符をエスケープする
		private static string SqlEsc(string PI_Value)
		{
			// A null value passes through unchanged.
			if (PI_Value == null)
			{
				return PI_Value;
			}
			// Each single quote is doubled so the value stays inside one SQL string literal; for
			// example, A'B becomes A''B.
			return PI_Value.Replace("'", "''");
		}

#endregion
	}
}
