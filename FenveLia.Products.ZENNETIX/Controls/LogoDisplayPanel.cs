using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace FenveLia.Products.ZENNETIX.Controls {
	/// <summary>
	/// The panel of one converter: the logo assigned to it, that logo's position and key level, and
	/// the keyer switch. A change made by the user raises AssignChanged or KeyerChanged; a value set
	/// by code raises nothing.
	/// </summary>
	public class LogoDisplayPanel : UserControl {
		private readonly ComboBox cmbLogo = new ComboBox();
		private readonly CheckBox chkKeyer = new CheckBox();
		private readonly Label lblInfo = new Label();
		/// <summary>0-based logo ids, in the order of cmbLogo's items.</summary>
		private readonly List<int> ids = new List<int>();
		private int assign;
		private Point position;
		private int keyLevel;
		private bool setting;

		public event EventHandler AssignChanged;
		public event EventHandler KeyerChanged;

		public LogoDisplayPanel()
		{
			this.cmbLogo.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cmbLogo.SetBounds(3, 3, 130, 21);
			this.cmbLogo.Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top;
			this.chkKeyer.Text = "Keyer";
			this.chkKeyer.SetBounds(139, 3, 64, 21);
			this.chkKeyer.Anchor = AnchorStyles.Right | AnchorStyles.Top;
			this.lblInfo.SetBounds(3, 30, 200, 21);
			this.lblInfo.Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top;
			this.Size = new Size(206, 54);
			this.Controls.AddRange(new Control[] { this.cmbLogo, this.chkKeyer, this.lblInfo });
			this.cmbLogo.SelectedIndexChanged += (s, e) => {
				if (this.cmbLogo.SelectedIndex < 0) return;
				this.assign = this.ids[this.cmbLogo.SelectedIndex];
				if (!this.setting && this.AssignChanged != null) this.AssignChanged(this, EventArgs.Empty);
			};
			this.chkKeyer.CheckedChanged += (s, e) => {
				if (!this.setting && this.KeyerChanged != null) this.KeyerChanged(this, EventArgs.Empty);
			};
			ShowInfo();
		}
		/// <summary>The 0-based id of the logo assigned to the converter.</summary>
		public int Assign {
			get { return this.assign; }
			set {
				this.assign = value;
				Set(() => this.cmbLogo.SelectedIndex = this.ids.IndexOf(value));
			}
		}
		/// <summary>Whether the converter's keyer is on.</summary>
		public bool Keyer {
			get { return this.chkKeyer.Checked; }
			set { Set(() => this.chkKeyer.Checked = value); }
		}
		/// <summary>
		/// Lists the logos, keyed by the 1-based number that the main window shows.
		/// </summary>
		public void SetLogoInfo(SortedList<int, LogoData> data)
		{
			Set(() => {
				this.cmbLogo.Items.Clear();
				this.ids.Clear();
				foreach (var pair in data) {
					this.ids.Add(pair.Key - 1);
					this.cmbLogo.Items.Add(pair.Key.ToString("000") + " " + pair.Value.Title);
				}
				this.cmbLogo.SelectedIndex = this.ids.IndexOf(this.assign);
			});
		}
		/// <summary>Shows the assigned logo's position.</summary>
		public void SetPosition(Point position)
		{
			this.position = position;
			ShowInfo();
		}
		/// <summary>Shows the assigned logo's key level.</summary>
		public void SetKeyLevel(int level)
		{
			this.keyLevel = level;
			ShowInfo();
		}
		private void ShowInfo()
		{
			this.lblInfo.Text = String.Format("X {0}  Y {1}  Key level {2}", this.position.X, this.position.Y, this.keyLevel);
		}
		private void Set(Action action)
		{
			this.setting = true;
			try {
				action();
			} finally {
				this.setting = false;
			}
		}
	}
}
