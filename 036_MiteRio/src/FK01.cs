/*
 * Declares the record structs used by the FK01 partial class, builds and controls the
 * application's MenuStrip, and launches other programs by ID. FK01_SetTitleMenu fills three
 * top-level menus whose items carry a program ID in Tag and leaves out the current program
 * gstrPgID. FK01_SetMenuItemEnable switches one item on or off by its exact text. FK01_OpenPg
 * looks the ID up in m_dtC12 and runs the checks FK01_GetKengen, FK01_Kengen_CanUse,
 * FK01_FncCheckHyojiPG and FK01_FncEntry_PGID in that order before starting an exe. Each of these
 * methods gathers any error into a message string and shows it in a MessageBox from its finally
 * block.
 */
#pragma warning disable 0219, 0414, 1591, 0105, 0535, 1573

using GrapeCity.Win.Editors;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace MiteRio
{
	public sealed partial class FK01
	{
		/// <summary>
		/// As a struct, a default instance has null strings, so call Initialize before reading the
		/// fields as text.
		/// </summary>
		public struct gtypHanbInfo
		{
			public string SETL_YMD;

			public int KISU;

			public string FROM_YMD;

			public string TO_YMD;

			public string MON_SIMYMD_1;

			public string MON_SIMYMD_2;

			public string MON_SIMYMD_3;

			public string MON_SIMYMD_4;

			public string MON_SIMYMD_5;

			public string MON_SIMYMD_6;

			public string MON_SIMYMD_7;

			public string MON_SIMYMD_8;

			public string MON_SIMYMD_9;

			public string MON_SIMYMD_10;

			public string MON_SIMYMD_11;

			public string MON_SIMYMD_12;

			/// <summary>
			/// Sets every string field to an empty string and KISU to zero, so none of the sixteen
			/// fields is left null.
			/// </summary>
			public void Initialize()
			{
				SETL_YMD = "";
				KISU = 0;
				FROM_YMD = "";
				TO_YMD = "";
				MON_SIMYMD_1 = "";
				MON_SIMYMD_2 = "";
				MON_SIMYMD_3 = "";
				MON_SIMYMD_4 = "";
				MON_SIMYMD_5 = "";
				MON_SIMYMD_6 = "";
				MON_SIMYMD_7 = "";
				MON_SIMYMD_8 = "";
				MON_SIMYMD_9 = "";
				MON_SIMYMD_10 = "";
				MON_SIMYMD_11 = "";
				MON_SIMYMD_12 = "";
			}
		}


		public struct gtypUnyoInfo
		{
			public string PGID;

			public string TAN_CD;

			public string UNYO_KEY;

			public string KEY_NM;

			public string CAPTION;

			public string UNYO_VAL;

			public bool HENKO_OK;

			public bool HYOJI_OK;

			public string BIKOU_1;

			public string BIKOU_2;

			public string BIKOU_3;

			/// <summary>
			/// CAPTION is not assigned here and keeps whatever value it already had.
			/// </summary>
			public void SetItem(string PI_TanCd, string PI_PGID, string PI_Key, string PI_KeyNm, string PI_Val, int PI_HenkoOk, int PI_HyojiOk, string PI_Bikou1 = "", string PI_Bikou2 = "", string PI_Bikou3 = "")
			{
				TAN_CD = PI_TanCd;
				PGID = PI_PGID;
				KEY_NM = PI_KeyNm;
				UNYO_KEY = PI_Key;
				UNYO_VAL = PI_Val;
				// Only exactly 1 gives true, so any other value such as 0, 2 or -1 gives false;
				// HYOJI_OK below follows the same rule.
				if (PI_HenkoOk == 1)
				{
					HENKO_OK = true;
				}
				else
				{
					HENKO_OK = false;
				}
				if (PI_HyojiOk == 1)
				{
					HYOJI_OK = true;
				}
				else
				{
					HYOJI_OK = false;
				}
				BIKOU_1 = PI_Bikou1;
				BIKOU_2 = PI_Bikou2;
				BIKOU_3 = PI_Bikou3;
			}
		}


		public struct gtypCdTxtEditorCharSetting
		{
			public string Format;

			public ImeMode ImeMode;

			/// <summary>
			/// The four flag combinations give: both true "Aa9#K" with KatakanaHalf, symbols only
			/// "Aa9#" with Disable, kana only "Aa9K" with KatakanaHalf, neither "Aa9" with Disable.
			/// The IME is enabled exactly when the format ends in K, and # appears only when
			/// PI_PermitKigo is true.
			/// </summary>
			public gtypCdTxtEditorCharSetting(bool PI_PermitKanaHalf, bool PI_PermitKigo)
			{
				// A struct constructor must have every field assigned before it uses this, and
				// assigning default covers both fields.
				this = default(gtypCdTxtEditorCharSetting);
				if (PI_PermitKanaHalf && PI_PermitKigo)
				{
					this.Format = "Aa9#K";
					this.ImeMode = ImeMode.KatakanaHalf;
				}
				else
				{
					if (!PI_PermitKanaHalf && PI_PermitKigo)
					{
						this.Format = "Aa9#";
						this.ImeMode = ImeMode.Disable;
					}
					else
					{
						if (PI_PermitKanaHalf && !PI_PermitKigo)
						{
							this.Format = "Aa9K";
							this.ImeMode = ImeMode.KatakanaHalf;
						}
						else
						{
							this.Format = "Aa9";
							this.ImeMode = ImeMode.Disable;
						}
					}
				}
			}
        }


		public struct gtypSimeYmdChkArgs
		{
			public FKDef.genmSimeType SIME_TYPE;

			public string[] SIME_YMD;

			public string[] KAISYU_CD;

			public string[] KAISYU_NM;

			public string[] KET_MD;

			public string[] KET_KAISYU_CD;

			public string[] KET_KAISYU_NM;

			/// <summary>
			/// The arrays get four slots for the SIME_YMD and KAISYU lists and two for the KET
			/// lists; every element stays null until it is filled.
			/// </summary>
			public void Initialize()
			{
				SIME_TYPE = FKDef.genmSimeType.Tuki;
				SIME_YMD = new string[4];
				KAISYU_CD = new string[4];
				KAISYU_NM = new string[4];
				KET_MD = new string[2];
				KET_KAISYU_CD = new string[2];
				KET_KAISYU_NM = new string[2];
			}
		}

		public struct POINTAPI
		{
			public int x;

			public int y;
		}


		public struct RECT
		{
			public int Left;

			public int Top;

			public int Right;

			public int Bottom;
		}


		/// <summary>
		/// The field order follows the Win32 WINDOWPLACEMENT layout, with POINTAPI and RECT as its
		/// point and rectangle, so reordering the fields would break any marshalling of this
		/// struct.
		/// </summary>
		public struct WINDOWPLACEMENT
		{
			public int Length;

			public int flags;

			public int showCmd;

			public POINTAPI ptMinPosition;

			public POINTAPI ptMaxPosition;

			public RECT rcNormalPosition;
		}


		public struct gtypKazei
		{
			public string KAZEI;

			public int ZEIBUN;

			public string ZEIMEI;

			public string ZEIRYK;

			public string ZEIKRYK;

			public int HUKBN;

			public int SIKBN;

			public string SEKOU;

			public decimal ZEIRIT;

			public decimal TIHOURT;
		}


		public struct gtypNumEditorFormatDigit
		{
			public string Tanka;

			public string IriSur;

			public string CaseSur;

			public string Sur;

			public string Jur;

			public string Nagasa;

			public string Kin;
		}

		/// <summary>
		/// Each loop runs over a fixed index range (0–8, 0–11, 0–2) that the switch maps to a
		/// caption and program ID. The default branches run only if a loop bound and its cases
		/// disagree. For example, when gstrPgID is "D11" the first menu gets eight entries instead
		/// of nine.
		/// </summary>
		public static void FK01_SetTitleMenu(ref MenuStrip PI_MenuStrip)
		{
			string str = "";
			try
			{
				// With a null strip the method returns before str is set, so the finally block
				// shows no message.
				if (PI_MenuStrip == null)
				{
					return;
				}
				// Clearing first means repeated calls rebuild the menus and do not append
				// duplicates.
				PI_MenuStrip.Items.Clear();
				ToolStripMenuItem toolStripMenuItem = new ToolStripMenuItem();
				toolStripMenuItem.Text = "処理画面(&N)";
				PI_MenuStrip.Items.Add(toolStripMenuItem);
				int num = 0;
				do
				{
					string str1 = "";
					string str2 = "";
					switch (num)
					{
						case 0:
							{
								str1 = "受注入力(&J)";
								str2 = "D06";
								break;
							}
						case 1:
							{
								str1 = "売上入力(&U)";
								str2 = "D11";
								break;
							}
						case 2:
							{
								str1 = "発注入力(&H)";
								str2 = "D21";
								break;
							}
						case 3:
							{
								str1 = "仕入入力(&S)";
								str2 = "D31";
								break;
							}
						case 4:
							{
								str1 = "輸入経費入力(&Y)";
								str2 = "D33";
								break;
							}
						case 5:
							{
								str1 = "入出庫入力(&K)";
								str2 = "D41";
								break;
							}
						case 6:
							{
								str1 = "商品振替入力(&F)";
								str2 = "D61";
								break;
							}
						case 7:
							{
								str1 = "請求締切処理(&M)";
								str2 = "LU10";
								break;
							}
						case 8:
							{
								str1 = "支払締切処理(&N)";
								str2 = "LS10";
								break;
							}
						default:
							{
								str = "システムエラーです。（メニューの項目不一致）";
								break;
							}
					}
					// The entry is skipped when it has no caption or when its ID equals the
					// running program's gstrPgID, so a screen never lists itself. The comparison
					// is binary and therefore case-sensitive.
					if (Operators.CompareString(str1, "", false) != 0 && Operators.CompareString(gstrPgID, str2, false) != 0)
					{
						ToolStripMenuItem toolStripMenuItem1 = new ToolStripMenuItem();
						toolStripMenuItem1.Text = str1;
						toolStripMenuItem1.Tag = str2;
						toolStripMenuItem.DropDownItems.Add(toolStripMenuItem1);
					}
					checked
					{
						num++;
					}
				}
				while (num <= 8);
				toolStripMenuItem = new ToolStripMenuItem();
				toolStripMenuItem.Text = "帳票類(&P)";
				PI_MenuStrip.Items.Add(toolStripMenuItem);
				int num1 = 0;
				do
				{
					string str3 = "";
					string str4 = "";
					switch (num1)
					{
						case 0:
							{
								str3 = "出荷指示書(&K)";
								str4 = "DL02";
								break;
							}
						case 1:
							{
								str3 = "注文書(&C)";
								str4 = "DL21";
								break;
							}
						case 2:
							{
								str3 = "納品書(&N)";
								str4 = "DL11";
								break;
							}
						case 3:
							{
								str3 = "請求書(&S)";
								str4 = "DL18";
								break;
							}
						case 4:
							{
								// This case adds a separator directly and leaves str3 empty, so
								// the check below adds no menu item for it.
								toolStripMenuItem.DropDownItems.Add(new ToolStripSeparator());
								break;
							}
						case 5:
							{
								str3 = "受注明細表";
								str4 = "LU06";
								break;
							}
						case 6:
							{
								str3 = "発注明細表";
								str4 = "LS01";
								break;
							}
						case 7:
							{
								str3 = "売上明細表";
								str4 = "LU01";
								break;
							}
						case 8:
							{
								str3 = "仕入明細表";
								str4 = "LS03";
								break;
							}
						case 9:
							{
								str3 = "輸入経費リスト";
								str4 = "LS02";
								break;
							}
						case 10:
							{
								str3 = "入出庫明細表";
								str4 = "LZ01";
								break;
							}
						case 11:
							{
								str3 = "商品振替明細表";
								str4 = "LZ62";
								break;
							}
						default:
							{
								str = "システムエラーです。（メニューの項目不一致）";
								break;
							}
					}
					if (Operators.CompareString(str3, "", false) != 0 && Operators.CompareString(gstrPgID, str4, false) != 0)
					{
						ToolStripMenuItem toolStripMenuItem2 = new ToolStripMenuItem();
						toolStripMenuItem2.Text = str3;
						toolStripMenuItem2.Tag = str4;
						toolStripMenuItem.DropDownItems.Add(toolStripMenuItem2);
					}
					checked
					{
						num1++;
					}
				}
				while (num1 <= 11);
				toolStripMenuItem = new ToolStripMenuItem();
				toolStripMenuItem.Text = "マスタ登録(&M)";
				PI_MenuStrip.Items.Add(toolStripMenuItem);
				int num2 = 0;
				do
				{
					string str5 = "";
					string str6 = "";
					switch (num2)
					{
						case 0:
							{
								str5 = "得意先登録(&T)";
								str6 = "M32";
								break;
							}
						case 1:
							{
								str5 = "仕入先登録(&S)";
								str6 = "M42";
								break;
							}
						case 2:
							{
								str5 = "商品登録(&H)";
								str6 = "M52";
								break;
							}
						default:
							{
								str = "システムエラーです。（メニューの項目不一致）";
								break;
							}
					}
					if (Operators.CompareString(str5, "", false) != 0 && Operators.CompareString(gstrPgID, str6, false) != 0)
					{
						ToolStripMenuItem toolStripMenuItem3 = new ToolStripMenuItem();
						toolStripMenuItem3.Text = str5;
						toolStripMenuItem3.Tag = str6;
						toolStripMenuItem.DropDownItems.Add(toolStripMenuItem3);
					}
					checked
					{
						num2++;
					}
				}
				while (num2 <= 2);
			}
			catch (Exception exception1)
			{
				ProjectData.SetProjectError(exception1);
				Exception exception = exception1;
				// Frame 0 of a fresh StackTrace is this method, so the message names this class
				// and method after the exception text.
				StackFrame frame = new StackTrace().GetFrame(0);
				str = string.Concat(new string[]
				{
					exception.Message,
					"\r\n\r\n",
					frame.GetMethod().ReflectedType.ToString(),
					"\r\n",
					frame.GetMethod().Name
				});
				ProjectData.ClearProjectError();
			}
			finally
			{
				// This message comes either from the catch block or from a switch default branch;
				// when str is empty nothing is shown.
				if (Operators.CompareString(str, "", false) != 0)
				{
					MessageBox.Show(str, "概況書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Checks the top-level items in order, and for each menu item compares first its own text
		/// and then its direct drop-down children, one level deep. Only the first match is changed,
		/// and no match changes nothing. The text must match exactly, including any mnemonic
		/// suffix, for example "受注入力(&amp;J)". A null strip throws inside the try, and the error is
		/// shown as a message.
		/// </summary>
		public static void FK01_SetMenuItemEnable(ref MenuStrip PI_MenuStrip, string PI_ItemText, bool PI_Enable)
		{
			string str = "";
			try
			{
				int count = checked(PI_MenuStrip.Items.Count - 1);
				for (int num = 0; num <= count; num = checked(num + 1))
				{
					if (Operators.CompareString(PI_MenuStrip.Items[num].Text, PI_ItemText, false) == 0)
					{
						PI_MenuStrip.Items[num].Enabled = PI_Enable;
						// Both this break and the return below end the search with str still
						// empty, so no message box appears.
						break;
					}
					if (PI_MenuStrip.Items[num] is ToolStripMenuItem)
					{
						ToolStripMenuItem item = (ToolStripMenuItem)PI_MenuStrip.Items[num];
						int num1 = checked(item.DropDownItems.Count - 1);
						for (int i = 0; i <= num1; i = checked(i + 1))
						{
							if (Operators.CompareString(item.DropDownItems[i].Text, PI_ItemText, false) == 0)
							{
								item.DropDownItems[i].Enabled = PI_Enable;
								return;
							}
						}
					}
				}
			}
			catch (Exception exception1)
			{
				ProjectData.SetProjectError(exception1);
				Exception exception = exception1;
				StackFrame frame = new StackTrace().GetFrame(0);
				str = string.Concat(new string[]
				{
					exception.Message,
					"\r\n\r\n",
					frame.GetMethod().ReflectedType.ToString(),
					"\r\n",
					frame.GetMethod().Name
				});
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (Operators.CompareString(str, "", false) != 0)
				{
					MessageBox.Show(str, "概況書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// An ID that is empty after trimming returns silently. Every other failure leaves text in
		/// str5, which the finally block shows. Checks that return nonzero may have already written
		/// their own message into str5 through ref.
		/// </summary>
		public static void FK01_OpenPg(string PI_PgId)
		{
			bool flag = false;
			System.Data.DataRow row;
			string str;
			string str1;
			string str2;
			string str3;
			string pgName;
			string exeName;
			int kengen = 0;
			IntPtr ptr = IntPtr.Zero;
			string str5 = "";
			try
			{
				str5 = "";
				str2 = "";
				str3 = "";
				PI_PgId = PI_PgId.Trim();
				bool flag1 = Operators.CompareString(PI_PgId, "", false) == 0;
                if (flag1)
                {
                    return;
                }
				// DataTable.Rows.Find needs a primary key on m_dtC12; without one it throws, and
				// the catch block turns that into a message.
				row = FK01.m_dtC12.Rows.Find(PI_PgId);
				if (row == null)
				{
					str5 = "指定されたプログラム（ID：" + PI_PgId + "）のプログラム情報が見つかりません";
					return;
				}
				pgName = Strings.Trim(Conversions.ToString(row["PG_NM"]));
				// The executable name is built from the row's PG_ID, so "D06" gives "FkHb_D06.exe"
				// under gstrExeDirNm.
				exeName = "FkHb_" + Conversions.ToString(row["PG_ID"]) + ".exe";
				if (FK01.FK01_GetKengen(PI_PgId, FK01.gstrInpMan, ref kengen, ref str5) != 0)
				{
					return;
				}
				if (!FK01.FK01_Kengen_CanUse(kengen))
				{
					str5 = "指定された画面は権限により使用できません";
					return;
				}
				// When the check returns 15, the window handle returned in ptr is brought to the
				// front and no new process is started.
				if (FK01.FK01_FncCheckHyojiPG(PI_PgId, ref ptr, ref str5) == 15)
				{
					FK01.FK01_FncToTopGamen(ref ptr, ref str5);
					return;
				}
				str = "";
				Com05.Com05_PathBuild(FK01.gstrExeDirNm, exeName, ref str);
				// Passes company code, operator, terminal and terminal name to the new process as
				// space-separated arguments, in that order.
				str1 = FK01.gstrKaiCd + " " + FK01.gstrInpMan + " " + FK01.gstrTanmatu + " " + FK01.gstrTanmatuName;
				// flag and str3 are filled by this call. A positive result names the blocking
				// program str3, and flag chooses between the text for "shown here" and the text
				// for "started on another terminal". A negative result returns with whatever
				// message the call set.
				int num1 = FK01_FncEntry_PGID(PI_PgId, ref str2, ref str3, ref str5, ref flag);
				if (num1 != 0)
				{
					if (num1 > 0)
					{
						if (flag)
						{
							str5 = "『" + str3 + "』 が表示中のため、\r\n『" + pgName + "』 を起動することはできません。";
						}
						else
						{
							str5 = "他の端末で 『" + str3 + "』 が起動されているため、\r\nこの端末で 『" + pgName + "』 を起動することはできません。";
						}
					}
					return;
				}
				// A failed start puts its own text in front of any message already in str5.
				if (Process.Start(str, str1) == null)
				{
					str5 = "プログラムの起動に失敗しました。\r\n" + str5;
				}
			}
			catch (Exception exception1)
			{
				ProjectData.SetProjectError(exception1);
				Exception exception = exception1;
				StackFrame frame = new StackTrace().GetFrame(0);
				str5 = string.Concat(new string[]
				{
					exception.Message,
					"\r\n\r\n",
					frame.GetMethod().ReflectedType.ToString(),
					"\r\n",
					frame.GetMethod().Name
				});
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (Operators.CompareString(str5, "", false) != 0)
				{
					MessageBox.Show(str5, "概況書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}
	}
}
