using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace MiteRio
{
    public partial class frmSysMenu : Form
    {
        [AccessedThroughProperty("lblSirDoc_10")]
             private LinkLabel _lblSirDoc_10;
        [AccessedThroughProperty("lblSirDoc_9")]
             private LinkLabel _lblSirDoc_9;
        [AccessedThroughProperty("lblZaiDoc_6")]
             private LinkLabel _lblZaiDoc_6;
        [AccessedThroughProperty("Button17")]
             private Button _Button17;
        [AccessedThroughProperty("Button16")]
             private Button _Button16;
        [AccessedThroughProperty("Button20")]
             private Button _Button20;
        [AccessedThroughProperty("Button21")]
             private Button _Button21;
        [AccessedThroughProperty("ToolStripMenuItem_LornefenSupport")]
             private ToolStripMenuItem _ToolStripMenuItem_LornefenSupport;
        [AccessedThroughProperty("ToolStripSeparator4")]
             private ToolStripSeparator _ToolStripSeparator4;
        [AccessedThroughProperty("ToolStripSeparator5")]
             private ToolStripSeparator _ToolStripSeparator5;
        [AccessedThroughProperty("ToolStripSeparator6")]
             private ToolStripSeparator _ToolStripSeparator6;
        [AccessedThroughProperty("ToolStripSeparator7")]
             private ToolStripSeparator _ToolStripSeparator7;
        [AccessedThroughProperty("Button39")]
             private Button _Button39;
        [AccessedThroughProperty("Button23")]
             private Button _Button23;
        [AccessedThroughProperty("LinkLabel1")]
             private LinkLabel _LinkLabel1;
        [AccessedThroughProperty("ToolStripMenuItem_FAQ")]
             private ToolStripMenuItem _ToolStripMenuItem_FAQ;
        [AccessedThroughProperty("LinkLabel2")]
             private LinkLabel _LinkLabel2;
        [AccessedThroughProperty("LinkLabel5")]
             private LinkLabel _LinkLabel5;
        [AccessedThroughProperty("LinkLabel4")]
             private LinkLabel _LinkLabel4;
        [AccessedThroughProperty("LinkLabel3")]
             private LinkLabel _LinkLabel3;
        [AccessedThroughProperty("Button42")]
             private Button _Button42;
        [AccessedThroughProperty("lblSelfUserID")]
             private Label _lblSelfUserID;
        [AccessedThroughProperty("menuItemLicense")]
             private ToolStripMenuItem _menuItemLicense;

        internal virtual LinkLabel lblSirDoc_10
        {
            get
            {
                return _lblSirDoc_10;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                MouseEventHandler obj1 = new MouseEventHandler(LabelMouseMove);
                EventHandler obj2 = new EventHandler(LabelMouseLeave);
                MouseEventHandler obj3 = new MouseEventHandler(LabelMouseMove);
                LinkLabel linkLabel = _lblSirDoc_10;
                if (linkLabel != null)
                {
                    linkLabel.Click -= obj;
                    linkLabel.MouseMove -= obj1;
                    linkLabel.MouseLeave -= obj2;
                    linkLabel.MouseMove -= obj3;
                }
                _lblSirDoc_10 = value;
                linkLabel = _lblSirDoc_10;
                if (linkLabel != null)
                {
                    linkLabel.Click += obj;
                    linkLabel.MouseMove += obj1;
                    linkLabel.MouseLeave += obj2;
                    linkLabel.MouseMove += obj3;
                }
            }
        }

        internal virtual LinkLabel lblSirDoc_9
        {
            get
            {
                return _lblSirDoc_9;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                MouseEventHandler obj1 = new MouseEventHandler(LabelMouseMove);
                EventHandler obj2 = new EventHandler(LabelMouseLeave);
                MouseEventHandler obj3 = new MouseEventHandler(LabelMouseMove);
                LinkLabel linkLabel = _lblSirDoc_9;
                if (linkLabel != null)
                {
                    linkLabel.Click -= obj;
                    linkLabel.MouseMove -= obj1;
                    linkLabel.MouseLeave -= obj2;
                    linkLabel.MouseMove -= obj3;
                }
                _lblSirDoc_9 = value;
                linkLabel = _lblSirDoc_9;
                if (linkLabel != null)
                {
                    linkLabel.Click += obj;
                    linkLabel.MouseMove += obj1;
                    linkLabel.MouseLeave += obj2;
                    linkLabel.MouseMove += obj3;
                }
            }
        }

        internal virtual LinkLabel lblZaiDoc_6
        {
            get
            {
                return _lblZaiDoc_6;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                MouseEventHandler obj1 = new MouseEventHandler(LabelMouseMove);
                MouseEventHandler obj2 = new MouseEventHandler(LabelMouseMove);
                EventHandler obj3 = new EventHandler(LabelMouseLeave);
                EventHandler obj4 = new EventHandler(LabelMouseLeave);
                MouseEventHandler obj5 = new MouseEventHandler(LabelMouseMove);
                LinkLabel linkLabel = _lblZaiDoc_6;
                if (linkLabel != null)
                {
                    linkLabel.Click -= obj;
                    linkLabel.MouseMove -= obj1;
                    linkLabel.MouseMove -= obj2;
                    linkLabel.MouseLeave -= obj3;
                    linkLabel.MouseLeave -= obj4;
                    linkLabel.MouseMove -= obj5;
                }
                _lblZaiDoc_6 = value;
                linkLabel = _lblZaiDoc_6;
                if (linkLabel != null)
                {
                    linkLabel.Click += obj;
                    linkLabel.MouseMove += obj1;
                    linkLabel.MouseMove += obj2;
                    linkLabel.MouseLeave += obj3;
                    linkLabel.MouseLeave += obj4;
                    linkLabel.MouseMove += obj5;
                }
            }
        }

        internal virtual Button Button17
        {
            get
            {
                return _Button17;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                Button button = _Button17;
                if (button != null)
                {
                    button.Click -= obj;
                }
                _Button17 = value;
                button = _Button17;
                if (button != null)
                {
                    button.Click += obj;
                }
            }
        }

        internal virtual Button Button16
        {
            get
            {
                return _Button16;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                Button button = _Button16;
                if (button != null)
                {
                    button.Click -= obj;
                }
                _Button16 = value;
                button = _Button16;
                if (button != null)
                {
                    button.Click += obj;
                }
            }
        }

        internal virtual Button Button20
        {
            get
            {
                return _Button20;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                Button button = _Button20;
                if (button != null)
                {
                    button.Click -= obj;
                }
                _Button20 = value;
                button = _Button20;
                if (button != null)
                {
                    button.Click += obj;
                }
            }
        }

        internal virtual Button Button21
        {
            get
            {
                return _Button21;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                Button button = _Button21;
                if (button != null)
                {
                    button.Click -= obj;
                }
                _Button21 = value;
                button = _Button21;
                if (button != null)
                {
                    button.Click += obj;
                }
            }
        }

        internal virtual ToolStripMenuItem ToolStripMenuItem_LornefenSupport
        {
            get
            {
                return _ToolStripMenuItem_LornefenSupport;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(ToolStripMenuItem_LornefenSupport_Click);
                ToolStripMenuItem toolStripMenuItem = _ToolStripMenuItem_LornefenSupport;
                if (toolStripMenuItem != null)
                {
                    toolStripMenuItem.Click -= obj;
                }
                _ToolStripMenuItem_LornefenSupport = value;
                toolStripMenuItem = _ToolStripMenuItem_LornefenSupport;
                if (toolStripMenuItem != null)
                {
                    toolStripMenuItem.Click += obj;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator4
        {
            get
            {
                return _ToolStripSeparator4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator4 = value;
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator5
        {
            get
            {
                return _ToolStripSeparator5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator5 = value;
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator6
        {
            get
            {
                return _ToolStripSeparator6;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator6 = value;
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator7
        {
            get
            {
                return _ToolStripSeparator7;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator7 = value;
            }
        }

        internal virtual Button Button39
        {
            get
            {
                return _Button39;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                Button button = _Button39;
                if (button != null)
                {
                    button.Click -= obj;
                }
                _Button39 = value;
                button = _Button39;
                if (button != null)
                {
                    button.Click += obj;
                }
            }
        }

        internal virtual Button Button23
        {
            get
            {
                return _Button23;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                Button button = _Button23;
                if (button != null)
                {
                    button.Click -= obj;
                }
                _Button23 = value;
                button = _Button23;
                if (button != null)
                {
                    button.Click += obj;
                }
            }
        }

        internal virtual LinkLabel LinkLabel1
        {
            get
            {
                return _LinkLabel1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                EventHandler obj1 = new EventHandler(LabelMouseLeave);
                LinkLabel linkLabel = _LinkLabel1;
                if (linkLabel != null)
                {
                    linkLabel.Click -= obj;
                    linkLabel.MouseLeave -= obj1;
                }
                _LinkLabel1 = value;
                linkLabel = _LinkLabel1;
                if (linkLabel != null)
                {
                    linkLabel.Click += obj;
                    linkLabel.MouseLeave += obj1;
                }
            }
        }

        internal virtual ToolStripMenuItem ToolStripMenuItem_FAQ
        {
            get
            {
                return _ToolStripMenuItem_FAQ;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(ToolStripMenuItem_FAQ_Click);
                ToolStripMenuItem toolStripMenuItem = _ToolStripMenuItem_FAQ;
                if (toolStripMenuItem != null)
                {
                    toolStripMenuItem.Click -= obj;
                }
                _ToolStripMenuItem_FAQ = value;
                toolStripMenuItem = _ToolStripMenuItem_FAQ;
                if (toolStripMenuItem != null)
                {
                    toolStripMenuItem.Click += obj;
                }
            }
        }

        internal virtual LinkLabel LinkLabel2
        {
            get
            {
                return _LinkLabel2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                EventHandler obj1 = new EventHandler(LabelMouseLeave);
                MouseEventHandler obj2 = new MouseEventHandler(LabelMouseMove);
                LinkLabel linkLabel = _LinkLabel2;
                if (linkLabel != null)
                {
                    linkLabel.Click -= obj;
                    linkLabel.MouseLeave -= obj1;
                    linkLabel.MouseMove -= obj2;
                }
                _LinkLabel2 = value;
                linkLabel = _LinkLabel2;
                if (linkLabel != null)
                {
                    linkLabel.Click += obj;
                    linkLabel.MouseLeave += obj1;
                    linkLabel.MouseMove += obj2;
                }
            }
        }

        internal virtual LinkLabel LinkLabel5
        {
            get
            {
                return _LinkLabel5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                EventHandler obj1 = new EventHandler(LabelMouseLeave);
                MouseEventHandler obj2 = new MouseEventHandler(LabelMouseMove);
                LinkLabel linkLabel = _LinkLabel5;
                if (linkLabel != null)
                {
                    linkLabel.Click -= obj;
                    linkLabel.MouseLeave -= obj1;
                    linkLabel.MouseMove -= obj2;
                }
                _LinkLabel5 = value;
                linkLabel = _LinkLabel5;
                if (linkLabel != null)
                {
                    linkLabel.Click += obj;
                    linkLabel.MouseLeave += obj1;
                    linkLabel.MouseMove += obj2;
                }
            }
        }

        internal virtual LinkLabel LinkLabel4
        {
            get
            {
                return _LinkLabel4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                EventHandler obj1 = new EventHandler(LabelMouseLeave);
                MouseEventHandler obj2 = new MouseEventHandler(LabelMouseMove);
                LinkLabel linkLabel = _LinkLabel4;
                if (linkLabel != null)
                {
                    linkLabel.Click -= obj;
                    linkLabel.MouseLeave -= obj1;
                    linkLabel.MouseMove -= obj2;
                }
                _LinkLabel4 = value;
                linkLabel = _LinkLabel4;
                if (linkLabel != null)
                {
                    linkLabel.Click += obj;
                    linkLabel.MouseLeave += obj1;
                    linkLabel.MouseMove += obj2;
                }
            }
        }

        internal virtual LinkLabel LinkLabel3
        {
            get
            {
                return _LinkLabel3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                EventHandler obj1 = new EventHandler(LabelMouseLeave);
                MouseEventHandler obj2 = new MouseEventHandler(LabelMouseMove);
                LinkLabel linkLabel = _LinkLabel3;
                if (linkLabel != null)
                {
                    linkLabel.Click -= obj;
                    linkLabel.MouseLeave -= obj1;
                    linkLabel.MouseMove -= obj2;
                }
                _LinkLabel3 = value;
                linkLabel = _LinkLabel3;
                if (linkLabel != null)
                {
                    linkLabel.Click += obj;
                    linkLabel.MouseLeave += obj1;
                    linkLabel.MouseMove += obj2;
                }
            }
        }

        internal virtual Button Button42
        {
            get
            {
                return _Button42;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(btnSyori_Click);
                Button button = _Button42;
                if (button != null)
                {
                    button.Click -= obj;
                }
                _Button42 = value;
                button = _Button42;
                if (button != null)
                {
                    button.Click += obj;
                }
            }
        }

        internal virtual Label lblSelfUserID
        {
            get
            {
                return _lblSelfUserID;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblSelfUserID = value;
            }
        }

        internal virtual ToolStripMenuItem menuItemLicense
        {
            get
            {
                return _menuItemLicense;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = new EventHandler(menuItemLicense_Click);
                ToolStripMenuItem toolStripMenuItem = _menuItemLicense;
                if (toolStripMenuItem != null)
                {
                    toolStripMenuItem.Click -= obj;
                }
                _menuItemLicense = value;
                toolStripMenuItem = _menuItemLicense;
                if (toolStripMenuItem != null)
                {
                    toolStripMenuItem.Click += obj;
                }
            }
        }
    }
}
