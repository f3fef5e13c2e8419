' Lets the user match the attribute fields of a cell or flux layer in the ArcMap focus map to the
' field roles held by the frmSingletonSBAS instance. On load the form fills cmbCell and cmbFlux
' with layers that pass Check_IsCellLayer or Check_IsFluxLayer. Choosing a layer enables the role
' combos and calls PopulateFields, which lists that layer's fields and preselects those matching
' the singleton's current names. Apply passes every combo's text to WriteAttributeValues. Default
' copies the singleton's names back into the combos.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto

Friend Class frmFieldInterchange
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Taken from GetSingleton when the form is built; it supplies the document and map and holds
    ''' the field names that this form reads and writes.
    ''' </summary>
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton

    Private Sub cmbCell_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCell.SelectedIndexChanged
        'enable all the comboboxes
        If cmbCell.Text <> "" Then
            ' A cell layer needs cmbResidual, while cmbQValue stays as it was. The flux handler
            ' below enables the opposite pair.
            cmbAltID.Enabled = True
            cmbAltName.Enabled = True
            cmbFeatID.Enabled = True
            cmbFeatName.Enabled = True
            cmbResidual.Enabled = True
            cmbSBASFile.Enabled = True
            cmbConfidence.Enabled = True
            ' The combos are enabled before their lists are rebuilt, so they can be used even when
            ' no matching layer is found.
            PopulateFields()
        End If

    End Sub

    Private Sub cmbFlux_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFlux.SelectedIndexChanged
        'enable all the comboboxes
        If cmbFlux.Text <> "" Then
            cmbAltID.Enabled = True
            cmbAltName.Enabled = True
            cmbFeatID.Enabled = True
            cmbFeatName.Enabled = True
            cmbQValue.Enabled = True
            cmbSBASFile.Enabled = True
            cmbConfidence.Enabled = True
            PopulateFields()
        End If
    End Sub

    ''' <summary>
    ''' Walks the top-level layers and one level inside group layers. It fills the seven cell-role
    ''' combos from the layer named in cmbCell, or cmbQValue from the layer named in cmbFlux.
    ''' </summary>
    Public Sub PopulateFields()
        Dim intFeatLayer As Short

        'check whether a field exists in the combobox
        Dim FeatIndex, FieldIndex As Short
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pCompositeLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = singletonSBAS.Doc
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap

        'search all layers to find those that are of type feature layer
        For intFeatLayer = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(intFeatLayer)
            'identify layers that are grouping layers
            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pLayer
                pCompositeLayer = pGroupLayer
                'search for and identify feature layers within the grouping layer
                For FeatIndex = 0 To pCompositeLayer.Count - 1
                    pLayer = pCompositeLayer.Layer(FeatIndex)
                    pFeatLayer = TryCast(pLayer, ESRI.ArcGIS.Carto.IFeatureLayer)
                    ' The loop stops at the first child whose name matches either selected layer,
                    ' leaving pLayer and pFeatLayer on it. If no child matches, both end on the
                    ' last child, whose name then fails the tests below.
                    If pLayer.Name = cmbCell.Text Or pLayer.Name = cmbFlux.Text Then Exit For
                Next
            Else
                ' TryCast yields Nothing for layers that are not feature layers, so the block
                ' below is skipped for them.
                pFeatLayer = TryCast(pLayer, ESRI.ArcGIS.Carto.IFeatureLayer)
            End If
            'if the layer is a feature layer
            If Not pFeatLayer Is Nothing Then
                Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatLayer.FeatureClass
                Dim pTable As ESRI.ArcGIS.Geodatabase.ITable

                pTable = pFeatClass
                'if the feature layer is the selected cell layer from the combobox
                'if the feature layer is the selected flux layer from the combobox
                If pLayer.Name = cmbCell.Text Then
                    ' The lists are cleared before refilling, so choosing another cell layer
                    ' replaces the old field names instead of adding to them.
                    cmbAltName.Items.Clear()
                    cmbAltID.Items.Clear()
                    cmbFeatID.Items.Clear()
                    cmbFeatName.Items.Clear()
                    cmbConfidence.Items.Clear()
                    cmbResidual.Items.Clear()
                    cmbSBASFile.Items.Clear()
                    For FieldIndex = 0 To pTable.Fields.FieldCount - 1
                        cmbAltName.Items.Add(pTable.Fields.Field(FieldIndex).Name)
                        cmbAltID.Items.Add(pTable.Fields.Field(FieldIndex).Name)
                        cmbFeatID.Items.Add(pTable.Fields.Field(FieldIndex).Name)
                        cmbFeatName.Items.Add(pTable.Fields.Field(FieldIndex).Name)
                        cmbConfidence.Items.Add(pTable.Fields.Field(FieldIndex).Name)
                        cmbResidual.Items.Add(pTable.Fields.Field(FieldIndex).Name)
                        cmbSBASFile.Items.Add(pTable.Fields.Field(FieldIndex).Name)
                        'check it the value currently exists
                        If pTable.Fields.Field(FieldIndex).Name = singletonSBAS.AltNameFld Then
                            cmbAltName.Text = pTable.Fields.Field(FieldIndex).Name
                        ElseIf pTable.Fields.Field(FieldIndex).Name = singletonSBAS.AltIDFld Then
                            cmbAltID.Text = pTable.Fields.Field(FieldIndex).Name
                        ElseIf pTable.Fields.Field(FieldIndex).Name = singletonSBAS.IDFld Then
                            cmbFeatID.Text = pTable.Fields.Field(FieldIndex).Name
                        ElseIf pTable.Fields.Field(FieldIndex).Name = singletonSBAS.NameFld Then
                            cmbFeatName.Text = pTable.Fields.Field(FieldIndex).Name
                        ElseIf pTable.Fields.Field(FieldIndex).Name = singletonSBAS.ConfidenceFld Then
                            cmbConfidence.Text = pTable.Fields.Field(FieldIndex).Name
                        ElseIf pTable.Fields.Field(FieldIndex).Name = singletonSBAS.ResidualFld Then
                            cmbResidual.Text = pTable.Fields.Field(FieldIndex).Name
                        ElseIf pTable.Fields.Field(FieldIndex).Name = singletonSBAS.SBASFld Then
                            cmbSBASFile.Text = singletonSBAS.SBASFld
                        End If
                    Next
                ElseIf pLayer.Name = cmbFlux.Text Then
                    cmbQValue.Items.Clear()
                    For FieldIndex = 0 To pTable.Fields.FieldCount - 1
                        If pTable.Fields.Field(FieldIndex).Name = singletonSBAS.QValFld Then
                            ' The text is set before the item is added; the combo accepts it
                            ' either way, since Text is not limited to the item list.
                            cmbQValue.Text = singletonSBAS.QValFld
                        End If
                        cmbQValue.Items.Add(pTable.Fields.Field(FieldIndex).Name)
                    Next
                End If
                ' The sentinel lets the SBAS file, alternate name, alternate ID and confidence
                ' roles be marked as absent from the layer.
                cmbSBASFile.Items.Add("-No Field Exists-")
                cmbAltName.Items.Add("-No Field Exists-")
                cmbAltID.Items.Add("-No Field Exists-")
                cmbConfidence.Items.Add("-No Field Exists-")
            End If
        Next intFeatLayer
    End Sub

    Private Sub cmbSBASFile_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSBASFile.SelectedIndexChanged
        ' Only the sentinel is written to the singleton at once; every other choice reaches it
        ' only through Apply.
        If cmbSBASFile.Text = "-No Field Exists-" Then
            singletonSBAS.SBASFld = "-No Field Exists-"
        End If
    End Sub

    ''' <summary>
    ''' All eight combo texts are passed, including any typed text that is not in the lists. Both
    ''' cell and flux roles are sent, even if only one layer was chosen.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click
        'write the fields filled in the forms to the variables
        singletonSBAS.WriteAttributeValues(cmbAltName.Text, cmbAltID.Text, _
                                            cmbFeatID.Text, cmbFeatName.Text, _
                                            cmbConfidence.Text, cmbResidual.Text, _
                                            cmbSBASFile.Text, cmbQValue.Text)

        Me.Hide()

        Me.Close()
    End Sub

    ''' <summary>
    ''' The combo lists are left as they are; only the displayed texts are reset from the singleton.
    ''' </summary>
    Private Sub cmdDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefault.Click

        'bring back the defaults
        cmbAltName.Text = singletonSBAS.AltNameFld
        cmbAltID.Text = singletonSBAS.AltIDFld
        cmbFeatID.Text = singletonSBAS.IDFld
        cmbFeatName.Text = singletonSBAS.NameFld
        cmbConfidence.Text = singletonSBAS.ConfidenceFld
        cmbResidual.Text = singletonSBAS.ResidualFld
        cmbSBASFile.Text = singletonSBAS.SBASFld
        cmbQValue.Text = singletonSBAS.QValFld

    End Sub

    ''' <summary>
    ''' InitDefaultFeatureClassAttributes and SetAppHooksViaAppROT run before singletonSBAS.Doc and
    ''' Map are read below.
    ''' </summary>
    Private Sub frmFieldInterchange_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'put default values in
        singletonSBAS.InitDefaultFeatureClassAttributes()

        ' Set the appHooks
        singletonSBAS.SetAppHooksViaAppROT()

        ' Add all Cell and Flux layers to Combo Box
        Dim intFeatLayer As Short
        Dim L As Short
        Dim pGroupLayer As ESRI.ArcGIS.Carto.IGroupLayer
        Dim pCompositeLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = singletonSBAS.Doc
        Dim pMap As ESRI.ArcGIS.Carto.IMap = singletonSBAS.Map

        ' Set all layers in the MXD behind the SBAS window to a variable
        For intFeatLayer = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(intFeatLayer)
            ' Check if these are grouping layers
            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                pGroupLayer = pLayer
                pCompositeLayer = pGroupLayer
                ' Search for and identify Layers
                For L = 0 To pCompositeLayer.Count - 1
                    pLayer = pCompositeLayer.Layer(L)
                    ' Add only the layers that are Fluxes or Cells to the combo box
                    If Check_IsFluxLayer(intFeatLayer, True, L) Then
                        cmbFlux.Items.Add(pLayer.Name)
                    ElseIf Check_IsCellLayer(intFeatLayer, True, L) Then
                        cmbCell.Items.Add(pLayer.Name)
                    End If
                Next L
            Else
                ' Add only the layers that are Fluxes or Cells to the combo box
                If Check_IsFluxLayer(intFeatLayer, False, 0) Then
                    cmbFlux.Items.Add(pLayer.Name)
                ElseIf Check_IsCellLayer(intFeatLayer, False, 0) Then
                    cmbCell.Items.Add(pLayer.Name)
                End If
            End If
        Next intFeatLayer

        ' Set the chosen attribute values as the default values
        If singletonSBAS.UseAttribDefaults = "CUSTOM" Then
            cmbAltName.Text = singletonSBAS.AltNameFld
            cmbAltID.Text = singletonSBAS.AltIDFld
            cmbFeatID.Text = singletonSBAS.IDFld
            cmbFeatName.Text = singletonSBAS.NameFld
            cmbConfidence.Text = singletonSBAS.ConfidenceFld
            cmbResidual.Text = singletonSBAS.ResidualFld
            cmbSBASFile.Text = singletonSBAS.SBASFld
            cmbQValue.Text = singletonSBAS.QValFld
        End If


    End Sub
End Class
