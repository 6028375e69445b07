using System.Drawing;
using System.Windows.Forms;

namespace FenveLia.Products.ZENNETIX {
	/// <summary>
	/// A small window with a progress bar, shown while a logo image is read from the unit.
	/// </summary>
	public class DialogProgress : Form {
		private readonly ProgressBar bar = new ProgressBar();
		public DialogProgress()
		{
			this.Text = "Reading logo";
			this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.ShowInTaskbar = false;
			this.TopMost = true;
			this.ClientSize = new Size(300, 40);
			this.bar.SetBounds(10, 10, 280, 20);
			this.bar.Style = ProgressBarStyle.Continuous;
			this.Controls.Add(this.bar);
		}
		/// <summary>Bytes read so far.</summary>
		public int Value {
			get { return this.bar.Value; }
			set { this.bar.Value = value; }
		}
		/// <summary>Bytes to read.</summary>
		public int Max {
			get { return this.bar.Maximum; }
			set { this.bar.Maximum = value; }
		}
	}
}
