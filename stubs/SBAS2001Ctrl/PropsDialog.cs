// Stand-in for the engine control's property dialogs: a small modal form with one named TextBox
// a value, and OK (btnOK, AcceptButton) / Cancel (btnCancel, CancelButton). Values use '.' as decimal point.
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace SBAS2001Ctrl {
	internal static class PropsDialog {
		static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

		// Returns the values typed on OK, null on Cancel. OK stays open while a box holds no number.
		internal static double[] Ask(string name, string title, params (string box, string caption, double value)[] fields) {
			int y = 10 + 30 * fields.Length;
			var form = new Form { Name = name, Text = title, FormBorderStyle = FormBorderStyle.FixedDialog, MaximizeBox = false,
				MinimizeBox = false, ShowInTaskbar = false, StartPosition = FormStartPosition.CenterScreen, ClientSize = new Size(260, y + 35) };
			var boxes = new TextBox[fields.Length];
			for (int i = 0; i < fields.Length; i++) {
				form.Controls.Add(new Label { Text = fields[i].caption, Location = new Point(10, 13 + 30 * i), AutoSize = true });
				boxes[i] = new TextBox { Name = fields[i].box, Text = fields[i].value.ToString("R", Inv), Location = new Point(110, 10 + 30 * i), Width = 140 };
				form.Controls.Add(boxes[i]);
			}
			var ok = new Button { Name = "btnOK", Text = "OK", Location = new Point(90, y) };
			var cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(175, y) };
			var result = new double[fields.Length];
			ok.Click += (s, e) => {
				for (int i = 0; i < boxes.Length; i++)
					if (!double.TryParse(boxes[i].Text, NumberStyles.Float, Inv, out result[i])) { boxes[i].Focus(); return; }
				form.DialogResult = DialogResult.OK;
			};
			form.Controls.AddRange(new Control[] { ok, cancel });
			form.AcceptButton = ok;
			form.CancelButton = cancel;
			using (form) return form.ShowDialog() == DialogResult.OK ? result : null;
		}
	}
}
