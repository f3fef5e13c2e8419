Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Friend Class frmAltLoad
    Inherits System.Windows.Forms.Form

    Dim singletonSBAS As frmSingletonSBAS
    <System.Diagnostics.DebuggerNonUserCode()> Sub New()
        MyBase.New()
        singletonSBAS = frmSingletonSBAS.GetSingleton
        InitializeComponent()

    End Sub

    Private Sub btnApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnApply.Click
        On Error GoTo ErrorHandler

        Dim i As Short
        Dim sID As String
        Dim path As String
        Dim MyAlt As SBAS2001.Alternative

        singletonSBAS.InitDefaultFeatureClassAttributes()
        path = tbFile.Text

        Dim mxDoc As IMxDocument = singletonSBAS.Doc
        Dim mymap As IMap = mxDoc.FocusMap 'Get the focus map from the map document

        sID = ReadfromSBDFile(tbFile.Text)

        'Load the alternative from the chosen .sbd file
        singletonSBAS.SBAS.LoadData(tbFile.Text)

        MyAlt = singletonSBAS.SBAS.GetAlternative(sID)
        ' Keeps the label from before the suffixes for the message shown to the user.
        Dim oldName As String = MyAlt.Label
        ' A label already in the list gets a suffix on the old label, so "Base" becomes "Base_1",
        ' then "Base_2". A label still a duplicate after ten passes is renamed by LoadAltArray.
        For i = 1 To 10
            If Not CheckDupAlt(MyAlt.Label) = True Then
                Exit For
            End If
            MyAlt.Label = oldName & "_" & i
        Next

        LoadAltArray(MyAlt.Id, MyAlt.Label)

        'Warn user that the alternative is now added and that he has to save project
        ' so that the change of path location will take effect.
        MsgBox("Alternative, " & oldName & " loaded.  Please save to apply location change.", MsgBoxStyle.Information, "Register Alternative")

        Me.Hide()
        Me.Close()

        Exit Sub

ErrorHandler:
        ' This error code is reported as a missing field attribute and opens the field interchange
        ' form.
        If Err.Number = -2147467261 Then
            MsgBox("Field Attribute for SBAS File Location Not Found." & vbCrLf & "Please set field interchange properties and try again.", MsgBoxStyle.Critical, "Field Not Found")
            Dim xform As New frmFieldInterchange
            xform.Show()
        ElseIf Not Err.Number = 13 Then
            WriteErrorMsg(Err.Number, Err.Description, "frmAltLoad_btnApply_Click")
        End If


    End Sub

    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click

        Dim Filt As String

        'Limits file type to *.sbd
        Filt = "SBAS Files (*.sbd)"
        Filt = Filt & "|*.sbd"
        'Set Filter
        With CommonDialog1Open
            .Filter = Filt
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        End With

        tbFile.Text = CommonDialog1Open.FileName
        btnApply.Enabled = True


    End Sub

    Private Sub frmAltLoad_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        singletonSBAS.InitDefaultFeatureClassAttributes()
        lblAlt.Text = singletonSBAS.ErrorAlt

    End Sub

End Class
