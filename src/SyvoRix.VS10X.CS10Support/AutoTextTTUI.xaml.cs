/*
 * A WPF user control that turns a hyperlink click into its own MoreClicked event, with the control
 * as sender.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace SyvoRix.VS10X.CS10Support
{
	/// <summary>
	/// Interaction logic for AutoTextTTUI.xaml
	/// </summary>
	public partial class AutoTextTTUI : UserControl
	{
		public event EventHandler MoreClicked;

		protected void OnMoreClicked()
		{
			// Copying to a local first means a handler removed between the null check and the call
			// cannot cause a null invocation.
			EventHandler h = this.MoreClicked;

			if (h != null)
			{
				h(this, new EventArgs());
			}
		}


		public AutoTextTTUI()
		{
			this.InitializeComponent();
		}



		#region ---------- Button Events ----------

		private void Hyperlink_Click(object sender, RoutedEventArgs e)
		{
			this.OnMoreClicked();
		}

		#endregion
	}
}
