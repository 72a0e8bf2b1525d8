/*
 * Wraps the form's link labels and tab pages in properties whose setters keep event subscriptions
 * matched to whichever control the backing field currently holds. When a LinkLabel is assigned,
 * the setter unhooks the click, mouse-move and mouse-leave handlers from the label held before. It
 * then stores the new label and hooks the same handlers onto it, so every label here shares
 * btnSyori_Click, LabelMouseMove and LabelMouseLeave. Each setter is marked Synchronized, so it
 * runs while holding the lock on the form instance. The two TabPage properties only store the
 * value and attach nothing.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace MiteRio
{
	public partial class frmSysMenu : System.Windows.Forms.Form
	{
		/// <summary>
		/// Going through the property rather than the field means whoever assigns a control, such
		/// as form setup code, gets its events wired automatically. The getter returns the stored
		/// field as it is, including null.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_18 {
			get { return _lblUriDoc_18; }

			// Synchronized makes the setter take a lock on this form for its whole body. Two
			// threads assigning at once therefore cannot interleave the detach and attach steps
			// and leave handlers on the wrong label.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// The four delegates are built once at the top so the same instances serve both
				// removal and addition. Removal would match even with freshly made delegates,
				// because delegates over the same method and target compare equal.
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				// Reads the label held before this assignment. On the first assignment it is null,
				// so the detach block is skipped.
				LinkLabel linkLabel = _lblUriDoc_18;
				if ((linkLabel != null))
				{
					// Unhooking before the field is overwritten stops a replaced label, if it is
					// still on screen, from calling back into this form.
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					// LabelMouseMove is subscribed twice below, so it is also removed twice here.
					// Keeping both counts equal means repeated reassignment never accumulates
					// extra subscriptions.
					linkLabel.MouseMove -= eventHandler3;
				}
				// Assigning null is accepted. The old label is unhooked, the field becomes null,
				// and no handlers are attached anywhere.
				_lblUriDoc_18 = value;
				// Rereads the field instead of using value directly. It is the same object, and
				// the null check below then covers the null-assignment case.
				linkLabel = _lblUriDoc_18;
				if ((linkLabel != null))
				{
					// Click goes to btnSyori_Click, the handler every label in this class uses.
					// That handler can only tell which label was clicked from its sender argument.
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					// With two MouseMove subscriptions, each mouse-move event on this label calls
					// LabelMouseMove two times in a row.
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same wiring as lblUriDoc_18. Reassigning the very same label instance detaches and then
		/// reattaches identical handlers, so its subscriptions end where they started.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_17 {
			get { return _lblUriDoc_17; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				// Snapshot of the outgoing label. Nothing is attached to the incoming value until
				// the outgoing one has been fully unhooked.
				LinkLabel linkLabel = _lblUriDoc_17;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_17 = value;
				linkLabel = _lblUriDoc_17;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Wired the same way. The property is virtual, so a derived form that overrides it
		/// replaces this setter and must do its own detach and attach.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_16 {
			get { return _lblUriDoc_16; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				// If the stored label and the incoming value are both null, both null checks fail
				// and the setter just stores null again.
				LinkLabel linkLabel = _lblUriDoc_16;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_16 = value;
				linkLabel = _lblUriDoc_16;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Internal access lets any code in this assembly swap this label, and the swap carries the
		/// shared handlers over to the new control.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_14 {
			get { return _lblUriDoc_14; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_14;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				// The field changes only after detaching. Reversing these steps would leave the
				// old label subscribed with no reference left to unhook it through this property.
				_lblUriDoc_14 = value;
				linkLabel = _lblUriDoc_14;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// The setter only moves subscriptions. It does not add the new label to any container,
		/// remove the old one from the form, or dispose it; that is left to whatever code performs
		/// the assignment.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_13 {
			get { return _lblUriDoc_13; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_13;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_13 = value;
				linkLabel = _lblUriDoc_13;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Only the setter takes the lock; the getter does not. A read racing a write sees either
		/// the old label or the new one, because reference reads are atomic.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_12 {
			get { return _lblUriDoc_12; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_12;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_12 = value;
				linkLabel = _lblUriDoc_12;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Worked example for this label. After one assignment of label A it has one Click, two
		/// MouseMove and one MouseLeave subscription from this form. Assigning label B then leaves
		/// A with zero of each and gives B those same counts.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_11 {
			get { return _lblUriDoc_11; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_11;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_11 = value;
				linkLabel = _lblUriDoc_11;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Every Synchronized setter in this class locks the same form instance. Setters of
		/// different properties are therefore serialized against each other too, not just repeated
		/// calls to this one.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_10 {
			get { return _lblUriDoc_10; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_10;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_10 = value;
				linkLabel = _lblUriDoc_10;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Besides Click and MouseMove, only MouseLeave is wired. No MouseEnter handler is
		/// attached, so any hover behaviour starts from the first MouseMove on the label.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_8 {
			get { return _lblUriDoc_8; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_8;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_8 = value;
				linkLabel = _lblUriDoc_8;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same pattern as the other lblUriDoc properties. Changing which handler a single label
		/// uses means editing both its detach and its attach block.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_7 {
			get { return _lblUriDoc_7; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_7;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_7 = value;
				linkLabel = _lblUriDoc_7;
				if ((linkLabel != null))
				{
					// Uses the Click event every Control has, not LinkLabel's LinkClicked.
					// btnSyori_Click therefore runs for a click anywhere on the label, whether or
					// not it lands on link text.
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same detach, store and attach sequence as its siblings, guarded by the same form-wide
		/// lock.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_6 {
			get { return _lblUriDoc_6; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_6;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_6 = value;
				linkLabel = _lblUriDoc_6;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same wiring. Holding the lock only covers subscription changes; raising the events later
		/// happens outside it, on whatever thread the control raises them.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_5 {
			get { return _lblUriDoc_5; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_5;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_5 = value;
				linkLabel = _lblUriDoc_5;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Identical setter body. Any handler added here must also be removed in the block before
		/// the field is overwritten, or reassignment would keep it on the old label.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_4 {
			get { return _lblUriDoc_4; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_4;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_4 = value;
				linkLabel = _lblUriDoc_4;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same pattern. If the stored label is null, as before first assignment, the getter
		/// returns null and callers must allow for it.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_3 {
			get { return _lblUriDoc_3; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_3;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_3 = value;
				linkLabel = _lblUriDoc_3;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same wiring as the other lblUriDoc labels, with the same handlers and the same double
		/// MouseMove subscription.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblUriDoc_2 {
			get { return _lblUriDoc_2; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblUriDoc_2;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblUriDoc_2 = value;
				linkLabel = _lblUriDoc_2;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Unlike the label properties, this setter only stores the page and hooks no events,
		/// though it still takes the form lock.
		/// </summary>
		internal virtual System.Windows.Forms.TabPage TabPageTyohyoSir {
			get { return _TabPageTyohyoSir; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_TabPageTyohyoSir = value;
			}
		}
		/// <summary>
		/// Plain store, like the other tab page property. Assigning null simply clears the field.
		/// </summary>
		internal virtual System.Windows.Forms.TabPage TabPageTyohyoZai {
			get { return _TabPageTyohyoZai; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_TabPageTyohyoZai = value;
			}
		}
		/// <summary>
		/// The lblSirDoc labels get exactly the same handler set as the lblUriDoc labels, so
		/// btnSyori_Click, LabelMouseMove and LabelMouseLeave serve both groups alike.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblSirDoc_7 {
			get { return _lblSirDoc_7; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				// Outgoing label for this property. A null here, before the first assignment,
				// skips the detach block.
				LinkLabel linkLabel = _lblSirDoc_7;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblSirDoc_7 = value;
				linkLabel = _lblSirDoc_7;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same detach, store and attach sequence. Each label property touches only its own field,
		/// so assigning one label never changes another label's subscriptions.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblSirDoc_8 {
			get { return _lblSirDoc_8; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblSirDoc_8;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblSirDoc_8 = value;
				linkLabel = _lblSirDoc_8;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same wiring. Since this setter only swaps event subscriptions, setting the same label
		/// instance again has no net effect.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblSirDoc_6 {
			get { return _lblSirDoc_6; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblSirDoc_6;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblSirDoc_6 = value;
				linkLabel = _lblSirDoc_6;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same pattern. The detach block must run before the field is overwritten, because
		/// afterwards this property no longer refers to the old label.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblSirDoc_5 {
			get { return _lblSirDoc_5; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblSirDoc_5;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblSirDoc_5 = value;
				linkLabel = _lblSirDoc_5;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same wiring as the other lblSirDoc labels, including two MouseMove subscriptions and one
		/// each for Click and MouseLeave.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblSirDoc_4 {
			get { return _lblSirDoc_4; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblSirDoc_4;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblSirDoc_4 = value;
				linkLabel = _lblSirDoc_4;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Identical setter. Subclasses overriding this virtual property bypass these subscriptions
		/// entirely.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblSirDoc_3 {
			get { return _lblSirDoc_3; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblSirDoc_3;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblSirDoc_3 = value;
				linkLabel = _lblSirDoc_3;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same wiring. A null value unhooks the previous label and leaves nothing attached.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblSirDoc_2 {
			get { return _lblSirDoc_2; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblSirDoc_2;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblSirDoc_2 = value;
				linkLabel = _lblSirDoc_2;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// Same detach, store and attach sequence, under the same lock on the form instance as
		/// every other setter here.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblSirDoc_1 {
			get { return _lblSirDoc_1; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				LinkLabel linkLabel = _lblSirDoc_1;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				_lblSirDoc_1 = value;
				linkLabel = _lblSirDoc_1;
				if ((linkLabel != null))
				{
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
		/// <summary>
		/// The one lblZaiDoc property follows the same pattern. Its clicks reach the same
		/// btnSyori_Click as the lblUriDoc and lblSirDoc labels.
		/// </summary>
		internal virtual System.Windows.Forms.LinkLabel lblZaiDoc_5 {
			get { return _lblZaiDoc_5; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnSyori_Click;
				System.Windows.Forms.MouseEventHandler eventHandler1 = this.LabelMouseMove;
				EventHandler eventHandler2 = this.LabelMouseLeave;
				System.Windows.Forms.MouseEventHandler eventHandler3 = this.LabelMouseMove;
				// Outgoing label. It is unhooked first, so it stops calling this form's handlers
				// once it has been replaced.
				LinkLabel linkLabel = _lblZaiDoc_5;
				if ((linkLabel != null))
				{
					linkLabel.Click -= eventHandler;
					linkLabel.MouseMove -= eventHandler1;
					linkLabel.MouseLeave -= eventHandler2;
					linkLabel.MouseMove -= eventHandler3;
				}
				// The field switches to the new label, or to null, only after the old label has
				// been fully unhooked.
				_lblZaiDoc_5 = value;
				linkLabel = _lblZaiDoc_5;
				if ((linkLabel != null))
				{
					// Attaches the shared click handler to the new label when one was given; a
					// null value skips this whole block.
					linkLabel.Click += eventHandler;
					linkLabel.MouseMove += eventHandler1;
					linkLabel.MouseLeave += eventHandler2;
					// Second MouseMove subscription, matching the second removal above, so one
					// mouse-move calls LabelMouseMove twice.
					linkLabel.MouseMove += eventHandler3;
				}
			}
		}
	}
}
