/*
 * Moves the slip screen between its key-entry and detail stages and checks the key input for a new
 * slip. SubModeQuickEdit_2 clears the working state with HensuuClear_On_DataInput and switches to
 * the key stage. Once ErrCheck_Edit_1 succeeds, it copies m_SirNew, m_Sirsk and m_HaifusakiNew
 * into the header controls and the grid, and only then switches to the requested mode. Any failure
 * leaves the screen in InitErr mode with the message shown. SubModeInit goes back from a detail
 * mode to its key mode, and ErrCheck_Add_1 checks the slip number and supplier before a new slip
 * is entered.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;

using FarPoint.Win.Spread;
using GrapeCity.Win.Editors;


namespace MiteRio
{
	public partial class FRM_D33_001
	{
		/// <summary>
		/// Edit_2 opens the slip for editing, and every other mode value is handled as delete.
		/// Errors are gathered in PO_ErrMsg and reported only in the finally block.
		/// </summary>
		private void SubModeQuickEdit_2(int PI_DataNo, FRM_D33_001.MyMode PI_Mode)
		{
			string PO_ErrMsg = "";
			Control PO_FocusCtl = null;
			bool FlgSet_Screen = false;
			try
			{
				// The form stays disabled while its controls are refilled, and both finally
				// branches enable it again.
				Enabled = false;

				HensuuClear_On_DataInput();
				m_SirOld.Initialize();
				m_HaifusakiOld.Initialize();

				// The key stage is set first, so ErrCheck_Edit_1 runs against the key-stage
				// screen. The requested mode is applied only at the end, after every field is
				// filled.
				switch (PI_Mode)
				{
					case FRM_D33_001.MyMode.Edit_2:
						{
							SubChangeMode(FRM_D33_001.MyMode.Edit_1);
							break;
						}

					default:
						{
							SubChangeMode(FRM_D33_001.MyMode.Delete_1);
							break;
						}

				}

				m_Target.DATA_NO = PI_DataNo;

				switch (PI_Mode)
				{
					case FRM_D33_001.MyMode.Edit_2:
						{
							// Edit mode keeps its permissions unless the user lacks the edit
							// right. Delete mode never allows changing values, and allows the
							// database update only when m_Kengen.Delete is set.
							if (m_Kengen.Edit == false)
							{
								m_GamenKyoka.EditValue = false;
								m_GamenKyoka.DbKousin = false;
							}

							break;
						}

					default:
						{
							m_GamenKyoka.EditValue = false;
							m_GamenKyoka.DbKousin = m_Kengen.Delete;
							break;
						}

				}

				if (Visible == false)
				{
					Show();
				}

				// A nonzero result returns with FlgSet_Screen still false, so the finally block
				// switches to InitErr.
				if (ErrCheck_Edit_1(ref PO_FocusCtl, ref PO_ErrMsg, true) != 0)
				{
					return;
				}

				SetHdDateDisplayFormat(m_Sirsk.SIME_TYPE);

				CLS_D31_Sir.gtypSirHd Sir = m_SirNew;
				chkKeijoFl.Checked = (int)Sir.KEIJO_FL != 0;
				txtDenYmd.Text = Sir.DEN_YMD;
				// Each control's Modified flag is cleared right after it is loaded, so loaded
				// values start out as unmodified.
				txtDenYmd.Modified = false;
				txtSimeYmd.Text = Com06.Com06_99toDD(Sir.SIME_YMD);
				txtSimeYmd.Modified = false;

				m_Tanto.TAN_CD = m_SirNew.TAN_CD;
				m_Tanto.TAN_RM = m_SirNew.TAN_RM;
				m_Tanto.BUKA_CD = m_SirNew.BUKA_CD;
				m_Tanto.JIGYOU_CD = m_SirNew.JIGYOU_CD;
				m_Tanto.JIGYOU_RM = m_SirNew.JIGYOU_RM;

				ref var withBlock = ref m_Tanto;
				txtTanCd.Text = withBlock.TAN_CD.Trim();
				txtTanCd.Modified = false;
				lblTanRm.Text = withBlock.TAN_RM.Trim();
				lblJigyouRm.Text = withBlock.JIGYOU_RM;

				// When the feature flag is off, the code and both name fields are blanked instead
				// of loaded.
				if (FK01.gkinoSIR_USE_TEKIYOU)
				{
					txtTekiCd.Text = Sir.TEKI_CD;
					txtTekiCd.Modified = false;
					txtTekiNm1.Text = Sir.TEKI_NM1;
					txtTekiNm2.Text = Sir.TEKI_NM2;
				}
				else
				{
					txtTekiCd.Text = "";
					txtTekiCd.Modified = false;
					txtTekiNm1.Text = "";
					txtTekiNm2.Text = "";
				}

				SetRadGenkakeFl(m_Target.GENKAKE_FL);

				if (FK01.gkinoSIR_USE_MEMO)
					m_Target.MEMO = Sir.MEMO;
				else
					m_Target.MEMO = "";

				// The memo button caption and colour depend on whether the trimmed memo is empty.
				// The label shows the memo on one line with each CR and LF replaced by a space, so
				// "a\r\nb" becomes "a  b".
				if (m_Target.MEMO.Trim() == "")
				{
					btnMemo.Text = "メモ 無";
					btnMemo.BackColor = CtlDef.btnColorMemoOff;
				}
				else
				{
					btnMemo.Text = "メモ 有";
					btnMemo.BackColor = CtlDef.btnColorMemoOn;
				}
				lblMemo.Text = m_Target.MEMO.Trim().Replace("\r", " ").Replace("\n", " ");

				txtSirDenNo.Text = Conversions.ToString(Sir.SIR_DEN_NO);
				txtSirDenNo.Modified = false;

				// Bd[0] feeds txtKanzei and Bd[1] feeds txtKeihi, and their sum is kept in
				// m_nKeihiGokei. For example, 1000 + 250 gives 1250.
				txtKanzei.Value  = Sir.Bd[0].KIN;
				txtKanzei.Modified = false;
				txtKeihi.Value  = Sir.Bd[1].KIN;
				txtKeihi.Modified = false;

				m_nKeihiGokei = (decimal)(txtKanzei.Value + txtKeihi.Value);
				SetNumericLabelText(lblKeihiGokei, m_nKeihiGokei);

				// Rows from Bd[2] onward fill up to three tax slots in order, and each unused slot
				// gets 0 with code "Q2". With Count 4, txtZei and txtZei2 come from Bd[2] and
				// Bd[3], while txtZei3 gets 0 and "Q2". A count outside 2 to 5 sets an error and
				// returns, so the screen ends in InitErr.
				switch (Sir.Bd.Count)
				{
					case 2:
						{
							txtZei.Value  = 0M;
							txtZei2.Value  = 0M;
							txtZei3.Value  = 0M;
							cboKazei.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
							cboKazei2.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
							cboKazei3.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
							break;
						}

					case 3:
						{
							txtZei.Value  = Sir.Bd[2].IKKATUZEI;
							txtZei2.Value  = 0M;
							txtZei3.Value  = 0M;
							cboKazei.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, Sir.Bd[2].KAZEI_CD);
							cboKazei2.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
							cboKazei3.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
							break;
						}

					case 4:
						{
							txtZei.Value  = Sir.Bd[2].IKKATUZEI;
							txtZei2.Value  = Sir.Bd[3].IKKATUZEI;
							txtZei3.Value  = 0M;
							cboKazei.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, Sir.Bd[2].KAZEI_CD);
							cboKazei2.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, Sir.Bd[3].KAZEI_CD);
							cboKazei3.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
							break;
						}

					case 5:
						{
							txtZei.Value  = Sir.Bd[2].IKKATUZEI;
							txtZei2.Value  = Sir.Bd[3].IKKATUZEI;
							txtZei3.Value  = Sir.Bd[4].IKKATUZEI;
							cboKazei.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, Sir.Bd[2].KAZEI_CD);
							cboKazei2.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, Sir.Bd[3].KAZEI_CD);
							cboKazei3.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, Sir.Bd[4].KAZEI_CD);
							break;
						}

					default:
						PO_ErrMsg = "消費税の値に予期せぬエラーが発生しました。";
						return;
				}

				txtZei.Modified = false;
				txtZei2.Modified = false;
				txtZei3.Modified = false;
				cboKazei.Modified = false;
				cboKazei2.Modified = false;
				cboKazei3.Modified = false;

				// The allocation amounts are worked out before the grid is filled from
				// m_HaifusakiNew.Bd. A nonzero return from SetSpdFromList stops here with its
				// message.
				GetMeisaiHaifuKin();

				if (SetSpdFromList(m_HaifusakiNew.Bd, ref PO_ErrMsg) != 0)
				{
					return;
				}

				RefreshTotal();

				// FlgSet_Screen turns true only after the final mode switch, so a failure anywhere
				// earlier takes the InitErr branch.
				SubChangeMode(PI_Mode);
				FlgSet_Screen = true;
			}
			catch (Exception ex)
			{
				// The exception message, followed by the reflected type and method name of the
				// current frame, becomes the message shown in the finally block.
				ProjectData.SetProjectError(ex);
				Exception exToLog = ex;
				StackFrame stkFrame = new StackTrace().GetFrame(0);
				PO_ErrMsg = (exToLog.Message + ("\r\n\r\n" + (stkFrame.GetMethod().ReflectedType.ToString() + ("\r\n" + stkFrame.GetMethod().Name))));
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (FlgSet_Screen == true)
				{
					Enabled = true;
					Show();
					try
					{
						// Focus goes to the control named by the check if it is enabled, otherwise
						// to the next control in pnlHd. Any focus exception is swallowed.
						if (!(PO_FocusCtl == null) && PO_FocusCtl.Enabled == true)
						{
							PO_FocusCtl.Focus();
						}
						else
						{
							Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
						}
						PO_FocusCtl = null;
					}
					catch (Exception ex)
					{
						ProjectData.SetProjectError(ex);
						Exception exToLog = ex;
						ProjectData.ClearProjectError();
					}
				}
				else
				{
					// This is the failure path: the form is enabled in InitErr mode with focus on
					// btnF12, and a message box appears only if PO_ErrMsg is non-empty.
					SubChangeMode(FRM_D33_001.MyMode.InitErr);
					Enabled = true;
					Show();
					try
					{
						btnF12.Focus();
					}
					catch (Exception ex)
					{
						ProjectData.SetProjectError(ex);
						Exception exToLog = ex;
						ProjectData.ClearProjectError();
					}
					if (!Visible)
					{
						Show();
					}
					if (Operators.CompareString(PO_ErrMsg, "", false) != 0)
					{
						MessageBox.Show(PO_ErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
				}
			}
		}

		/// <summary>
		/// Steps back from the current detail mode to its key mode. Add_2 and Edit_2 ask for
		/// confirmation only while btnF5 is enabled, and any answer other than Yes returns without
		/// changing mode. The finally block still moves focus, to the next control in pnlHd because
		/// FocusCtl is null. Delete_2 goes back without asking, and any other mode only gets the
		/// focus move.
		/// </summary>
		private void SubModeInit()
		{
			string ErrMsg = "";
			Control FocusCtl = null;
			try
			{
				switch (m_Mode)
				{
					case FRM_D33_001.MyMode.Add_2:
						{
							if (btnF5.Enabled && MessageBox.Show("入力内容を破棄し、仕入先指定へ戻ります。よろしいですか？", C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
							{
								return;
							}
							SubChangeMode(FRM_D33_001.MyMode.Add_1);
							// When the number is entered by hand (Nyuryoku), focus goes to the
							// slip number, and otherwise to the supplier code.
							if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku)
							{
								FocusCtl = txtDenNo;
							}
							else
							{
								FocusCtl = txtSirskCd;
							}
							break;
						}

					case FRM_D33_001.MyMode.Edit_2:
						{
							if (btnF5.Enabled && MessageBox.Show("入力内容を破棄し、伝票指定へ戻ります。よろしいですか？", C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
							{
								return;
							}
							SubChangeMode(FRM_D33_001.MyMode.Edit_1);
							FocusCtl = txtDenNo;
							break;
						}

					case FRM_D33_001.MyMode.Delete_2:
						{
							SubChangeMode(FRM_D33_001.MyMode.Delete_1);
							FocusCtl = txtDenNo;
							break;
						}

				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exToLog = ex;
				StackFrame stkFrame = new StackTrace().GetFrame(0);
				ErrMsg = (exToLog.Message + ("\r\n\r\n" + (stkFrame.GetMethod().ReflectedType.ToString() + ("\r\n" + stkFrame.GetMethod().Name))));
				ProjectData.ClearProjectError();
			}
			finally
			{
				try
				{
					if (!(FocusCtl == null) && FocusCtl.Enabled == true)
					{
						FocusCtl.Focus();
					}
					else
					{
						Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
					}
					FocusCtl = null;
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception exToLog = ex;
					ProjectData.ClearProjectError();
				}
				if (Operators.CompareString(ErrMsg, "", false) != 0)
				{
					MessageBox.Show(ErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Resets the screen before a slip is loaded. It re-enables the header and pnlGenkakeFl,
		/// clears the Modified flags in three panels, and closes any open grid editor. It also
		/// empties the grid, reinitialises the permission and new-data structures, and zeroes every
		/// running total.
		/// </summary>
		private void HensuuClear_On_DataInput()
		{
			var ErrMsg = "";
			try
			{
				Control ctControl = pnlHd;
				SetChildCtrlEnabled(ref ctControl, true);
				// The panel goes through a local passed by ref and is assigned back, so any
				// control that ChangeEnabled_Panel hands back is kept.
				var ctControl1 = pnlGenkakeFl;
				ChangeEnabled_Panel(ref ctControl1, true);
				pnlGenkakeFl = ctControl1;

				InitChildCtrlModified(new Control[]{pnlKey, pnlHd, pnlBd_Total});

				// A value of -1 means no grid cell is current.
				m_curRow = -1;
				m_curCol = -1;
				if (!(m_curEditor == null))
				{
					m_curEditor.Hide();
					m_curEditor = null;
				}
				spd1_Main.RowCount = 0;

				m_GamenKyoka.Initialize();
				m_SirNew.Initialize();
				m_HaifusakiNew.Initialize();

				m_nKeihiGokei = 0M;
				m_nJurTotal = 0M;
				m_nKinTotal = 0M;
				m_nHaifuTotal_Kanzei = 0M;
				m_nHaifuTotal_Keihi = 0M;
				m_nHaifuGap_Kanzei = 0M;
				m_nHaifuGap_Keihi = 0M;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				var exToLog = ex;
				var stkFrame = new StackTrace().GetFrame(0);
				ErrMsg = exToLog.Message + "\r\n\r\n" + stkFrame.GetMethod().ReflectedType.ToString() + "\r\n" + stkFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (Operators.CompareString(ErrMsg, "", false) != 0)
				{
					MessageBox.Show(ErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Both date fields are cleared first so the formats do not pile up. The Syu close type
		/// adds the weekday to the display, and every other type shows the plain date.
		/// </summary>
		private void SetHdDateDisplayFormat(FKDef.genmSimeType PI_SimeType)
		{
			txtDenYmd.DisplayFields.Clear();
			txtSimeYmd.DisplayFields.Clear();
			if (PI_SimeType == FKDef.genmSimeType.Syu)
			{
				txtDenYmd.DisplayFields.AddRange("yyyy/MM/dd(ddd)");
				txtSimeYmd.DisplayFields.AddRange("yyyy/MM/dd(ddd)");
			}
			else
			{
				txtDenYmd.DisplayFields.AddRange("yyyy/MM/dd");
				txtSimeYmd.DisplayFields.AddRange("yyyy/MM/dd");
			}
		}

		/// <summary>
		/// Returns 0 on success and -255 otherwise, with PO_FocusCtl and, when known, PO_ErrMsg
		/// set. Text that is not numeric makes Conversions.ToInteger throw, and the catch turns
		/// that into -255 with the exception message.
		/// </summary>
		private int ErrCheck_Add_1(ref Control PO_FocusCtl, ref string PO_ErrMsg)
		{
			int functionReturnValue = -255;
			try
			{
				PO_FocusCtl = null;
				PO_ErrMsg = "";

				FK01.FK01_GetUnyoInfoComm(ref PO_ErrMsg);

				int intR;
				List<CLS_D31_Sir.gtypSirHd> Sir = new List<CLS_D31_Sir.gtypSirHd>();

				// The slip number is checked only when numbers are entered by hand. Under other
				// numbering methods, the code goes straight to the supplier check.
				if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku)
				{
					if (Operators.CompareString(txtDenNo.Text, "", false) == 0)
					{
						PO_FocusCtl = txtDenNo;
						PO_ErrMsg = "伝票Noを入力して下さい。";
						return functionReturnValue;
					}

					// The message states that 999999999 is used by the system for the tax slip, so
					// that number is refused.
					if (Conversions.ToInteger(txtDenNo.Text) == 999999999)
					{
						PO_FocusCtl = txtDenNo;
						PO_ErrMsg = "入力された伝票Noは、消費税伝票の伝票Noとしてシステムで使用されています。\r\n" + "他の番号を入力して下さい。";
						return functionReturnValue;
					}

					m_clsSir.m_Joken.Initialize();
					m_clsSir.m_Joken.DenNo_Fr = txtDenNo.Text;
					m_clsSir.m_Joken.DenNo_To = txtDenNo.Text;
					// Setting both range ends to the entered number looks up that single slip. A
					// result of 0 means it exists, and the user must confirm, with No as the
					// default button. A result of 15 means it is free, and any other result fails
					// with the lookup's own message.
					intR = m_clsSir.GetDenpyoLst(ref Sir, ref PO_ErrMsg, true);

					if (intR == 0)
					{
						if (MessageBox.Show("入力された伝票Noは既に存在していますが、\r\n" + "この伝票Noで新規伝票の作成を続行しますか？", C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
						{
							PO_FocusCtl = txtDenNo;
							return functionReturnValue;
						}
					}
					else if (intR != 15)
					{
						return functionReturnValue;
					}
				}

				if (Operators.CompareString(txtSirskCd.Text, "", false) == 0)
				{
					PO_FocusCtl = txtSirskCd;
					PO_ErrMsg = "仕入先コードを入力して下さい。";
					return functionReturnValue;
				}

				// Only suppliers marked in use are looked up. A result of 15 gives the not-found
				// message, and any other nonzero result keeps focus on the code with whatever
				// message is already set.
				intR = GetSirskStruct(txtSirskCd.Text, "", MstDef.defFindSiyoKbn.SiyoOn);
				if (intR != 0)
				{
					PO_FocusCtl = txtSirskCd;
					if (intR == 15)
					{
						PO_ErrMsg = "入力された仕入先コードは存在しません。";
					}
					return functionReturnValue;
				}

				// On success, the trimmed supplier code is written back and marked unmodified, and
				// m_Target.GENKAKE_FL takes the supplier's flag.
				ref var withBlock = ref m_Sirsk;
				txtSirskCd.Text = Strings.Trim(withBlock.CD);
				txtSirskCd.Modified = false;
				m_Target.GENKAKE_FL = m_Sirsk.GENKAKE_FL;

				functionReturnValue = 0;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exToLog = ex;
				StackFrame stkFrame = new StackTrace().GetFrame(0);
				PO_ErrMsg = (exToLog.Message + ("\r\n\r\n" + (stkFrame.GetMethod().ReflectedType.ToString() + ("\r\n" + stkFrame.GetMethod().Name))));
				ProjectData.ClearProjectError();
			}
			return functionReturnValue;
		}
	}
}
