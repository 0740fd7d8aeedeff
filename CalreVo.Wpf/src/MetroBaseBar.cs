/*
 * Holds three observable lists of controls (left, center, right) and finds entries in them by a
 * key attached to each control, so callers can set a button's badge, text or icon, focus a
 * control, or ask whether the mouse is over it. Every lookup scans LeftItems, then RightItems,
 * then CenterItems and returns the first control whose attached key Equals the requested one, so a
 * duplicated key resolves to the earliest match in that order. Controls without a key are never
 * found. The constructor fills all three lists, and the scans enumerate them directly, so they
 * must stay non-null.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf
{
	public class MetroBaseBar : UserControl
	{
		#region Dependency Properties
		/// <summary>
		/// The default is null and the change callback does nothing; each bar gets its own lists
		/// from the constructor.
		/// </summary>
		public static readonly DependencyProperty LeftItemsProperty =
			 DependencyProperty.Register(nameof(LeftItems), typeof(ObservableCollection<Control>), typeof(MetroBaseBar), new PropertyMetadata(null, ( a, b) => { }));

		public static readonly DependencyProperty CenterItemsProperty =
			 DependencyProperty.Register(nameof(CenterItems), typeof(ObservableCollection<Control>), typeof(MetroBaseBar), new PropertyMetadata(null, ( a, b) => { }));

		public static readonly DependencyProperty RightItemsProperty =
			 DependencyProperty.Register(nameof(RightItems), typeof(ObservableCollection<Control>), typeof(MetroBaseBar), new PropertyMetadata(null, ( a, b) => { }));

		/// <summary>
		/// Attached key that all the searches compare with Equals, read through GetKey; an item
		/// whose key is null cannot be found.
		/// </summary>
		public static readonly DependencyProperty KeyProperty =
			 DependencyProperty.RegisterAttached("Key", typeof(object), typeof(Button), new PropertyMetadata(null, ( a, b) => { }));
		#endregion Dependency Properties

		#region CTOR
		public MetroBaseBar() : base()
		{
			LeftItems = new ObservableCollection<Control>();
			CenterItems = new ObservableCollection<Control>();
			RightItems = new ObservableCollection<Control>();
		}

		#endregion CTOR

		#region Public Properties

		[Description("LeftItems")]
		[Category("Controle")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public ObservableCollection<Control> LeftItems
		{
			get { return (ObservableCollection<Control>)GetValue(LeftItemsProperty); }
			set { SetValue(LeftItemsProperty, value); }
		}

		[Description("CenterItems")]
		[Category("Controle")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public ObservableCollection<Control> CenterItems
		{
			get { return (ObservableCollection<Control>)GetValue(CenterItemsProperty); }
			set { SetValue(CenterItemsProperty, value); }
		}

		[Description("RightItems")]
		[Category("Controle")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public ObservableCollection<Control> RightItems
		{
			get { return (ObservableCollection<Control>)GetValue(RightItemsProperty); }
			set { SetValue(RightItemsProperty, value); }
		}

		public static void SetKey(UIElement element, object value)
		{
			element.SetValue(MetroBaseBar.KeyProperty, value);
		}

		public static object GetKey(UIElement element)
		{
			return element.GetValue(MetroBaseBar.KeyProperty);
		}
		#endregion Public Properties

		#region Public Methods

		/// <summary>
		/// Only a MetroBaseButton can match; an unmatched key is ignored.
		/// </summary>
		public void SetButtonBadge(object p_ButtonKey, string p_Value)
		{
			var button = f_FindButton(p_ButtonKey);
			if (button != null)
			{
				button.BadgeValue = p_Value;
			}
		}

		/// <summary>
		/// A MetroBaseButton with the key wins and the method returns after setting its Text; only
		/// when no button matches does a Label with that key get the text as Content.
		/// </summary>
		public void SetText(object p_ButtonKey, string p_Text)
		{
			var button = f_FindButton(p_ButtonKey);
			if (button != null)
			{
				button.Text = p_Text;
				return;
			}

			var label = f_FindLabel(p_ButtonKey);
			if (label != null)
			{
				label.Content = p_Text;
			}
		}

		public void SetIcon(object p_ButtonKey, Canvas p_Canvas)
		{
			var button = f_FindButton(p_ButtonKey);
			if (button != null)
			{
				button.Icon = p_Canvas;
			}
		}
		#endregion Public Methods

		#region Protected Methods

		#region Button Search
		protected MetroBaseButton f_FindButton(object p_ButtonKey)
		{
			var left = buttonFilter(p_ButtonKey, LeftItems);
			if (left != null)
				return left;
			var right = buttonFilter(p_ButtonKey, RightItems);
			if (right != null)
				return right;
			return buttonFilter(p_ButtonKey, CenterItems);
		}

		/// <summary>
		/// Returns the first MetroBaseButton in items whose key is non-null and Equals key; other
		/// control types are skipped even when their key matches.
		/// </summary>
		private MetroBaseButton buttonFilter(object key, System.Collections.IEnumerable items)
		{
			foreach (var e in items) {
				MetroBaseButton b = e as MetroBaseButton;
				if (b != null && GetKey(b) != null) {
					if (GetKey(b).Equals(key))
						return b;
				}
			}
			return null;
		}

		protected Label f_FindLabel(object p_LabelKey)
		{
			Label leftLabel = f_FindLabel(p_LabelKey, LeftItems);
			if (leftLabel != null)
				return leftLabel;
			Label rightLabel = f_FindLabel(p_LabelKey, RightItems);
			if (rightLabel != null)
				return rightLabel;
			return f_FindLabel(p_LabelKey, CenterItems);
		}

		private Label f_FindLabel(object key, System.Collections.IEnumerable items)
		{
			foreach (var e in items) {
				Label l = e as Label;
				if (l != null && GetKey(l) != null) {
					if (GetKey(l).Equals(key))
						return l;
				}
			}
			return null;
		}
		#endregion

		#region Controls Search

		/// <summary>
		/// For a TextBox the caret moves past the last character once focused; for example, text
		/// "abc" gives CaretIndex 3.
		/// </summary>
		public void SelectControl(object p_Key)
		{
			var control = findControl(p_Key);

			if (control == null)
				return;
			control.Focus();
			TextBox tb = control as TextBox;
			if (tb != null)
				tb.CaretIndex = tb.Text.Length;
		}

		public bool IsMouseOverControl(object p_Key)
		{
			var control = findControl(p_Key);

			if (control == null)
				return false;
			return control.IsMouseOver;
		}

		/// <summary>
		/// Matching ignores type and the cast comes afterwards, so if the first control with the
		/// key is not a MetroToolButton, the result is null even when a later list holds one with
		/// that key.
		/// </summary>
		public MetroToolButton GetButton(object key)
		{
			MetroToolButton b = null;
			var control = findControl(key);
			if (null != control) {
				b = control as MetroToolButton;
			}
			return b;
		}

		private Control findControl(object key)
		{
			var control = findControl(key, LeftItems);
			if (control != null)
				return control;
			control = findControl(key, RightItems);
			if (control != null)
				return control;
			return findControl(key, CenterItems);
		}

		/// <summary>
		/// Unlike the button and label scans, any Control matches here. Null entries are skipped,
		/// and the do/while(false) block works as a breakable scope, so a null key moves on to the
		/// next item.
		/// </summary>
		private Control findControl(object key, System.Collections.IEnumerable items)
		{
			foreach (var e in items) {
				Control c = (Control)e;
				if (c == null)
					continue;
				do {
					var k = GetKey(c);
					if (k == null)
						break;
					if (k.Equals(key))
						return c;
				} while (false);
			}
			return null;
		}
		#endregion

		#endregion Protected Methods
	}
}
