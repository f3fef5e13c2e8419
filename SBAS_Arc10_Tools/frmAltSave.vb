' Lets the user pick an SBAS alternative from those in strAltArray and save it to a .sbd file.
' Load fills the combo and picks a default path. Each selection change and the final save make the
' chosen alternative current on the shared SBAS object, looked up by name through GetIDofAlt. Save
' then passes the path in tbFile and the alternative name to SaveAlternativeFile.
Imports ESRI.ArcGIS.esriSystem

Friend Class frmAltSave
	Inherits System.Windows.Forms.Form
    Private theAlternative As SBAS2001.Alternative
    Dim l As Short
    Dim strFileName As String
    ''' <summary>
    ''' Shared instance returned by GetSingleton; its SBAS object tracks which alternative is
    ''' current.
    ''' </summary>
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton

    Private Sub btnSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSave.Click

        'Get the sbas alt set to be current.
        theAlternative = Me.singletonSBAS.SBAS.SetCurrentAlternative(GetIDofAlt((Me.cmbAlt.Text)))

        SaveAlternativeFile((Me.tbFile.Text), (Me.cmbAlt.Text))

        Me.Close()

    End Sub

    Private Sub cmbAlt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAlt.SelectedIndexChanged
        Dim strAltID As String, strFilePathName As String
        Dim layerID As Short

        'Get the sbas alt set to be current.  Store its id in strAltID.
        Me.theAlternative = Me.singletonSBAS.SBAS.SetCurrentAlternative(GetIDofAlt((Me.cmbAlt.Text)))

        strAltID = theAlternative.Id

        ' The alternative's id leads to its map layer, and from that layer to any file it was
        ' loaded from.
        layerID = GetLayerIDbyAltID(strAltID)
        strFilePathName = SBASFileFromLayer(layerID)

        ' The helper returns the literal "empty" when there is no file, so tbFile keeps its
        ' previous path.
        If (strFilePathName <> "empty") Then
            Me.tbFile.Text = strFilePathName
        End If

        ' Save becomes enabled once an alternative has been chosen.
        Me.btnSave.Enabled = True

    End Sub

    Private Sub cmbCancel_Click()
        Me.Close()
    End Sub

    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        Dim strFilter As String
        strFilter = "SBAS Files (*.sbd)"
        strFilter = (strFilter & "|*.sbd")
        ' FileName is preset to the alternative name; a cancelled dialog leaves tbFile as it was.
        Me.CommonDialog1Save.FileName = Me.cmbAlt.Text
        Me.CommonDialog1Save.Filter = strFilter
        If Me.CommonDialog1Save.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        Me.tbFile.Text = Me.CommonDialog1Save.FileName

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Dim sTitle As String
        sTitle = "Alternative"
        ' The form is hidden first so the warning appears on its own before the form closes.
        Me.Hide()
        MsgBox("Alternative was not saved.  Be sure to save your alternative before exiting ArcMap.", _
                 MsgBoxStyle.Critical, sTitle)
        Me.Close()
    End Sub

    Private Sub frmAltSave_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_frmSaveAlt

        Dim currentAltID, loadedAlt As String
        Dim i As Integer

        singletonSBAS.InitDefaultFeatureClassAttributes()
        loadedAlt = ""
        If AltCount() > 0 Then

            ' Only trimmed names that pass isWord or IsNumeric are listed.
            For i = 0 To UBound(strAltArray)
                loadedAlt = strAltArray(i).AltName
                If isWord(Trim(loadedAlt)) Or IsNumeric(loadedAlt) = True Then
                    Me.cmbAlt.Items.Add(Trim(loadedAlt))
                End If
            Next i

        Else
            MsgBox("No Alternatives have been created or loaded during this SBAS-A Session.", MsgBoxStyle.Critical, "Cannot Load Alternatives")
            Me.Hide()
            Me.Close()
            Exit Sub
        End If

        ' Uses the name from the last array entry the loop read, trimmed.
        Me.cmbAlt.Text = Trim(loadedAlt)

        Me.tbFile.Text = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\Alternative.sbd"

        'Get the SBAS alt that is set to be the current alternative.
        Me.theAlternative = Me.singletonSBAS.SBAS.SetCurrentAlternative(GetIDofAlt(Me.cmbAlt.Text))

EndHere:

        currentAltID = theAlternative.Id
Err_frmSaveAlt_Resume:

        Exit Sub
Err_frmSaveAlt:

        ' Error 9 is subscript out of range; strAltArray becomes one empty entry and execution
        ' resumes at the next statement. Any other error jumps straight to Exit Sub.
        If Err.Number = 9 Then
            ReDim strAltArray(0)
            Resume Next
        End If

        Resume Err_frmSaveAlt_Resume
    End Sub

End Class
