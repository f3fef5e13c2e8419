/*
 * Hosts AxSBAS2001Ctrl the way the singleton form's setup code does, then calls through the
 * wrapper. A wrapper that was never sited on a form throws. On a form, calls reach the engine, and
 * confirming a cell dialog raises FormCellPropsApplied on the wrapper.
 */
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using AxSBAS2001;
using Xunit;

public class AxSBAS2001CtrlTests
{
    // Built the way frmSingletonSBAS.InitializeComponent builds it.
    static AxSBAS2001Ctrl HostOnForm(Form form)
    {
        var sbas = new AxSBAS2001Ctrl();
        ((ISupportInitialize)sbas).BeginInit();
        form.SuspendLayout();
        sbas.Name = "SBAS";
        form.Controls.Add(sbas);
        ((ISupportInitialize)sbas).EndInit();
        form.ResumeLayout(false);
        return sbas;
    }

    [Fact]
    public void CallWithoutAttachedControlThrowsInvalidActiveXState()
    {
        using (var sbas = new AxSBAS2001Ctrl())
        {
            // The wrapper was never added to a form or initialized, so the call fails with
            // InvalidActiveXStateException.
            Assert.Throws<AxHost.InvalidActiveXStateException>(() => sbas.GetNumberAlternatives());
        }
    }

    [Fact]
    public void FormLikeSingletonGetsWorkingEngine()
    {
        using (var form = new Form())
        {
            var sbas = HostOnForm(form);
            sbas.QUnitsofMeasurement = 1;
            bool ok = false;
            string id = sbas.CreateAlternative("Alt", ref ok);

            Assert.True(ok);
            Assert.Equal(1, sbas.QUnitsofMeasurement);
            Assert.Equal(id, sbas.GetAlternative(id).Id);
        }
    }

    [Fact]
    public void CellDialogOkRaisesFormCellPropsAppliedOnWrapper()
    {
        using (var form = new Form())
        {
            var sbas = HostOnForm(form);
            bool ok = false;
            var alt = sbas.SetCurrentAlternative(sbas.CreateAlternative("Alt", ref ok));
            string cellId = alt.CreateCell("C1", ref ok);
            string applied = null;
            sbas.FormCellPropsApplied += (s, e) => applied = e.cellId;
            // EditCellProps blocks inside a modal dialog, and that dialog's message loop still
            // fires this WinForms timer. The timer finds the dialog by its form name, puts 5 in
            // the placement box and clicks the accept button.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                var dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Name == "frmCellProps");
                if (dialog == null) return;
                timer.Stop();
                dialog.Controls["txtPlacement"].Text = "5";
                ((Button)dialog.AcceptButton).PerformClick();
            };
            timer.Start();
            short status = 0;
            sbas.EditCellProps(cellId, ref status);

            // Status is 1 only when the dialog was confirmed.
            Assert.Equal(1, status);
            Assert.Equal(cellId, applied);
            // The new cell has no fluxes, dv is 0 and removal is 0, so the residual is 0 − 0 − 0 +
            // 5 − 0 = 5.
            Assert.Equal(5.0, alt.GetCell(cellId).Residual);
        }
    }
}
