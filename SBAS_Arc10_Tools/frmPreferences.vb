''' <summary>
''' Lets the user choose the engine's units of measurement and uncertainty method from the lists
''' held on the shared singleton form. The constructor turns the engine's current values into list
''' positions by subtracting 1. OK writes the choices back by adding 1, and Cancel closes without
''' changing the engine.
''' </summary>
Friend Class frmPreferences
    Inherits System.Windows.Forms.Form

    Dim singletonSBAS As frmSingletonSBAS
    Sub New()
        MyBase.New()
        singletonSBAS = frmSingletonSBAS.GetSingleton
        InitializeComponent()
        Me.Icon = My.Resources.SetPreferences

        ' The engine's values are 1-based positions in the singleton's lists.
        cmbUnits.Items.AddRange(singletonSBAS.UnitsOfMeasures)
        cmbUncertainty.Items.AddRange(singletonSBAS.UncertaintyMethods)
        ' For example, QUnitsofMeasurement 1 selects index 0, the first entry of UnitsOfMeasures,
        ' "Cubic Meters Per Year".
        cmbUnits.SelectedIndex = singletonSBAS.SBAS.QUnitsofMeasurement - 1
        cmbUncertainty.SelectedIndex = singletonSBAS.SBAS.UncertaintyMethod - 1
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        singletonSBAS.SBAS.QUnitsofMeasurement = cmbUnits.SelectedIndex + 1
        singletonSBAS.SBAS.UncertaintyMethod = cmbUncertainty.SelectedIndex + 1
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
