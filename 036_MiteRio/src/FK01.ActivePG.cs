using System;
using System.Data;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace MiteRio
{
	/// <summary>
	/// The running-program table C14_ACTIVE_PG: one row per company, terminal (TANID) and program
	/// with the window handle of its screen (HWND 0 while it is starting). Programs whose
	/// C12_PROGRAM.LOCK_KEY is the same non-blank key exclude each other on every terminal.
	/// </summary>
	public sealed partial class FK01
	{
		/// <summary>Registers the shown screen of a program on this terminal. Returns 0, or -255 with PO_ErrMsg.</summary>
		public static int FK01_UpdateActivePG(string PI_PgId, IntPtr PI_Hwnd, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			int cnt = 0;
			Com01Def.Com01Err ret = gcnnMain.RunSql("UPDATE C14_ACTIVE_PG SET HWND = @HWND WHERE PG_ID = @PG_ID AND TANID = @TANID AND KAISYA_CD = @KAISYA_CD", ref cnt,
				Prm("@HWND", PI_Hwnd.ToInt64()), Prm("@PG_ID", PI_PgId), Prm("@TANID", gstrTanmatu), Prm("@KAISYA_CD", gstrKaiCd));
			if (ret == Com01Def.Com01Err.Ok && cnt == 0)
			{
				ret = InsertActivePG(PI_PgId, PI_Hwnd.ToInt64());
			}
			if (ret != Com01Def.Com01Err.Ok)
			{
				PO_ErrMsg = "起動PGテーブルの更新に失敗しました。\r\n" + gcnnMain.ErrMsg;
				return -255;
			}
			return 0;
		}

		/// <summary>
		/// Registers a program as starting on this terminal unless a program with the same lock key
		/// runs already. Returns 0 when registered; 1 when locked, with that program's lock key and
		/// name and whether it runs on this terminal; -255 with PO_ErrMsg.
		/// </summary>
		public static int FK01_FncEntry_PGID(string PI_PgId, ref string PO_LockKey, ref string PO_LockPgNm, ref string PO_ErrMsg, ref bool PO_SameTanmatu)
		{
			PO_ErrMsg = "";
			DataSet ds = new DataSet();
			Com01Def.Com01Err ret = gcnnMain.ExecuteAdapter("SELECT A.TANID, P.PG_NM, P.LOCK_KEY FROM C14_ACTIVE_PG A INNER JOIN C12_PROGRAM P ON P.PG_ID = A.PG_ID " +
				"WHERE P.LOCK_KEY <> '' AND P.LOCK_KEY = (SELECT LOCK_KEY FROM C12_PROGRAM WHERE PG_ID = @PG_ID) AND A.KAISYA_CD = @KAISYA_CD " +
				"AND NOT (A.PG_ID = @PG_ID AND A.TANID = @TANID)", ref ds, "", Prm("@PG_ID", PI_PgId), Prm("@TANID", gstrTanmatu), Prm("@KAISYA_CD", gstrKaiCd));
			if (ret == Com01Def.Com01Err.Ok)
			{
				DataRow row = ds.Tables[0].Rows[0];
				PO_LockKey = Convert.ToString(row["LOCK_KEY"]).Trim();
				PO_LockPgNm = Convert.ToString(row["PG_NM"]).Trim();
				PO_SameTanmatu = Convert.ToString(row["TANID"]).Trim() == gstrTanmatu;
				return 1;
			}
			if (ret == Com01Def.Com01Err.Inv)
			{
				ds = new DataSet();
				ret = gcnnMain.ExecuteAdapter("SELECT HWND FROM C14_ACTIVE_PG WHERE PG_ID = @PG_ID AND TANID = @TANID AND KAISYA_CD = @KAISYA_CD", ref ds, "",
					Prm("@PG_ID", PI_PgId), Prm("@TANID", gstrTanmatu), Prm("@KAISYA_CD", gstrKaiCd));
				if (ret == Com01Def.Com01Err.Inv)
				{
					ret = InsertActivePG(PI_PgId, 0);
				}
			}
			if (ret != Com01Def.Com01Err.Ok)
			{
				PO_ErrMsg = "起動PGテーブルの登録に失敗しました。\r\n" + gcnnMain.ErrMsg;
				return -255;
			}
			return 0;
		}

		/// <summary>Takes a program of this terminal out of the table. Returns 0, or -255 with PO_ErrMsg.</summary>
		public static int FK01_FncClear_PGID(string PI_PgId, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			int cnt = 0;
			if (gcnnMain.RunSql("DELETE FROM C14_ACTIVE_PG WHERE PG_ID = @PG_ID AND TANID = @TANID AND KAISYA_CD = @KAISYA_CD", ref cnt,
				Prm("@PG_ID", PI_PgId), Prm("@TANID", gstrTanmatu), Prm("@KAISYA_CD", gstrKaiCd)) < 0)
			{
				PO_ErrMsg = "起動PGテーブルの削除に失敗しました。\r\n" + gcnnMain.ErrMsg;
				return -255;
			}
			return 0;
		}

		/// <summary>
		/// Looks for the shown screen of a program on this terminal, or of any program other than
		/// this one when PI_PgId is blank. Returns 15 with its window handle when one is shown, 0
		/// when none is, -255 with PO_ErrMsg. The row of a screen whose window is gone (its program
		/// ended without closing it) is taken out of the table.
		/// </summary>
		public static int FK01_FncCheckHyojiPG(string PI_PgId, ref IntPtr PO_Hwnd, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			DataSet ds = new DataSet();
			Com01Def.Com01Err ret = gcnnMain.ExecuteAdapter("SELECT PG_ID, HWND FROM C14_ACTIVE_PG WHERE HWND <> 0 AND " + (PI_PgId == "" ? "PG_ID <> @PG_ID" : "PG_ID = @PG_ID") +
				" AND TANID = @TANID AND KAISYA_CD = @KAISYA_CD", ref ds, "",
				Prm("@PG_ID", PI_PgId == "" ? gstrPgID : PI_PgId), Prm("@TANID", gstrTanmatu), Prm("@KAISYA_CD", gstrKaiCd));
			if (ret < 0)
			{
				PO_ErrMsg = "起動PGテーブルの読み込みに失敗しました。\r\n" + gcnnMain.ErrMsg;
				return -255;
			}
			if (ret == Com01Def.Com01Err.Inv)
			{
				return 0;
			}
			foreach (DataRow row in ds.Tables[0].Rows)
			{
				IntPtr hwnd = new IntPtr(Convert.ToInt64(row["HWND"]));
				if (WindowExists(hwnd))
				{
					PO_Hwnd = hwnd;
					return 15;
				}
				if (FK01_FncClear_PGID(Convert.ToString(row["PG_ID"]).Trim(), ref PO_ErrMsg) < 0)
				{
					return -255;
				}
			}
			return 0;
		}

		[DllImport("user32.dll")] private static extern bool IsWindow(IntPtr PI_Hwnd);

		/// <summary>Whether a window still exists (on X11, the X window of the handle); true when it can't be told.</summary>
		private static bool WindowExists(IntPtr PI_Hwnd)
		{
			if (Environment.OSVersion.Platform != PlatformID.Unix)
			{
				return IsWindow(PI_Hwnd);
			}
			return X11Call(dpy =>
			{
				IntPtr root, parent, children;
				int cnt;
				if (XQueryTree(dpy, PI_Hwnd, out root, out parent, out children, out cnt) == 0)
				{
					return false;
				}
				if (children != IntPtr.Zero)
				{
					XFree(children);
				}
				return true;
			}, true);
		}

		/// <summary>
		/// Brings a window to the front, restoring it when minimised. A window of another program
		/// is reached on X11 (its handle is the X window of the screen's client area). Returns 0.
		/// </summary>
		public static int FK01_FncToTopGamen(ref IntPtr PI_Hwnd, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			foreach (Form frm in Application.OpenForms)
			{
				if (frm.IsHandleCreated && frm.Handle == PI_Hwnd)
				{
					if (frm.WindowState == FormWindowState.Minimized)
					{
						frm.WindowState = FormWindowState.Normal;
					}
					frm.Activate();
					return 0;
				}
			}
			if (Environment.OSVersion.Platform == PlatformID.Unix && PI_Hwnd != IntPtr.Zero)
			{
				X11Raise(PI_Hwnd);
			}
			return 0;
		}

		[DllImport("libX11.so.6")] private static extern IntPtr XOpenDisplay(IntPtr PI_Name);
		[DllImport("libX11.so.6")] private static extern int XCloseDisplay(IntPtr PI_Dpy);
		[DllImport("libX11.so.6")] private static extern int XQueryTree(IntPtr PI_Dpy, IntPtr PI_Win, out IntPtr PO_Root, out IntPtr PO_Parent, out IntPtr PO_Children, out int PO_Cnt);
		[DllImport("libX11.so.6")] private static extern int XFree(IntPtr PI_Data);
		[DllImport("libX11.so.6")] private static extern int XMapRaised(IntPtr PI_Dpy, IntPtr PI_Win);
		[DllImport("libX11.so.6")] private static extern int XSync(IntPtr PI_Dpy, bool PI_Discard);
		[DllImport("libX11.so.6")] private static extern IntPtr XSetErrorHandler(XErrorHandler PI_Handler);
		[DllImport("libX11.so.6", EntryPoint = "XSetErrorHandler")] private static extern IntPtr XSetErrorHandlerPtr(IntPtr PI_Handler);
		private delegate int XErrorHandler(IntPtr PI_Dpy, IntPtr PI_Event);
		private static readonly XErrorHandler m_XIgnoreError = (d, e) => 0;

		/// <summary>Maps and raises the top-level window (the root's child) that holds PI_Win; a window that is gone is ignored.</summary>
		private static void X11Raise(IntPtr PI_Win)
		{
			X11Call(dpy =>
			{
				IntPtr win = PI_Win, root, parent, children;
				int cnt;
				while (XQueryTree(dpy, win, out root, out parent, out children, out cnt) != 0)
				{
					if (children != IntPtr.Zero)
					{
						XFree(children);
					}
					if (parent == root || parent == IntPtr.Zero)
					{
						XMapRaised(dpy, win);
						break;
					}
					win = parent;
				}
				XSync(dpy, false);
				return true;
			}, true);
		}

		/// <summary>
		/// Runs PI_Call on a connection of its own to the X display, X errors (a window that is gone)
		/// ignored meanwhile; PI_NoX when there is no display.
		/// </summary>
		private static T X11Call<T>(Func<IntPtr, T> PI_Call, T PI_NoX)
		{
			IntPtr dpy = IntPtr.Zero;
			IntPtr oldHandler = IntPtr.Zero;
			bool blnHandler = false;
			try
			{
				dpy = XOpenDisplay(IntPtr.Zero);
				if (dpy == IntPtr.Zero)
				{
					return PI_NoX;
				}
				oldHandler = XSetErrorHandler(m_XIgnoreError);
				blnHandler = true;
				return PI_Call(dpy);
			}
			catch (Exception)
			{
				// no X11 here
				return PI_NoX;
			}
			finally
			{
				if (blnHandler)
				{
					XSetErrorHandlerPtr(oldHandler);
				}
				if (dpy != IntPtr.Zero)
				{
					XCloseDisplay(dpy);
				}
			}
		}

		/// <summary>FK01_FncToTopGamen for a handle passed by value.</summary>
		public static int FK01_FncToTopGamenEx(IntPtr PI_Hwnd, ref string PO_ErrMsg)
		{
			return FK01_FncToTopGamen(ref PI_Hwnd, ref PO_ErrMsg);
		}

		private static Com01Def.Com01Err InsertActivePG(string PI_PgId, long PI_Hwnd)
		{
			int cnt = 0;
			return gcnnMain.RunSql("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, TANID, PG_ID, HWND) VALUES (@KAISYA_CD, @TANID, @PG_ID, @HWND)", ref cnt,
				Prm("@KAISYA_CD", gstrKaiCd), Prm("@TANID", gstrTanmatu), Prm("@PG_ID", PI_PgId), Prm("@HWND", PI_Hwnd));
		}
	}
}
