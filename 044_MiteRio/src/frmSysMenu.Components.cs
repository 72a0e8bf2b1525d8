/*
 * Builds the main menu window in code. A menu bar sits on top and three left-docked panels sit
 * side by side: the main panel, the management-report panel and the notices panel, and the last
 * two start hidden. In the main panel, five switch buttons choose pages of a tab control whose
 * headers are shrunk away, and each page holds launch buttons and links. Every launch control,
 * report link and report menu item carries a program ID string in its Tag. The helper methods turn
 * a row or column index into pixel positions, so callers pass grid cells instead of coordinates.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    public partial class frmSysMenu : Form
    {
        // frmSysMenu.cs と frmSysMenu_Designer.cs のプロパティの実体
        private StatusStrip _stsBottom;
        private ToolStripStatusLabel _stlblTanmatu;
        private BackgroundWorker _bgWorker;
        private ContextMenuStrip _ContextMenuStrip1;
        private ToolStripMenuItem _デザインから削除ToolStripMenuItem, _前へ移動ToolStripMenuItem, _後ろへ移動ToolStripMenuItem;
        private ToolStripMenuItem _処理会社CToolStripMenuItem, _menuItemKaisya, _menuItemInsKaisya, _menuItemDelKaisya;
        private ToolStripMenuItem _その他SToolStripMenuItem, _menuItemAutoUpdate, _menuItemTanmatu, _ToolStripMenuItem1;
        private ToolStripMenuItem _帳票ToolStripMenuItem, _売上管理帳票ToolStripMenuItem;
        /// <summary>
        /// The sixteen report menu items are created by NewToolStripPg and added in this same order
        /// to the 売上管理帳票 submenu.
        /// </summary>
        private ToolStripMenuItem _ToolStrip_LU07, _ToolStrip_LU08, _ToolStrip_LU11, _ToolStrip_LU14, _ToolStrip_LU19, _ToolStrip_LU20,
            _ToolStrip_LU21, _ToolStrip_LU22, _ToolStrip_LU30, _ToolStrip_LU31, _ToolStrip_LU41, _ToolStrip_LU42, _ToolStrip_LU43,
            _ToolStrip_LU51, _ToolStrip_LU52, _ToolStrip_LU61;
        private MenuStrip _menuMain;
        private Panel _pnlInfo, _pnlDoc, _pnlInfoMain;
        private Label _Label2, _Label3;
        private TabControl _TabTyouhyou;
        private TabPage _TabPageTyohyoUri, _TabPageTyohyoSir, _TabPageTyohyoZai;
        private LinkLabel _lblUriDoc_2, _lblUriDoc_3, _lblUriDoc_4, _lblUriDoc_5, _lblUriDoc_6, _lblUriDoc_7, _lblUriDoc_8, _lblUriDoc_9,
            _lblUriDoc_10, _lblUriDoc_11, _lblUriDoc_12, _lblUriDoc_13, _lblUriDoc_14, _lblUriDoc_16, _lblUriDoc_17, _lblUriDoc_18,
            _lblUriDoc_19, _lblUriDoc_20, _lblUriDoc_21;
        private LinkLabel _lblSirDoc_1, _lblSirDoc_2, _lblSirDoc_3, _lblSirDoc_4, _lblSirDoc_5, _lblSirDoc_6, _lblSirDoc_7, _lblSirDoc_8;
        private LinkLabel _lblZaiDoc_5;

        // どのファイルにも宣言のないコントロール
        internal Panel Panel1;
        internal Label Label1;
        internal Label lblCloudMsg;
        internal TabControl tabMenu;
        internal TabPage TabPageUri, TabPageSir, TabPageZai, TabPageMst, TabPageKai;
        internal Button btnMenuUri, btnMenuSir, btnMenuZai, btnMenuMst, btnMenuKai;
        internal Button btnUriDoc, btnSirDoc, btnZaiDoc, btnEnd;
        internal ToolStripMenuItem マニュアルToolStripMenuItem;
        internal Ani_ProgressRev Ani_ProgressRev1;

        /// <summary>
        /// Shared background colour for the five switch buttons, applied in InitMenuBtn.
        /// </summary>
        private static readonly Color C_colorMenuBtn = Color.FromArgb(96, 128, 156);

        private void InitializeComponent()
        {
            this.menuMain = new MenuStrip();
            this.処理会社CToolStripMenuItem = new ToolStripMenuItem("処理会社(&C)");
            this.menuItemKaisya = new ToolStripMenuItem("処理会社の選択(&S)...");
            this.menuItemInsKaisya = new ToolStripMenuItem("会社の追加(&A)...");
            this.menuItemDelKaisya = new ToolStripMenuItem("会社の削除(&D)...");
            this.帳票ToolStripMenuItem = new ToolStripMenuItem("帳票(&P)");
            this.売上管理帳票ToolStripMenuItem = new ToolStripMenuItem("売上管理帳票");
            this.その他SToolStripMenuItem = new ToolStripMenuItem("その他(&S)");
            this.menuItemTanmatu = new ToolStripMenuItem("端末設定(&T)...");
            this.menuItemAutoUpdate = new ToolStripMenuItem("自動更新(&U)");
            this.ToolStripMenuItem1 = new ToolStripMenuItem("運用設定(&O)") { Tag = "C15" };
            this.ToolStripMenuItem_LornefenSupport = new ToolStripMenuItem("サポート(&P)");
            this.ToolStripMenuItem_FAQ = new ToolStripMenuItem("よくある質問(&F)");
            this.menuItemLicense = new ToolStripMenuItem("ライセンス情報(&L)");
            this.ToolStripSeparator4 = new ToolStripSeparator();
            this.ToolStripSeparator5 = new ToolStripSeparator();
            this.ToolStripSeparator6 = new ToolStripSeparator();
            this.ToolStripSeparator7 = new ToolStripSeparator();
            this.マニュアルToolStripMenuItem = new ToolStripMenuItem("マニュアル(&M)");
            this.ContextMenuStrip1 = new ContextMenuStrip();
            this.デザインから削除ToolStripMenuItem = new ToolStripMenuItem("デザインから削除");
            this.前へ移動ToolStripMenuItem = new ToolStripMenuItem("前へ移動");
            this.後ろへ移動ToolStripMenuItem = new ToolStripMenuItem("後ろへ移動");
            this.Panel1 = new Panel();
            this.Label1 = new Label();
            this.lblCloudMsg = new Label();
            this.lblSelfUserID = new Label();
            this.btnMenuUri = new Button();
            this.btnMenuSir = new Button();
            this.btnMenuZai = new Button();
            this.btnMenuMst = new Button();
            this.btnMenuKai = new Button();
            this.tabMenu = new TabControl();
            this.TabPageUri = new TabPage("販売");
            this.TabPageSir = new TabPage("仕入");
            this.TabPageZai = new TabPage("在庫");
            this.TabPageMst = new TabPage("マスタ");
            this.TabPageKai = new TabPage("会計");
            this.btnUriDoc = new Button();
            this.btnSirDoc = new Button();
            this.btnZaiDoc = new Button();
            this.Button16 = new Button();
            this.Button17 = new Button();
            this.Button20 = new Button();
            this.Button21 = new Button();
            this.Button23 = new Button();
            this.Button39 = new Button();
            this.Button42 = new Button();
            this.LinkLabel1 = new LinkLabel();
            this.LinkLabel2 = new LinkLabel();
            this.LinkLabel3 = new LinkLabel();
            this.LinkLabel4 = new LinkLabel();
            this.LinkLabel5 = new LinkLabel();
            this.btnEnd = new Button();
            this.Ani_ProgressRev1 = new Ani_ProgressRev();
            this.pnlDoc = new Panel();
            this.Label2 = new Label();
            this.TabTyouhyou = new TabControl();
            this.TabPageTyohyoUri = new TabPage("売上");
            this.TabPageTyohyoSir = new TabPage("仕入");
            this.TabPageTyohyoZai = new TabPage("在庫");
            this.pnlInfo = new Panel();
            this.Label3 = new Label();
            this.pnlInfoMain = new Panel();
            this.stsBottom = new StatusStrip();
            this.stlblTanmatu = new ToolStripStatusLabel();
            this.bgWorker = new BackgroundWorker();
            this.menuMain.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.tabMenu.SuspendLayout();
            this.pnlDoc.SuspendLayout();
            this.TabTyouhyou.SuspendLayout();
            this.pnlInfo.SuspendLayout();
            this.stsBottom.SuspendLayout();
            this.SuspendLayout();
            //
            // 売上管理帳票（Tag = PG_ID。名前はプログラムマスタから SetSyoriToolStrip が付ける）
            //
            this.ToolStrip_LU07 = NewToolStripPg("LU07");
            this.ToolStrip_LU08 = NewToolStripPg("LU08");
            this.ToolStrip_LU11 = NewToolStripPg("LU11");
            this.ToolStrip_LU14 = NewToolStripPg("LU14");
            this.ToolStrip_LU19 = NewToolStripPg("LU19");
            this.ToolStrip_LU20 = NewToolStripPg("LU20");
            this.ToolStrip_LU21 = NewToolStripPg("LU21");
            this.ToolStrip_LU22 = NewToolStripPg("LU22");
            this.ToolStrip_LU30 = NewToolStripPg("LU30");
            this.ToolStrip_LU31 = NewToolStripPg("LU31");
            this.ToolStrip_LU41 = NewToolStripPg("LU41");
            this.ToolStrip_LU42 = NewToolStripPg("LU42");
            this.ToolStrip_LU43 = NewToolStripPg("LU43");
            this.ToolStrip_LU51 = NewToolStripPg("LU51");
            this.ToolStrip_LU52 = NewToolStripPg("LU52");
            this.ToolStrip_LU61 = NewToolStripPg("LU61");
            this.売上管理帳票ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] {
                this.ToolStrip_LU07, this.ToolStrip_LU08, this.ToolStrip_LU11, this.ToolStrip_LU14, this.ToolStrip_LU19, this.ToolStrip_LU20,
                this.ToolStrip_LU21, this.ToolStrip_LU22, this.ToolStrip_LU30, this.ToolStrip_LU31, this.ToolStrip_LU41, this.ToolStrip_LU42,
                this.ToolStrip_LU43, this.ToolStrip_LU51, this.ToolStrip_LU52, this.ToolStrip_LU61 });
            this.帳票ToolStripMenuItem.DropDownItems.Add(this.売上管理帳票ToolStripMenuItem);
            //
            // 処理会社・その他・マニュアル
            //
            this.処理会社CToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.menuItemKaisya, this.menuItemInsKaisya, this.menuItemDelKaisya });
            this.その他SToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] {
                this.menuItemTanmatu, this.ToolStripSeparator4, this.menuItemAutoUpdate, this.ToolStripSeparator5, this.ToolStripMenuItem1,
                this.ToolStripSeparator6, this.ToolStripMenuItem_LornefenSupport, this.ToolStripMenuItem_FAQ, this.ToolStripSeparator7, this.menuItemLicense });
            // Tag = 実行フォルダからのマニュアルのファイル
            this.マニュアルToolStripMenuItem.DropDownItems.Add(new ToolStripMenuItem("操作マニュアル") { Tag = @"Manual\操作マニュアル.pdf" });
            this.menuMain.Items.AddRange(new ToolStripItem[] { this.処理会社CToolStripMenuItem, this.帳票ToolStripMenuItem, this.その他SToolStripMenuItem, this.マニュアルToolStripMenuItem });
            this.menuMain.Name = "menuMain";
            this.ContextMenuStrip1.Items.AddRange(new ToolStripItem[] { this.デザインから削除ToolStripMenuItem, this.前へ移動ToolStripMenuItem, this.後ろへ移動ToolStripMenuItem });
            //
            // Panel1：タイトル、業務の切替ボタン、業務ごとの起動ボタン（tabMenu）、終了
            //
            this.Panel1.Dock = DockStyle.Left;
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new Size(440, 520);
            this.Label1.BackColor = Color.FromArgb(40, 74, 102);
            this.Label1.ForeColor = Color.White;
            this.Label1.Font = new Font("ＭＳ ゴシック", 14.25F, FontStyle.Bold, GraphicsUnit.Point, 128);
            this.Label1.Location = new Point(0, 0);
            this.Label1.Name = "Label1";
            this.Label1.Size = new Size(440, 40);
            this.Label1.Text = "　販売・仕入・在庫管理";
            this.Label1.TextAlign = ContentAlignment.MiddleLeft;
            this.lblCloudMsg.ForeColor = Color.Red;
            this.lblCloudMsg.Location = new Point(8, 44);
            this.lblCloudMsg.Name = "lblCloudMsg";
            this.lblCloudMsg.Size = new Size(280, 16);
            this.lblCloudMsg.Text = "デモ用のデータベースに接続しています";
            this.lblCloudMsg.Visible = false;
            this.lblSelfUserID.Location = new Point(292, 44);
            this.lblSelfUserID.Name = "lblSelfUserID";
            this.lblSelfUserID.Size = new Size(140, 16);
            this.lblSelfUserID.TextAlign = ContentAlignment.TopRight;
            this.lblSelfUserID.Visible = false;
            InitMenuBtn(this.btnMenuUri, "btnMenuUri", "販売", this.TabPageUri, 0);
            InitMenuBtn(this.btnMenuSir, "btnMenuSir", "仕入", this.TabPageSir, 1);
            InitMenuBtn(this.btnMenuZai, "btnMenuZai", "在庫", this.TabPageZai, 2);
            InitMenuBtn(this.btnMenuMst, "btnMenuMst", "マスタ", this.TabPageMst, 3);
            InitMenuBtn(this.btnMenuKai, "btnMenuKai", "会計", this.TabPageKai, 4);
            // タブの見出しは出さず、左の切替ボタンでページを選ぶ
            this.tabMenu.Appearance = TabAppearance.FlatButtons;
            this.tabMenu.ItemSize = new Size(0, 1);
            this.tabMenu.SizeMode = TabSizeMode.Fixed;
            this.tabMenu.Location = new Point(104, 64);
            this.tabMenu.Name = "tabMenu";
            this.tabMenu.Size = new Size(330, 410);
            this.tabMenu.TabPages.AddRange(new TabPage[] { this.TabPageUri, this.TabPageSir, this.TabPageZai, this.TabPageMst, this.TabPageKai });
            this.TabPageUri.Name = "TabPageUri";
            this.TabPageSir.Name = "TabPageSir";
            this.TabPageZai.Name = "TabPageZai";
            this.TabPageMst.Name = "TabPageMst";
            this.TabPageKai.Name = "TabPageKai";
            // 販売
            NewSyoriBtn(this.TabPageUri, "D01", "見積入力", 0, 0);
            NewSyoriBtn(this.TabPageUri, "D06", "受注入力", 1, 0);
            NewSyoriBtn(this.TabPageUri, "D11", "売上入力", 0, 1);
            NewSyoriBtn(this.TabPageUri, "D71", "入金入力", 1, 1);
            NewSyoriBtn(this.TabPageUri, "DL02", "出荷指示書", 0, 2);
            NewSyoriBtn(this.TabPageUri, "DL11", "納品書", 1, 2);
            NewSyoriBtn(this.TabPageUri, "LU10", "請求締切処理", 0, 3);
            NewSyoriBtn(this.TabPageUri, "DL18", "請求書", 1, 3);
            NewSyoriBtn(this.TabPageUri, "LU06", "受注明細表", 0, 4);
            NewSyoriBtn(this.TabPageUri, "LU01", "売上明細表", 1, 4);
            NewSyoriBtn(this.TabPageUri, "LU02", "入金明細表", 0, 5);
            NewSyoriBtn(this.TabPageUri, "D14", "売上原価再計算", 1, 5);
            InitDocBtn(this.TabPageUri, this.btnUriDoc, "btnUriDoc");
            // 仕入
            NewSyoriBtn(this.TabPageSir, "D21", "発注入力", 0, 0);
            NewSyoriBtn(this.TabPageSir, "D31", "仕入入力", 1, 0);
            NewSyoriBtn(this.TabPageSir, "D33", "輸入経費入力", 0, 1);
            NewSyoriBtn(this.TabPageSir, "DL21", "注文書", 1, 1);
            NewSyoriBtn(this.TabPageSir, "LS10", "支払締切処理", 0, 2);
            NewSyoriBtn(this.TabPageSir, "LS01", "発注明細表", 1, 2);
            NewSyoriBtn(this.TabPageSir, "LS03", "仕入明細表", 0, 3);
            NewSyoriBtn(this.TabPageSir, "LS02", "輸入経費リスト", 1, 3);
            NewSyoriBtn(this.TabPageSir, "D36", "仕入相殺消込", 0, 4);
            InitDocBtn(this.TabPageSir, this.btnSirDoc, "btnSirDoc");
            // 在庫
            NewSyoriBtn(this.TabPageZai, "D41", "入出庫入力", 0, 0);
            NewSyoriBtn(this.TabPageZai, "D61", "商品振替入力", 1, 0);
            NewSyoriBtn(this.TabPageZai, "D51", "棚卸入力", 0, 1);
            NewSyoriBtn(this.TabPageZai, "LZ31", "棚卸リスト", 1, 1);
            NewSyoriBtn(this.TabPageZai, "LZ01", "入出庫明細表", 0, 2);
            NewSyoriBtn(this.TabPageZai, "LZ62", "商品振替明細表", 1, 2);
            NewSyoriBtn(this.TabPageZai, "LZ11", "商品在庫一覧表", 0, 3);
            NewSyoriBtn(this.TabPageZai, "LZ12", "商品台帳", 1, 3);
            NewSyoriBtn(this.TabPageZai, "LZ14", "商品ロット別台帳", 0, 4);
            InitDocBtn(this.TabPageZai, this.btnZaiDoc, "btnZaiDoc");
            // マスタ
            InitSyoriBtn(this.TabPageMst, this.Button16, "Button16", "M32", "得意先登録", 0, 0);
            InitSyoriBtn(this.TabPageMst, this.Button17, "Button17", "M42", "仕入先登録", 1, 0);
            InitSyoriBtn(this.TabPageMst, this.Button20, "Button20", "M52", "商品登録", 0, 1);
            InitSyoriBtn(this.TabPageMst, this.Button21, "Button21", "F01", "マスタインポート", 1, 1);
            InitSyoriBtn(this.TabPageMst, this.Button23, "Button23", "F70", "コード変更", 0, 2);
            InitSyoriBtn(this.TabPageMst, this.Button39, "Button39", "C15", "運用設定", 1, 2);
            InitSyoriBtn(this.TabPageMst, this.Button42, "Button42", "F15", "DBバックアップ", 0, 3);
            InitSyoriLink(this.TabPageMst, this.LinkLabel1, "LinkLabel1", "MR32", "得意先履歴照会", 184);
            InitSyoriLink(this.TabPageMst, this.LinkLabel2, "LinkLabel2", "MR42", "仕入先履歴照会", 210);
            InitSyoriLink(this.TabPageMst, this.LinkLabel3, "LinkLabel3", "MR52", "商品履歴照会", 236);
            // 会計（会計ソフトの PG_ID は SetSyoriBtn_Saiki が運用設定の会計ソフトに合わせる）
            InitSyoriLink(this.TabPageKai, this.LinkLabel4, "LinkLabel4", C_PGID_YAYOI_SETTEI, "会計連携設定", 8);
            InitSyoriLink(this.TabPageKai, this.LinkLabel5, "LinkLabel5", C_PGID_YAYOI_SAKUSEI, "会計データ作成", 34);
            this.btnEnd.Location = new Point(8, 432);
            this.btnEnd.Name = "btnEnd";
            this.btnEnd.Size = new Size(90, 42);
            this.btnEnd.Text = "終了";
            this.btnEnd.Click += btnEnd_Click;
            this.Ani_ProgressRev1.Location = new Point(8, 482);
            this.Ani_ProgressRev1.Name = "Ani_ProgressRev1";
            this.Ani_ProgressRev1.Size = new Size(120, 12);
            this.Ani_ProgressRev1.Visible = false;
            this.Panel1.Controls.AddRange(new Control[] { this.Label1, this.lblCloudMsg, this.lblSelfUserID, this.btnMenuUri, this.btnMenuSir,
                this.btnMenuZai, this.btnMenuMst, this.btnMenuKai, this.tabMenu, this.btnEnd, this.Ani_ProgressRev1 });
            //
            // pnlDoc：管理帳票（管理帳票《/》で開閉）
            //
            this.pnlDoc.Dock = DockStyle.Left;
            this.pnlDoc.Name = "pnlDoc";
            this.pnlDoc.Size = new Size(250, 520);
            this.pnlDoc.Visible = false;
            InitTitleLabel(this.Label2, "Label2", "管理帳票");
            this.TabTyouhyou.Location = new Point(0, 30);
            this.TabTyouhyou.Name = "TabTyouhyou";
            this.TabTyouhyou.Size = new Size(246, 460);
            this.TabTyouhyou.TabPages.AddRange(new TabPage[] { this.TabPageTyohyoUri, this.TabPageTyohyoSir, this.TabPageTyohyoZai });
            this.TabPageTyohyoUri.Name = "TabPageTyohyoUri";
            this.TabPageTyohyoSir.Name = "TabPageTyohyoSir";
            this.TabPageTyohyoZai.Name = "TabPageTyohyoZai";
            this.lblUriDoc_2 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_2", "LU41", "売上分析表", 0);
            this.lblUriDoc_3 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_3", "LU42", "合計集計表", 1);
            this.lblUriDoc_4 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_4", "LU51", "受注No別原価表", 2);
            this.lblUriDoc_5 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_5", "LU06", "受注明細表", 3);
            this.lblUriDoc_6 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_6", "LU01", "売上明細表", 4);
            this.lblUriDoc_7 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_7", "LU02", "入金明細表", 5);
            this.lblUriDoc_8 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_8", "LU07", "LU07", 6);
            this.lblUriDoc_9 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_9", "LU08", "LU08", 7);
            this.lblUriDoc_10 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_10", "LU11", "LU11", 8);
            this.lblUriDoc_11 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_11", "LU14", "LU14", 9);
            this.lblUriDoc_12 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_12", "LU19", "LU19", 10);
            this.lblUriDoc_13 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_13", "LU20", "LU20", 11);
            this.lblUriDoc_14 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_14", "LU21", "LU21", 12);
            this.lblUriDoc_16 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_16", "LU22", "LU22", 13);
            this.lblUriDoc_17 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_17", "LU30", "LU30", 14);
            this.lblUriDoc_18 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_18", "LU31", "LU31", 15);
            this.lblUriDoc_19 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_19", "LU43", "LU43", 16);
            this.lblUriDoc_20 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_20", "LU52", "LU52", 17);
            this.lblUriDoc_21 = NewDocLink(this.TabPageTyohyoUri, "lblUriDoc_21", "LU61", "LU61", 18);
            this.lblSirDoc_1 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_1", "LS41", "仕入分析表", 0);
            this.lblSirDoc_2 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_2", "LS01", "発注明細表", 1);
            this.lblSirDoc_3 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_3", "LS03", "仕入明細表", 2);
            this.lblSirDoc_4 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_4", "LS02", "輸入経費リスト", 3);
            this.lblSirDoc_5 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_5", "LS33", "LS33", 4);
            this.lblSirDoc_6 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_6", "LS34", "LS34", 5);
            this.lblSirDoc_7 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_7", "F51", "F51", 6);
            this.lblSirDoc_8 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_8", "D73", "D73", 7);
            this.lblSirDoc_9 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_9", "C21", "C21", 8);
            this.lblSirDoc_10 = NewDocLink(this.TabPageTyohyoSir, "lblSirDoc_10", "F52", "F52", 9);
            this.lblZaiDoc_5 = NewDocLink(this.TabPageTyohyoZai, "lblZaiDoc_5", "LZ21", "商品損益一覧表", 0);
            this.lblZaiDoc_6 = NewDocLink(this.TabPageTyohyoZai, "lblZaiDoc_6", "LZ11", "商品在庫一覧表", 1);
            this.pnlDoc.Controls.AddRange(new Control[] { this.TabTyouhyou, this.Label2 });
            //
            // pnlInfo：お知らせ（Info.txt から TsutiKousin が pnlInfoMain に並べる）
            //
            this.pnlInfo.Dock = DockStyle.Left;
            this.pnlInfo.Name = "pnlInfo";
            this.pnlInfo.Size = new Size(210, 520);
            this.pnlInfo.Visible = false;
            InitTitleLabel(this.Label3, "Label3", "お知らせ");
            this.pnlInfoMain.AutoScroll = true;
            this.pnlInfoMain.Font = new Font("ＭＳ ゴシック", 7.5F, FontStyle.Regular, GraphicsUnit.Point, 128);
            this.pnlInfoMain.Location = new Point(0, 30);
            this.pnlInfoMain.Name = "pnlInfoMain";
            this.pnlInfoMain.Size = new Size(210, 460);
            this.pnlInfo.Controls.AddRange(new Control[] { this.pnlInfoMain, this.Label3 });
            //
            // stsBottom
            //
            this.stsBottom.Items.Add(this.stlblTanmatu);
            this.stsBottom.Font = new Font("ＭＳ ゴシック", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 128);
            this.stsBottom.Name = "stsBottom";
            this.stlblTanmatu.Name = "stlblTanmatu";
            this.bgWorker.WorkerReportsProgress = true;
            //
            // frmSysMenu（後から加えたものほど外側に並ぶ：左から Panel1、pnlDoc、pnlInfo）
            //
            this.AutoScaleMode = AutoScaleMode.None;
            this.ClientSize = new Size(900, 566);
            this.Controls.Add(this.pnlInfo);
            this.Controls.Add(this.pnlDoc);
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.stsBottom);
            this.Controls.Add(this.menuMain);
            this.Font = new Font("ＭＳ ゴシック", 9.75F, FontStyle.Regular, GraphicsUnit.Point, 128);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.MainMenuStrip = this.menuMain;
            this.MaximizeBox = false;
            this.Name = "frmSysMenu";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "メインメニュー";
            this.menuMain.ResumeLayout(false);
            this.menuMain.PerformLayout();
            this.Panel1.ResumeLayout(false);
            this.tabMenu.ResumeLayout(false);
            this.pnlDoc.ResumeLayout(false);
            this.TabTyouhyou.ResumeLayout(false);
            this.pnlInfo.ResumeLayout(false);
            this.stsBottom.ResumeLayout(false);
            this.stsBottom.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>帳票メニューの項目（Click は btnSyori_Click：プロパティの setter が付ける）</summary>
        private static ToolStripMenuItem NewToolStripPg(string PI_PgId)
        {
            // The name joins the prefix to the ID, so "LU07" becomes "ToolStrip_LU07". The caption
            // stays equal to the ID until something else renames it.
            return new ToolStripMenuItem(PI_PgId) { Name = "ToolStrip_" + PI_PgId, Tag = PI_PgId };
        }

        /// <summary>業務の切替ボタン（Tag = 表示する tabMenu のページ）</summary>
        private void InitMenuBtn(Button PI_Btn, string PI_Name, string PI_Text, TabPage PI_Page, int PI_Row)
        {
            PI_Btn.BackColor = C_colorMenuBtn;
            PI_Btn.FlatStyle = FlatStyle.Flat;
            PI_Btn.ForeColor = Color.White;
            // Rows are 48 px apart starting at y=64, the same top as tabMenu, so row 4 (会計) lands
            // at y=256. The buttons are 42 px tall, which leaves a 6 px gap.
            PI_Btn.Location = new Point(8, 64 + PI_Row * 48);
            PI_Btn.Name = PI_Name;
            PI_Btn.Size = new Size(90, 42);
            // Tag holds the TabPage object itself rather than an ID, so the click handler can read
            // from Tag the page this button chooses.
            PI_Btn.Tag = PI_Page;
            PI_Btn.Text = PI_Text;
            PI_Btn.Click += btnMenu_Click;
        }

        /// <summary>起動ボタンの配置（2 列）</summary>
        private static void InitSyoriBtn(TabPage PI_Page, Button PI_Btn, string PI_Name, string PI_PgId, string PI_Text, int PI_Col, int PI_Row)
        {
            // Two columns 156 px apart and rows 42 px apart, inset 8 px. For example, column 1 row
            // 5 gives (164, 218), and a 150x36 button leaves a 6 px gap on each axis.
            PI_Btn.Location = new Point(8 + PI_Col * 156, 8 + PI_Row * 42);
            PI_Btn.Name = PI_Name;
            PI_Btn.Size = new Size(150, 36);
            PI_Btn.Tag = PI_PgId;
            PI_Btn.Text = PI_Text;
            PI_Page.Controls.Add(PI_Btn);
        }

        /// <summary>名前のない起動ボタン</summary>
        private void NewSyoriBtn(TabPage PI_Page, string PI_PgId, string PI_Text, int PI_Col, int PI_Row)
        {
            Button btn = new Button();
            // The button is named "btn" plus the ID, for example "btnD01". It is kept in no field,
            // so it can only be reached through the page's Controls.
            InitSyoriBtn(PI_Page, btn, "btn" + PI_PgId, PI_PgId, PI_Text, PI_Col, PI_Row);
            btn.Click += btnSyori_Click;
        }

        /// <summary>起動ボタンの下に並ぶ起動リンク</summary>
        private static void InitSyoriLink(TabPage PI_Page, LinkLabel PI_Lbl, string PI_Name, string PI_PgId, string PI_Text, int PI_Top)
        {
            PI_Lbl.LinkColor = Color.MidnightBlue;
            // PI_Top is an absolute y from the caller. The マスタ links start at 184, below row 3,
            // whose buttons end at 8+3*42+36=170.
            PI_Lbl.Location = new Point(14, PI_Top);
            PI_Lbl.Name = PI_Name;
            PI_Lbl.Size = new Size(290, 20);
            PI_Lbl.Tag = PI_PgId;
            PI_Lbl.Text = PI_Text;
            PI_Page.Controls.Add(PI_Lbl);
        }

        /// <summary>管理帳票《/》：管理帳票の欄を開閉する（Load の SetSyoriBtn_Saiki が表示に戻す）</summary>
        private void InitDocBtn(TabPage PI_Page, Button PI_Btn, string PI_Name)
        {
            // Every page puts this button at the same spot, the column-1 position, and all three
            // share btnUriDoc_Click.
            PI_Btn.Location = new Point(164, 344);
            PI_Btn.Name = PI_Name;
            PI_Btn.Size = new Size(150, 30);
            PI_Btn.Text = "管理帳票　》";
            PI_Btn.Click += btnUriDoc_Click;
            PI_Page.Controls.Add(PI_Btn);
        }

        /// <summary>管理帳票の欄のリンク（Click・マウスの色はプロパティの setter が付ける）</summary>
        private static LinkLabel NewDocLink(TabPage PI_Page, string PI_Name, string PI_PgId, string PI_Text, int PI_Row)
        {
            LinkLabel lbl = new LinkLabel();
            lbl.LinkColor = Color.MidnightBlue;
            // Rows are 22 px apart from y=8, so row 18 sits at y=404, inside the 460 px report tab
            // control.
            lbl.Location = new Point(10, 8 + PI_Row * 22);
            lbl.Name = PI_Name;
            lbl.Size = new Size(220, 18);
            lbl.Tag = PI_PgId;
            lbl.Text = PI_Text;
            PI_Page.Controls.Add(lbl);
            return lbl;
        }

        private static void InitTitleLabel(Label PI_Lbl, string PI_Name, string PI_Text)
        {
            PI_Lbl.BackColor = Color.FromArgb(40, 74, 102);
            // Docked to the top and 26 px tall, the title spans its panel's width, and content
            // placed at y=30 sits just below it.
            PI_Lbl.Dock = DockStyle.Top;
            PI_Lbl.ForeColor = Color.White;
            PI_Lbl.Name = PI_Name;
            PI_Lbl.Size = new Size(200, 26);
            PI_Lbl.Text = PI_Text;
            PI_Lbl.TextAlign = ContentAlignment.MiddleLeft;
        }
    }
}
