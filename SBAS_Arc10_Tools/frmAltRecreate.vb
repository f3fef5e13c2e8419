' Recreates an SBAS alternative from the features of one map layer. The caller sets FormLayerName,
' and optionally FormAltName, before the form loads. Load resets field names to their defaults,
' prefills the name box and fills the combo from strAltArray. On Recreate, the chosen or new
' alternative becomes current in the shared singleton. Each feature is then stamped with the
' alternative's name and ID, registered as a cell or flux, and given its new ID. The form closes
' before the alternative is auto-saved.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports SBAS2001


Friend Class frmAltRecreate
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Read by Load to prefill the new-name box; it may stay empty.
    ''' </summary>
    Private strFormAltName As String
    ''' <summary>
    ''' The click handler refuses to run while this is empty, because the layer is looked up by this
    ''' name.
    ''' </summary>
    Private strFormLayerName As String

    ''' <summary>
    ''' Holds the SBAS engine and the field-name settings; names reset here persist on the shared
    ''' instance beyond this form.
    ''' </summary>
    Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()

    Public Property FormLayerName() As String
        Get
            Return strFormLayerName
        End Get
        Set(ByVal Value As String)
            strFormLayerName = Value
        End Set
    End Property

    Public Property FormAltName() As String
        Get
            Return strFormAltName
        End Get
        Set(ByVal Value As String)
            strFormAltName = Value
        End Set
    End Property

	
    ''' <summary>
    ''' Validates the chosen name, resolves the alternative ID, then rewrites every feature in the
    ''' layer; any runtime error jumps to ErrHandler, and features already stored keep their edits.
    ''' </summary>
    Private Sub cmdRecreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRecreate.Click
        On Error GoTo ErrHandler
        Dim pFeatClass As IFeatureClass
        Dim pCursor As IFeatureCursor
        Dim pFtrLayer As IFeatureLayer
        Dim pFeature As IFeature
        Dim strNewAlt As String = String.Empty
        Dim strAltID As String
        Dim pNewAlt As Alternative = Nothing
        Dim strCellID As String = String.Empty
        Dim strTmpCellName As String
        Dim blnAltCreated As Boolean

        'Check for input
        If strFormLayerName = "" Then
            MsgBox("An error has occured.  The input feature class was not recognized.", MsgBoxStyle.Critical, "Feature Class Error")
            Exit Sub
        End If

        'Get Layer
        pFtrLayer = GetLayerbyName(strFormLayerName)

        'Check for new or existing
        If optAltNew.Checked = True Then 'Creating a new alt
            If tbNewAlt.Text = "" Then
                MsgBox("You must first enter a name for the Alternative.", MsgBoxStyle.Critical, "Alternative Name")
                Exit Sub
            Else
                strNewAlt = tbNewAlt.Text
            End If
            ' Under the New option a name that CheckDupAlt reports as existing is rejected, and
            ' focus returns to the box so it can be edited.
            Dim bolReturn As Boolean = CheckDupAlt(strNewAlt)
            If bolReturn = True Then
                MsgBox("Alternative Name already exists, please enter a new name.", MsgBoxStyle.Critical, "Name Already Exists")
                tbNewAlt.Focus()
                Exit Sub
            End If
        ElseIf optAltExisting.Checked = True Then 'Using an existing alt
            If cmbAlts.Text = "" Then
                MsgBox("You must first select a name for the Alternative.", MsgBoxStyle.Critical, "Alternative Name")
                Exit Sub
            Else
                strNewAlt = cmbAlts.Text
            End If
        End If

        'Do Recreate
        If strNewAlt <> "" Then
            ' blnAltCreated is never assigned here, so this always passes False.
            If optAltExisting.Checked = True Then strAltID = GetIDofAlt(strNewAlt) Else strAltID = singletonSBAS.SBAS.CreateAlternative(strNewAlt, blnAltCreated)
            ' SetCurrentAlternative returns the Alternative object used for CreateCell and
            ' CreateFlux below, and LoadAltArray records the ID and name pair.
            pNewAlt = singletonSBAS.SBAS.SetCurrentAlternative(strAltID)
            LoadAltArray(strAltID, strNewAlt)
            pFeatClass = pFtrLayer.FeatureClass
            ' A Nothing filter returns all features, and a non-recycling cursor gives each feature
            ' its own object so it can be edited and stored.
            pCursor = pFeatClass.Search(Nothing, False)
            pFeature = pCursor.NextFeature
            Do Until pFeature Is Nothing
                'First check for fields
                Dim intResidFld, intConfFld, intSBASFld, intAltNameFld, intAltIDFld, intNameFld, intQValFld As Short
                ' The configured names are looked up in a fixed order; the first lookup that
                ' returns 0 resets that name to its default literal and skips the rest of the
                ' chain for this feature, so the next feature continues the checks. For example,
                ' if the residual lookup returns 0, ResidualFld becomes "Residual" and Confidence
                ' onward are not checked until the next pass.
                intResidFld = GetFieldID(singletonSBAS.ResidualFld, pCursor)
                If intResidFld = 0 Then
                    singletonSBAS.ResidualFld = "Residual"
                Else
                    intConfFld = GetFieldID(singletonSBAS.ConfidenceFld, pCursor)
                    If intConfFld = 0 Then
                        singletonSBAS.ConfidenceFld = "Confidence"
                    Else
                        intSBASFld = GetFieldID(singletonSBAS.SBASFld, pCursor)
                        If intSBASFld = 0 Then
                            singletonSBAS.SBASFld = "SBAS_File"
                        Else
                            intAltNameFld = GetFieldID(singletonSBAS.AltNameFld, pCursor)
                            If intAltNameFld = 0 Then
                                singletonSBAS.AltNameFld = "Alt_Name"
                            Else
                                intAltIDFld = GetFieldID(singletonSBAS.AltIDFld, pCursor)
                                If intAltIDFld = 0 Then
                                    singletonSBAS.AltIDFld = "Alt_ID"
                                Else
                                    intNameFld = GetFieldID(singletonSBAS.NameFld, pCursor)
                                    If intNameFld = 0 Then
                                        singletonSBAS.NameFld = "Name"
                                    Else
                                        intNameFld = GetFieldID(singletonSBAS.IDFld, pCursor)
                                        If intNameFld = 0 Then
                                            singletonSBAS.IDFld = "Id"
                                        Else
                                            intQValFld = GetFieldID(singletonSBAS.QValFld, pCursor)
                                            If intQValFld = 0 Then
                                                singletonSBAS.QValFld = "QVal"
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Each write looks up its field by the current configured name, so names reset
                ' above take effect here.
                pFeature(GetFieldID(singletonSBAS.SBASFld, pCursor)) = ""
                pFeature(GetFieldID(singletonSBAS.AltNameFld, pCursor)) = strNewAlt
                pFeature(GetFieldID(singletonSBAS.AltIDFld, pCursor)) = strAltID
                ' Concatenating with an empty string turns a Null name into an empty string before
                ' it is passed on as the cell or flux name.
                strTmpCellName = pFeature(GetFieldID(singletonSBAS.NameFld, pCursor)) & ""
                ' Polygons become cells and polylines become fluxes. Features of any other type get
                ' neither.
                If pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPolygon Then
                    pFeature(GetFieldID(singletonSBAS.ResidualFld, pCursor)) = 0
                    pFeature(GetFieldID(singletonSBAS.ConfidenceFld, pCursor)) = ""
                    ' CreateCell returns the new cell's ID, which is then used to add one
                    ' placement and one removal to that cell.
                    strCellID = pNewAlt.CreateCell(strTmpCellName, True)
                    pNewAlt.GetCell(strCellID).AddPlacement()
                    pNewAlt.GetCell(strCellID).AddRemoval()
                ElseIf pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPolyline Then
                    pFeature(GetFieldID(singletonSBAS.QValFld, pCursor)) = 0
                    strCellID = pNewAlt.CreateFlux(strTmpCellName, True)
                End If
                ' strCellID is not reset for each feature, so a feature that is neither polygon
                ' nor polyline receives the ID from the most recent cell or flux, or an empty
                ' string if none exists yet.
                pFeature(GetFieldID(singletonSBAS.IDFld, pCursor)) = strCellID
                ' Store commits this feature's edits before the cursor moves on.
                pFeature.Store()
                pFeature = pCursor.NextFeature

            Loop
        End If

        ' The form is closed before the save; pNewAlt is assigned only when a name was resolved
        ' above.
        Me.Hide()
        Me.Close()

        AutoSaveAlternative(pNewAlt.Id)
        Exit Sub
ErrHandler:
        ' Only this error code is reported as missing fields, and the form then closes. Any other
        ' error is logged under "RecreateAlternative" and the form stays open.
        If Err.Number = -2147467259 Then
            MsgBox("Sorry, the neccessary fields required for SBAS layers does not exist in your feature class." & vbNewLine & "Please add these fields and try again." & vbNewLine & vbNewLine & "An Alternative was NOT recreated for your layer.", MsgBoxStyle.Critical, "Missing Fields")
            pFeature = Nothing
            pFeatClass = Nothing
            pFtrLayer = Nothing
            Me.Hide()
            Me.Close()
            Exit Sub
        Else
            WriteErrorMsg(Err.Number, Err.Description, "RecreateAlternative")
        End If
    End Sub

    ''' <summary>
    ''' Runs before the form is shown, so the properties must already be set for the caption and the
    ''' prefilled name.
    ''' </summary>
    Private Sub frmAltRecreate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        Dim i, UBnd As Integer
        Dim strName As String

        'Reset field names to their defaults
        singletonSBAS.InitDefaultFeatureClassAttributes()

        'Create form caption bar
        Me.Text = "Recreate Alterantive for: " & strFormLayerName

        'Prepopulate the new alternative name with what already exists in the feature class
        If strFormAltName <> "" Then
            strName = strFormAltName
            Me.tbNewAlt.Text = strName

            ' With a prefilled name, Recreate is enabled without the user first choosing an
            ' option.
            Me.cmdRecreate.Enabled = True
        End If

            'Populate the existing alternatives
            If singletonSBAS.SBAS.GetNumberAlternatives > 0 Then
                ' The combo is filled only when the engine reports at least one alternative;
                ' strAltArray is walked from index 0 to its upper bound, and names are trimmed.
                UBnd = UBound(strAltArray)
                For i = 0 To UBnd
                    strName = strAltArray(i).AltName
                    Me.cmbAlts.Items.Add(Trim(strName))
                    Me.cmbAlts.Enabled = True
                    Me.optAltExisting.Enabled = True
                Next
            Else
                ' With no alternatives, the Existing option and its combo stay disabled, so only
                ' New can be chosen.
                Me.optAltExisting.Enabled = False
                Me.cmbAlts.Enabled = False
            End If
4:

        Exit Sub
ErrHandler:
        WriteErrorMsg(Err.Number, Err.Description, "Load Recreate")
    End Sub

    ''' <summary>
    ''' The event fires both when the option is checked and when it is unchecked; the late-bound
    ''' Checked test lets only the checking case move focus and enable Recreate.
    ''' </summary>
    Private Sub optAltExisting_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAltExisting.CheckedChanged
        If eventSender.Checked Then
            If Me.optAltExisting.Checked = True Then
                Me.cmbAlts.Focus()
                Me.cmdRecreate.Enabled = True
            End If
        End If
    End Sub

	
    ''' <summary>
    ''' Mirrors the Existing handler: focus moves to the name box and Recreate is enabled once New
    ''' is checked.
    ''' </summary>
    Private Sub optAltNew_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAltNew.CheckedChanged
        If eventSender.Checked Then
            If Me.optAltNew.Checked = True Then
                Me.tbNewAlt.Focus()
                Me.cmdRecreate.Enabled = True
            End If
        End If
    End Sub

End Class
