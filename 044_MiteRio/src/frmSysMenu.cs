/*
 * Holds this menu form's designer-created controls behind properties whose setters keep event
 * wiring in step with whichever control instance is stored. Every setter is synchronized on the
 * form instance. The setters that carry handlers first unhook them from the control currently
 * held, then store the new value, then hook the same handlers onto it, so swapping or clearing a
 * control leaves no listed handler attached to the old one. Sixteen ToolStrip_LU menu items and
 * four lblUriDoc link labels all route Click to the one shared btnSyori_Click handler, while the
 * background worker routes its three events to the bgWorker_ handlers. Properties without handlers
 * only store and return the control.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace MiteRio
{
    public partial class frmSysMenu : Form
    {
        /// <summary>
        /// Plain store-and-return property: nothing is subscribed, so replacing the status strip
        /// needs no unhooking.
        /// </summary>
        internal virtual System.Windows.Forms.StatusStrip stsBottom
        {
            get
            {
                return _stsBottom;
            }

            // Synchronized on an instance member locks on the form itself for the whole setter, so
            // two threads setting properties on the same form run one after another; the getter
            // has no attribute and reads without taking that lock.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _stsBottom = value;
            }
        }

        /// <summary>
        /// Like stsBottom, this setter only swaps the stored label and attaches no events.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripStatusLabel stlblTanmatu
        {
            get
            {
                return _stlblTanmatu;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _stlblTanmatu = value;
            }
        }

        /// <summary>
        /// The setter keeps exactly one subscription of each of the three worker events on the
        /// worker currently stored, moving them whenever a new worker is assigned.
        /// </summary>
        internal virtual System.ComponentModel.BackgroundWorker bgWorker
        {
            get
            {
                return _bgWorker;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // New delegate objects are built on every call, but removal matches delegates by
                // target and method, so these still detach the handlers that an earlier call of
                // this setter added.
                System.ComponentModel.DoWorkEventHandler DoWorkEventHandler = bgWorker_DoWork;
                ProgressChangedEventHandler ProgressChangedEventHandler = bgWorker_ProgressChanged;
                RunWorkerCompletedEventHandler RunWorkerCompletedEventHandler = bgWorker_RunWorkerCompleted;
                // The local shadows the property name and reads the backing field directly, so it
                // refers to the worker being replaced, not the incoming value.
                BackgroundWorker bgWorker = _bgWorker;
                // On the first assignment the field is still null and there is nothing to unhook,
                // so the removals are skipped.
                if (bgWorker != null)
                {
                    bgWorker.DoWork -= DoWorkEventHandler;
                    bgWorker.ProgressChanged -= ProgressChangedEventHandler;
                    bgWorker.RunWorkerCompleted -= RunWorkerCompletedEventHandler;
                }

                // The field is updated before hooking so the handlers land on the new worker;
                // assigning the same worker twice ends with one subscription each, since the
                // second call removes one and adds one of each event.
                _bgWorker = value;
                bgWorker = _bgWorker;
                // Assigning null clears the field and skips the additions, leaving no worker
                // events wired to this form.
                if (bgWorker != null)
                {
                    // DoWork is raised on a thread-pool thread, while ProgressChanged and
                    // RunWorkerCompleted are raised through the synchronization context captured
                    // when RunWorkerAsync is called, which is the UI thread when started from the
                    // form.
                    bgWorker.DoWork += DoWorkEventHandler;
                    bgWorker.ProgressChanged += ProgressChangedEventHandler;
                    bgWorker.RunWorkerCompleted += RunWorkerCompletedEventHandler;
                }
            }
        }

        /// <summary>
        /// The context menu is only stored; its items below are separate properties with their own
        /// wiring.
        /// </summary>
        internal virtual System.Windows.Forms.ContextMenuStrip ContextMenuStrip1
        {
            get
            {
                return _ContextMenuStrip1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ContextMenuStrip1 = value;
            }
        }

        /// <summary>
        /// No click handler is wired for this item here, so assigning it only swaps the stored
        /// reference.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem デザインから削除ToolStripMenuItem
        {
            get
            {
                return _デザインから削除ToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _デザインから削除ToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// Stored without event wiring, the same as the other context-style items around it.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem 前へ移動ToolStripMenuItem
        {
            get
            {
                return _前へ移動ToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _前へ移動ToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// Also stored without handlers; any behavior for this item must be attached elsewhere.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem 後ろへ移動ToolStripMenuItem
        {
            get
            {
                return _後ろへ移動ToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _後ろへ移動ToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// Unlike the plain items above, this one carries a Click subscription to
        /// 処理会社CToolStripMenuItem_Click that follows the stored instance.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem 処理会社CToolStripMenuItem
        {
            get
            {
                return _処理会社CToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The delegate is rebuilt per call; equality on target and method lets the removal
                // below find the one added previously.
                EventHandler EventHandler = 処理会社CToolStripMenuItem_Click;
                // withBlock starts as the item being replaced so its Click handler can be detached
                // first.
                var withBlock = _処理会社CToolStripMenuItem;
                // is object is the null test; it skips the removal on the first assignment, when
                // nothing is stored yet.
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Storing before re-reading the field makes withBlock refer to the incoming item
                // for the subscription step.
                _処理会社CToolStripMenuItem = value;
                withBlock = _処理会社CToolStripMenuItem;
                // A null value leaves the field cleared and nothing subscribed.
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Wires Click to menuItemKaisya_Click with the same unhook, store, rehook order, so
        /// re-assigning the same item does not stack a second handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem menuItemKaisya
        {
            get
            {
                return _menuItemKaisya;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // A fresh delegate per call still matches the one subscribed by an earlier call,
                // since removal compares target and method.
                EventHandler EventHandler = menuItemKaisya_Click;
                var withBlock = _menuItemKaisya;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // The field must change before the re-read below, otherwise the handler would be
                // attached back onto the old item.
                _menuItemKaisya = value;
                withBlock = _menuItemKaisya;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Routes Click to menuItemInsKaisya_Click, moving the subscription from the old item to
        /// the new one on each assignment.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem menuItemInsKaisya
        {
            get
            {
                return _menuItemInsKaisya;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = menuItemInsKaisya_Click;
                var withBlock = _menuItemInsKaisya;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // After this store, withBlock is re-read so the handler goes onto the item just
                // assigned.
                _menuItemInsKaisya = value;
                withBlock = _menuItemInsKaisya;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Routes Click to menuItemDelKaisya_Click with the same one-subscription-per-stored-item
        /// rule as the neighbouring menu items.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem menuItemDelKaisya
        {
            get
            {
                return _menuItemDelKaisya;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = menuItemDelKaisya_Click;
                var withBlock = _menuItemDelKaisya;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Clearing the property with null detaches the handler from the old item and
                // attaches it to nothing.
                _menuItemDelKaisya = value;
                withBlock = _menuItemDelKaisya;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// A plain container item: no Click handler, so it is only stored.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem その他SToolStripMenuItem
        {
            get
            {
                return _その他SToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _その他SToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// Routes Click to menuItemAutoUpdate_Click; the handler follows the stored instance, and
        /// an item removed from this property stops calling it.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem menuItemAutoUpdate
        {
            get
            {
                return _menuItemAutoUpdate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Delegate comparison by target and method lets this new instance detach the
                // earlier subscription.
                EventHandler EventHandler = menuItemAutoUpdate_Click;
                var withBlock = _menuItemAutoUpdate;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // The order matters: unhook from the old item, store, then hook the stored one.
                _menuItemAutoUpdate = value;
                withBlock = _menuItemAutoUpdate;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Routes Click to menuItemTanmatu_Click using the same detach-store-attach sequence.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem menuItemTanmatu
        {
            get
            {
                return _menuItemTanmatu;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = menuItemTanmatu_Click;
                var withBlock = _menuItemTanmatu;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Once stored, the field is read back so the subscription is made on the new item.
                _menuItemTanmatu = value;
                withBlock = _menuItemTanmatu;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Stored only, with no event wiring.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem1
        {
            get
            {
                return _ToolStripMenuItem1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripMenuItem1 = value;
            }
        }

        /// <summary>
        /// A plain item holding the report entries below; only stored here.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem 帳票ToolStripMenuItem
        {
            get
            {
                return _帳票ToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _帳票ToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// Also only stored; the clickable entries are the ToolStrip_LU items that follow.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem 売上管理帳票ToolStripMenuItem
        {
            get
            {
                return _売上管理帳票ToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _売上管理帳票ToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// This and the fifteen ToolStrip_LU items below all send Click to the single
        /// btnSyori_Click, as do the four lblUriDoc labels, so a change to that handler affects all
        /// twenty controls at once.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU30
        {
            get
            {
                return _ToolStrip_LU30;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The shared handler receives the clicked item as its sender, which is the only
                // difference between these twenty subscriptions.
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU30;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Storing then re-reading keeps one btnSyori_Click subscription on whichever item
                // is current.
                _ToolStrip_LU30 = value;
                withBlock = _ToolStrip_LU30;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Same wiring as ToolStrip_LU30: Click goes to the shared btnSyori_Click.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU31
        {
            get
            {
                return _ToolStrip_LU31;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU31;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Replacing this item detaches the shared handler from the old one before
                // attaching it to the new one.
                _ToolStrip_LU31 = value;
                withBlock = _ToolStrip_LU31;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Another entry feeding the shared btnSyori_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU11
        {
            get
            {
                return _ToolStrip_LU11;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU11;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // The field update comes between removal and addition so each step works on the
                // right instance.
                _ToolStrip_LU11 = value;
                withBlock = _ToolStrip_LU11;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Wired to btnSyori_Click like the other ToolStrip_LU items.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU14
        {
            get
            {
                return _ToolStrip_LU14;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU14;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Reassigning the same item leaves one subscription: one removal, then one
                // addition.
                _ToolStrip_LU14 = value;
                withBlock = _ToolStrip_LU14;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Shares btnSyori_Click with the other ToolStrip_LU items.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU20
        {
            get
            {
                return _ToolStrip_LU20;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU20;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // A null assignment only detaches; nothing is attached afterwards.
                _ToolStrip_LU20 = value;
                withBlock = _ToolStrip_LU20;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Another ToolStrip_LU item routed to btnSyori_Click.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU21
        {
            get
            {
                return _ToolStrip_LU21;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU21;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // The new item gets the shared handler only after it has been stored.
                _ToolStrip_LU21 = value;
                withBlock = _ToolStrip_LU21;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Routed to btnSyori_Click with the same setter pattern.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU19
        {
            get
            {
                return _ToolStrip_LU19;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU19;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Store, re-read and attach in that order so the handler never lands on the
                // replaced item.
                _ToolStrip_LU19 = value;
                withBlock = _ToolStrip_LU19;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Shares btnSyori_Click; the sender tells the handler which item was clicked.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU07
        {
            get
            {
                return _ToolStrip_LU07;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU07;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // The old item was detached above, so it no longer triggers the shared handler
                // after this store.
                _ToolStrip_LU07 = value;
                withBlock = _ToolStrip_LU07;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Same shared Click wiring as the other ToolStrip_LU items.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU08
        {
            get
            {
                return _ToolStrip_LU08;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU08;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Keeps a single subscription per stored item, even on repeated assignment.
                _ToolStrip_LU08 = value;
                withBlock = _ToolStrip_LU08;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Click goes to btnSyori_Click like its siblings.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU61
        {
            get
            {
                return _ToolStrip_LU61;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU61;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // On the first assignment only the addition runs, because the field was null.
                _ToolStrip_LU61 = value;
                withBlock = _ToolStrip_LU61;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Another ToolStrip_LU item on the shared btnSyori_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU43
        {
            get
            {
                return _ToolStrip_LU43;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU43;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // The field now holds the new item, which the lines below subscribe.
                _ToolStrip_LU43 = value;
                withBlock = _ToolStrip_LU43;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Shares the btnSyori_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU52
        {
            get
            {
                return _ToolStrip_LU52;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU52;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Removal above and addition below pair one-for-one, so subscriptions never
                // accumulate.
                _ToolStrip_LU52 = value;
                withBlock = _ToolStrip_LU52;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Wired to btnSyori_Click with the common detach, store, attach sequence.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU51
        {
            get
            {
                return _ToolStrip_LU51;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU51;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // The new item is stored before the handler is attached to it.
                _ToolStrip_LU51 = value;
                withBlock = _ToolStrip_LU51;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Another entry on the shared btnSyori_Click handler.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU41
        {
            get
            {
                return _ToolStrip_LU41;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU41;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Replacing this item moves the shared Click subscription to the new instance.
                _ToolStrip_LU41 = value;
                withBlock = _ToolStrip_LU41;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Routes Click to btnSyori_Click like the other ToolStrip_LU items.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU22
        {
            get
            {
                return _ToolStrip_LU22;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU22;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Assigning null here leaves the shared handler attached to none of this
                // property's items.
                _ToolStrip_LU22 = value;
                withBlock = _ToolStrip_LU22;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// The last ToolStrip_LU item, also routed to btnSyori_Click.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ToolStrip_LU42
        {
            get
            {
                return _ToolStrip_LU42;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                var withBlock = _ToolStrip_LU42;
                if (withBlock is object)
                {
                    withBlock.Click -= EventHandler;
                }

                // Stored before re-reading, so the subscription targets the incoming item.
                _ToolStrip_LU42 = value;
                withBlock = _ToolStrip_LU42;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// The main menu strip is only stored; its items are wired through their own properties.
        /// </summary>
        internal virtual System.Windows.Forms.MenuStrip menuMain
        {
            get
            {
                return _menuMain;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _menuMain = value;
            }
        }

        /// <summary>
        /// Plain panel property with no event wiring.
        /// </summary>
        internal virtual System.Windows.Forms.Panel pnlInfo
        {
            get
            {
                return _pnlInfo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlInfo = value;
            }
        }

        /// <summary>
        /// Plain panel property; swapping it attaches nothing.
        /// </summary>
        internal virtual System.Windows.Forms.Panel pnlDoc
        {
            get
            {
                return _pnlDoc;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlDoc = value;
            }
        }

        /// <summary>
        /// Stored only, no handlers.
        /// </summary>
        internal virtual System.Windows.Forms.Label Label2
        {
            get
            {
                return _Label2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label2 = value;
            }
        }

        /// <summary>
        /// Stored only, no handlers.
        /// </summary>
        internal virtual System.Windows.Forms.Label Label3
        {
            get
            {
                return _Label3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label3 = value;
            }
        }

        /// <summary>
        /// Plain panel property with no event wiring.
        /// </summary>
        internal virtual System.Windows.Forms.Panel pnlInfoMain
        {
            get
            {
                return _pnlInfoMain;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlInfoMain = value;
            }
        }

        /// <summary>
        /// The tab control is stored without handlers; tab changes are not subscribed here.
        /// </summary>
        internal virtual System.Windows.Forms.TabControl TabTyouhyou
        {
            get
            {
                return _TabTyouhyou;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TabTyouhyou = value;
            }
        }

        /// <summary>
        /// Plain tab page property, stored without handlers.
        /// </summary>
        internal virtual System.Windows.Forms.TabPage TabPageTyohyoUri
        {
            get
            {
                return _TabPageTyohyoUri;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TabPageTyohyoUri = value;
            }
        }

        /// <summary>
        /// Each lblUriDoc label carries four subscriptions: Click to the shared btnSyori_Click,
        /// MouseLeave to LabelMouseLeave, and two to MouseMove, both using LabelMouseMove. Click is
        /// wired rather than LinkClicked.
        /// </summary>
        internal virtual System.Windows.Forms.LinkLabel lblUriDoc_21
        {
            get
            {
                return _lblUriDoc_21;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                // MouseMove needs a MouseEventHandler because it passes pointer data, while
                // MouseLeave passes plain EventArgs and takes an EventHandler.
                MouseEventHandler MouseEventHandler = LabelMouseMove;
                EventHandler EventHandler1 = LabelMouseLeave;
                MouseEventHandler MouseEventHandler1 = LabelMouseMove;
                var withBlock = _lblUriDoc_21;
                if (withBlock is object)
                {
                    // The four removals mirror the four additions below one-for-one, so assigning
                    // the same label again leaves the same subscriptions, not more.
                    withBlock.Click -= EventHandler;
                    withBlock.MouseMove -= MouseEventHandler;
                    withBlock.MouseLeave -= EventHandler1;
                    withBlock.MouseMove -= MouseEventHandler1;
                }

                // The field changes between the removals and additions so each set works on the
                // correct label.
                _lblUriDoc_21 = value;
                withBlock = _lblUriDoc_21;
                // A null value leaves no handlers on any label for this property.
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                    withBlock.MouseMove += MouseEventHandler;
                    withBlock.MouseLeave += EventHandler1;
                    withBlock.MouseMove += MouseEventHandler1;
                }
            }
        }

        /// <summary>
        /// Same four subscriptions as lblUriDoc_21: shared Click plus the LabelMouseMove and
        /// LabelMouseLeave handlers.
        /// </summary>
        internal virtual System.Windows.Forms.LinkLabel lblUriDoc_9
        {
            get
            {
                return _lblUriDoc_9;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                MouseEventHandler MouseEventHandler = LabelMouseMove;
                EventHandler EventHandler1 = LabelMouseLeave;
                MouseEventHandler MouseEventHandler1 = LabelMouseMove;
                var withBlock = _lblUriDoc_9;
                if (withBlock is object)
                {
                    // Detaches all four handlers from the label being replaced before the field is
                    // overwritten.
                    withBlock.Click -= EventHandler;
                    withBlock.MouseMove -= MouseEventHandler;
                    withBlock.MouseLeave -= EventHandler1;
                    withBlock.MouseMove -= MouseEventHandler1;
                }

                // Storing before the re-read makes the additions target the incoming label.
                _lblUriDoc_9 = value;
                withBlock = _lblUriDoc_9;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                    withBlock.MouseMove += MouseEventHandler;
                    withBlock.MouseLeave += EventHandler1;
                    withBlock.MouseMove += MouseEventHandler1;
                }
            }
        }

        /// <summary>
        /// Wired identically to the other lblUriDoc labels, so LabelMouseMove and LabelMouseLeave
        /// serve all four labels.
        /// </summary>
        internal virtual System.Windows.Forms.LinkLabel lblUriDoc_20
        {
            get
            {
                return _lblUriDoc_20;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                MouseEventHandler MouseEventHandler = LabelMouseMove;
                EventHandler EventHandler1 = LabelMouseLeave;
                MouseEventHandler MouseEventHandler1 = LabelMouseMove;
                var withBlock = _lblUriDoc_20;
                if (withBlock is object)
                {
                    // Each -= here matches a += made by an earlier call, because delegates compare
                    // by target and method.
                    withBlock.Click -= EventHandler;
                    withBlock.MouseMove -= MouseEventHandler;
                    withBlock.MouseLeave -= EventHandler1;
                    withBlock.MouseMove -= MouseEventHandler1;
                }

                // After this store the old label no longer reaches any of the four handlers.
                _lblUriDoc_20 = value;
                withBlock = _lblUriDoc_20;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                    withBlock.MouseMove += MouseEventHandler;
                    withBlock.MouseLeave += EventHandler1;
                    withBlock.MouseMove += MouseEventHandler1;
                }
            }
        }

        /// <summary>
        /// The last lblUriDoc label, with the same Click, MouseMove and MouseLeave wiring.
        /// </summary>
        internal virtual System.Windows.Forms.LinkLabel lblUriDoc_19
        {
            get
            {
                return _lblUriDoc_19;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnSyori_Click;
                MouseEventHandler MouseEventHandler = LabelMouseMove;
                EventHandler EventHandler1 = LabelMouseLeave;
                MouseEventHandler MouseEventHandler1 = LabelMouseMove;
                var withBlock = _lblUriDoc_19;
                if (withBlock is object)
                {
                    // On the first assignment the field is null and these removals are skipped.
                    withBlock.Click -= EventHandler;
                    withBlock.MouseMove -= MouseEventHandler;
                    withBlock.MouseLeave -= EventHandler1;
                    withBlock.MouseMove -= MouseEventHandler1;
                }

                // The field is updated before the additions so they attach to the label just
                // assigned.
                _lblUriDoc_19 = value;
                withBlock = _lblUriDoc_19;
                if (withBlock is object)
                {
                    withBlock.Click += EventHandler;
                    withBlock.MouseMove += MouseEventHandler;
                    withBlock.MouseLeave += EventHandler1;
                    withBlock.MouseMove += MouseEventHandler1;
                }
            }
        }
    }
}
