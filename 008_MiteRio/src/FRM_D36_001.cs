// NOTE: 自動產生された Visual Basic 程式碼是透過 Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated 屬性標記
using System;
using System.Windows.Forms;

namespace MiteRio
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class FRM_D36_001 : FRM_COM01_001
    {
        /// <summary>
        /// Setter swaps the button and moves the GotFocus subscription to NrmCtl_GotFocus from the
        /// old instance to the new one, so a replaced button stops raising focus events here.
        /// Removal works with a freshly built delegate because delegates compare equal by target
        /// and method. Synchronized makes the setter lock on this form instance while it runs.
        /// </summary>
        public override System.Windows.Forms.Button btnF7
        {
            get => base.btnF7;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler Value_GotFocus = new System.EventHandler(NrmCtl_GotFocus);
                if (base.btnF7 != null)
                {
                    base.btnF7.GotFocus -= Value_GotFocus;
                }

                // Assign between detach and attach; assigning null leaves the old button
                // unsubscribed and nothing attached.
                base.btnF7 = value;
                if (base.btnF7 != null)
                {
                    base.btnF7.GotFocus += Value_GotFocus;
                }
            }
        }

        /// <summary>
        /// Same detach, assign and reattach as btnF7, applied to btnF8.
        /// </summary>
        public override System.Windows.Forms.Button btnF8
        {
            get => base.btnF8;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler Value_GotFocus = new System.EventHandler(NrmCtl_GotFocus);
                if (base.btnF8 != null)
                {
                    base.btnF8.GotFocus -= Value_GotFocus;
                }

                base.btnF8 = value;
                if (base.btnF8 != null)
                {
                    base.btnF8.GotFocus += Value_GotFocus;
                }
            }
        }

        /// <summary>
        /// Same subscription swap for btnF9.
        /// </summary>
        public override System.Windows.Forms.Button btnF9
        {
            get => base.btnF9;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler Value_GotFocus = new System.EventHandler(NrmCtl_GotFocus);
                if (base.btnF9 != null)
                {
                    base.btnF9.GotFocus -= Value_GotFocus;
                }

                base.btnF9 = value;
                if (base.btnF9 != null)
                {
                    base.btnF9.GotFocus += Value_GotFocus;
                }
            }
        }

        /// <summary>
        /// Same subscription swap for btnF10.
        /// </summary>
        public override System.Windows.Forms.Button btnF10
        {
            get => base.btnF10;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler Value_GotFocus = new System.EventHandler(NrmCtl_GotFocus);
                if (base.btnF10 != null)
                {
                    base.btnF10.GotFocus -= Value_GotFocus;
                }

                base.btnF10 = value;
                if (base.btnF10 != null)
                {
                    base.btnF10.GotFocus += Value_GotFocus;
                }
            }
        }

        /// <summary>
        /// Same subscription swap for btnF11.
        /// </summary>
        public override System.Windows.Forms.Button btnF11
        {
            get => base.btnF11;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler Value_GotFocus = new System.EventHandler(NrmCtl_GotFocus);
                if (base.btnF11 != null)
                {
                    base.btnF11.GotFocus -= Value_GotFocus;
                }

                base.btnF11 = value;
                if (base.btnF11 != null)
                {
                    base.btnF11.GotFocus += Value_GotFocus;
                }
            }
        }

        /// <summary>
        /// Same subscription swap for btnF12, the last of the six overridden function buttons.
        /// </summary>
        public override System.Windows.Forms.Button btnF12
        {
            get => base.btnF12;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler Value_GotFocus = new System.EventHandler(NrmCtl_GotFocus);
                if (base.btnF12 != null)
                {
                    base.btnF12.GotFocus -= Value_GotFocus;
                }

                base.btnF12 = value;
                if (base.btnF12 != null)
                {
                    base.btnF12.GotFocus += Value_GotFocus;
                }
            }
        }

        /// <summary>
        ///     列ID in Spread
        /// </summary>
        private enum fldId
        {
            /// <summary>
            /// Values run 0 to 10 in declaration order, so their order here sets each column's
            /// index.
            /// </summary>
            KESI_KBN,
            YOBIDASI_BTN,
            DEN_KIN,
            KON_KESI_KIN,
            KESI_RUI,
            SIME_YMD,
            DEN_YMD,
            DEN_NO,
            HTU_NO,
            SIRSK_RM,
            TAN_RM,
            /// <summary>
            /// Count_Dsp takes the next value, 11, which equals the number of members above it.
            /// </summary>
            Count_Dsp,
            /// <summary>
            /// Dummy shares value 11 with Count_Dsp, so it sits just past the last named column.
            /// </summary>
            Dummy = Count_Dsp,
            /// <summary>
            /// Count_All is 12, one more than Count_Dsp, counting the Dummy slot as well.
            /// </summary>
            Count_All,
        }

        private enum MyMode
        {
            /// <summary>
            /// InitErr is value 0, so an unassigned MyMode field defaults to it.
            /// </summary>
            InitErr,
            Joken,
            Kekka
        }

        private struct typKengen
        {
            /// <summary>
            /// Both flags default to false in a new struct.
            /// </summary>
            public bool Use;
            public bool Excute;
        }

        private struct typTotal
        {
            public decimal MikesiZan;
            public decimal KonKesiKin;
            public decimal KonMikesiKin;
            public decimal KuriMikesiKin;

            /// <summary>
            /// Resets three totals to zero but leaves MikesiZan holding its earlier value.
            /// </summary>
            public void Initialize()
            {
                KonKesiKin = 0;
                KonMikesiKin = 0;
                KuriMikesiKin = 0;
            }
        }

        private enum bgKousinResult
        {
            /// <summary>
            /// Ok is 0, the default of an unassigned bgKousinResult, which is why
            /// typBgKousinInfo.Initialize sets Err explicitly.
            /// </summary>
            Ok,
            ShaDeleted,//自動相殺で相殺データが削除されていた。
            SirDeleted,//自動相殺で仕入データが削除されていた。
            Err,//エラー
        }

        /// <summary>
        /// Being a struct, each assignment or pass by value gives a separate copy, so changes to a
        /// copy do not reach the original.
        /// </summary>
        private struct typBgKousinInfo
        {
            public string MntYmd;
            public bgKousinResult Result;
            public string ErrMsg;

            public int FocusRow;
            public int FocusCol;
            public Control FocusCtl;

            /// <summary>
            /// Without this call a default instance has MntYmd and ErrMsg null and Result Ok. After
            /// it, the strings are empty and Result is Err until code sets another outcome.
            /// </summary>
            public void Initialize()
            {
                MntYmd = "";
                Result = bgKousinResult.Err;
                ErrMsg = "";

                // -1 rather than 0 keeps row 0 and column 0 distinct from the unset state.
                FocusRow = -1;
                FocusCol = -1;
                // Null means no control has been chosen to receive focus.
                FocusCtl = null;
            }
        }

        /// <summary>
        /// バックグランドで仕入データ削除登録時の相殺データ の読込・更新完了イベントデリゲート
        /// </summary>
        public delegate void AfterBgwKousinEventHandler(ref object sender);
    }
}
