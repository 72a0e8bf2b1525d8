/*
 * Declares the fields of one part of a Windows Forms screen built on FRM_COM01_001: its labels,
 * combos, date boxes, buttons, a FarPoint spread with extra sheets, and a VBReport cell report. It
 * also holds the constants, the screen-mode value and the per-instance state that the other
 * methods of the class share. Dispose releases the component container before handing off to the
 * base form.
 */
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using System.Data;
using System.Text;
using System.Windows.Forms;
using GrapeCity.Win.Editors;


using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;

using static MiteRio.MDL_LU02_001;
using FarPoint.Win;

namespace MiteRio
{
	[DesignerGenerated]
	public partial class FRM_LU02_001 : global::MiteRio.FRM_COM01_001
	{
		/// <summary>
		/// Starts as null, so Dispose must check for null before releasing it.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		private System.Windows.Forms.Panel _Panel1;

		private System.Windows.Forms.Label _Label2;

		private System.Windows.Forms.Label _Label1;

		private System.Windows.Forms.Label _Label4;

		private System.Windows.Forms.Label _Label3;

		private Ctl_GcColorDate _txtDenYmdFr;

		private Ctl_GcColorCombo _cboKey3;

		private Ctl_GcColorCombo _cboKey2;

		private Ctl_GcColorCombo _cboKey1;

		private FarPoint.Win.Spread.FpSpread _spdMain;

		private System.Windows.Forms.Button _btnSyosai;

		private System.Windows.Forms.Button _btnSearch;

		private Ctl_GcColorDate _txtDenYmdTo;

		private System.Windows.Forms.Label _Label6;

		private FarPoint.Win.Spread.SheetView _spdMain_Sheet2;

		private Ctl_ColorCheck _chkPreview;

		private FarPoint.Win.Spread.SheetView _spdMain_Sheet3;

		private AdvanceSoftware.VBReport8.CellReport _XlsxReport1;

		private GrapeCity.Win.Editors.GcShortcut _GcShortcut1;

		private System.Windows.Forms.Label _Label9;

		private Ctl_GcCdBox _txtSeqskCd;

		private System.Windows.Forms.Label _lblSeqskRm;

		private Ctl_GcColorCombo _cboJoken;

		#region 定数


		private const string C_STYLENAME_TEXT = "styText";
		private const string C_STYLENAME_TEXT_RIGHT = "styTextRight";
		private const string C_STYLENAME_TEXT_CNTER = "styTextCnter";
		private const string C_STYLENAME_CURRENCY = "styCurrency";
		private const string C_STYLENAME_GAI_TANKA = "styGaiTanka";
		private const string C_NKNINP_PGID = "D71";
		private const string C_NKNINP_EXENAME = "FkHb_D71.exe";
		/// <summary>
		/// The two layouts share a start row of 8 but differ in rows per page: 60 here against 56
		/// below.
		/// </summary>
		private const int C_DSN_HYO_START_ROW = 8;
		private const int C_DSN_HYO_PAGEROW = 60;

		private const int C_DSN_GOU_START_ROW = 8;
		private const int C_DSN_GOU_PAGEROW = 56;

		//出力データからエクセル出力用のフォーマット情報を作成するに使用するテキストファイル
		private const string C_EXP_FMT_FILE_NM = @"\wk_入金明細表ExpFmt.txt";

		//出力データからエクセル出力用のフォーマット情報を作成するに使用するテキストファイル
		private const string C_EXP_DATA_FILE_NM = @"\wk_入金明細表ExpData.txt";
		//spdMain_Sheet1の列ヘッダーの高さ。
		private const int C_SPD_COLHD_HEIGHT = 21;
		#endregion

		/// <summary>画面のモード</summary>
		private enum MyMode
		{
			/// <summary>
			/// Only these three states exist, and m_mode holds which one the screen is in.
			/// </summary>
			InitErr,
			Joken,
			Kekka
		}

		private FRM_LU02_001.MyMode m_mode;               //モードを判別
		private int m_nKyokaKbn_NknInp;
		private string m_exePath_NknInp;

		/// <summary>
		/// Instance state like this persists across calls, so any method that reads it depends on
		/// earlier calls having filled it.
		/// </summary>
		private DataSet m_ds;
		private List<CellDef> m_cellList;

		private SheetView m_shtHyo;
		private SheetView m_shtSum;

		private KeiStruct[] m_grpKei;

		private StringBuilder m_prtJoken;

		//印刷行数
		private int m_xlsOutRowCount;

		private string m_JokenID;

		//Excelの定義ファイル名
		public string m_ExcelTemplateNm;

		#region 合計計算用変数

		//合計計算用
		private string[] m_preKey;      //前行のキー配列
		private string[] m_curKey;      //現在行のキー配列
		private string[] m_keyNm;       //キー名配列
		#endregion

		[System.Diagnostics.DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			// Managed components are released only when disposing is true, since on the finalizer
			// path they may already be gone; base.Dispose still runs in every case.
			if ((disposing && (components != null)))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
