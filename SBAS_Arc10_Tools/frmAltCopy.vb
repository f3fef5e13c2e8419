#Region "Imported Namespaces"
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
#End Region

Friend Class frmAltCopy
	Inherits System.Windows.Forms.Form
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton 'Obtain the singleton instance of the SBAS form
	
	''' <summary>
	''' Creates a new alternative, copies the selected alternative's cell and flux layers to new
	''' shapefiles, groups them under the new alternative and registers every feature with it.
	''' </summary>
	Private Sub btnCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCopy.Click
		Dim CopyCount As Short
		Dim strSplit() As String
		Dim idx As Short
		Dim lyrIdx As Integer
		Dim lyrCount As Short
		Dim pCompositeLayer As ICompositeLayer
		Dim pMxDocument As IMxDocument
        Dim srcDS As IDataset
        Dim srcDSName As IDatasetName
		Dim pFeatureClass As IFeatureClass
		Dim pFeatureCursor As IFeatureCursor
		Dim pFeatureLayer As IFeatureLayer
		Dim pFeature As IFeature
		Dim pGroupLayer As IGroupLayer
		Dim pLayer As ILayer = Nothing
		Dim pMap As ESRI.ArcGIS.Carto.IMap
		Dim pChildLayer As ILayer
		Dim AltName, strAltID, strAltName, copiedShape, CellID, strFeatName, Copyloc As String
		Dim pAlternative As SBAS2001.Alternative = Nothing
		CellID = String.Empty
		strFeatName = String.Empty
		
		pMxDocument = singletonSBAS.Doc
		pMap = pMxDocument.FocusMap 'Set the focus map as the first dataframe
						
		'Create an instance of class Alternative to store the data:
		pAlternative = CreateAlternative() 'modAlternatives
		' CreateAlternative returns Nothing when no alternative was made; then nothing is copied.
		If pAlternative Is Nothing = False Then ' Do not copy layers if the alternative has not been created yet.
			strAltName = pAlternative.Label
			strAltID = pAlternative.Id
			For lyrCount = 0 To (pMap.LayerCount - 1) 'Loop through each map layer and find the requested layer
				If CopyCount <> 0 Then 'If this is not the first layer added - get the additional layer to be added
					' Each copy is added at the top of the map and shifts the original layers down
					' by one, so the index is offset by the number of copies made so far.
					lyrIdx = CopyCount + lyrCount
				Else
					lyrIdx = lyrCount 'Add the first requested layer
				End If
				' Only two layers are copied, the cell layer and the flux layer; later passes do
				' nothing.
				If CopyCount < 2 Then
					pLayer = Nothing
					If TypeOf pMap.Layer(lyrIdx) Is ESRI.ArcGIS.Carto.IGroupLayer Then
						pGroupLayer = pMap.Layer(lyrIdx)
						pCompositeLayer = pGroupLayer
						For idx = 0 To (pCompositeLayer.Count - 1)
							pChildLayer = pCompositeLayer.Layer(idx)
							If (pChildLayer.Name = tbCellLayer.Text) Or (pChildLayer.Name = tbFluxLayer.Text) Then
								pLayer = pChildLayer
								Exit For
							End If
						Next
					Else
						If pMap.Layer(lyrIdx).Name = tbCellLayer.Text Or pMap.Layer(lyrIdx).Name = tbFluxLayer.Text Then pLayer = pMap.Layer(lyrIdx)
					End If
					If pLayer Is Nothing = False Then ' Do not copy if the layer has not been found yet.
						pFeatureLayer = pLayer
						If InStr(1, pFeatureLayer.Name.ToString, "(", CompareMethod.Binary) = 0 Then
							AltName = pFeatureLayer.Name.ToString
						Else
							' A name such as "Cells (Base)" splits to "Base)", and dropping the
							' last character gives "Base".
							strSplit = Split(pLayer.Name, "(")
							AltName = strSplit(1)
							AltName = Strings.Left(AltName, Len(AltName) - 1)
						End If
						pFeatureClass = pFeatureLayer.FeatureClass
						srcDS = pFeatureClass
						' The copy goes into the same workspace folder, e.g. dataset "cells"
						' becomes "cells_copy.shp".
						copiedShape = srcDS.Name & "_copy.shp"
						srcDSName = srcDS.FullName
						Copyloc = srcDS.Workspace.PathName
						'Export the features of the selected layer to a new shapefile
						ExportFeatures(srcDSName, Copyloc, copiedShape)
						'This function adds the new instance of the layer to the map.
						modAddShape2Map.AddShape2Map(Copyloc, copiedShape)
						CopyCount = CopyCount + 1
						' The copy is taken as the first map layer, so this relies on AddShape2Map
						' having inserted the new layer at index 0.
						pLayer = pMap.Layer(0)
						pLayer.Name = pLayer.Name & " (" & AltName & ")"
						'Add New Group Layer and add the copied layer to the dataframe
						Add2GroupLayer(strAltName, pLayer)
						pFeatureLayer = pLayer
						pFeatureClass = pFeatureLayer.FeatureClass

						pFeatureCursor = pFeatureClass.Search(Nothing, False)
						'Update all features of the copied layer for the new alternative
						pFeature = pFeatureCursor.NextFeature
						While Not pFeature Is Nothing
							pFeature.Value(GetFieldID(singletonSBAS.SBASFld, pFeatureCursor)) = "" 'Clear out the SBAS Indicator field
							pFeature.Value(GetFieldID(singletonSBAS.AltNameFld, pFeatureCursor)) = strAltName
							pFeature.Value(GetFieldID(singletonSBAS.AltIDFld, pFeatureCursor)) = strAltID
							strFeatName = pFeature.Value(GetFieldID(singletonSBAS.NameFld, pFeatureCursor))

							' Fall back to the NameFldPC field when NameFld holds an empty name.
							If strFeatName = "" Then strFeatName = pFeature.Value(GetFieldID(singletonSBAS.NameFldPC, pFeatureCursor))
							' The layer kind comes from a case-sensitive "Cell" or "Flux" in the
							' layer name; a layer with neither only gets its alternative and ID
							' fields reset.
							If InStr(pLayer.Name, "Cell", CompareMethod.Binary) Then
								pFeature.Value(GetFieldID(singletonSBAS.ResidualFld, pFeatureCursor)) = 0 'Residual field
								pFeature.Value(GetFieldID(singletonSBAS.ConfidenceFld, pFeatureCursor)) = ""
								CellID = pAlternative.CreateCell(strFeatName, True) 'Add Cell
								' Each new cell gets one placement and one removal.
								pAlternative.GetCell(CellID).AddPlacement()
								pAlternative.GetCell(CellID).AddRemoval()
								ApplyCellLegend(pLayer)
							ElseIf InStr(pLayer.Name, "Flux", CompareMethod.Binary) Then

								pFeature.Value(GetFieldID(singletonSBAS.QValFld, pFeatureCursor)) = 0 'Q Value field
								CellID = pAlternative.CreateFlux(strFeatName, True) 'Add Flux
								ArrowAtEnd(pFeatureLayer)
							End If
							'Set the ID field to the new cell or flux
							Try
								pFeature.Value(GetFieldID(singletonSBAS.IDFld, pFeatureCursor)) = CellID 'SBAS ID
							Catch ex As Exception
								ErrorHandling.WriteErrorMsg(Err.Number, Err.Description, "Feature.value() set error")
							End Try
							pFeature.Store()
							pFeature = pFeatureCursor.NextFeature
						End While
					End If
				End If
			Next 'Next layer in the Table of Contents
        Else
            MsgBox("You must create a new instance of an alternative to use this function.", MsgBoxStyle.Critical, "Create Alternative")
        End If
        ' The form is closed whether or not anything was copied.
        Me.Hide()
		Me.Close()
	End Sub
	
	''' <summary>
	''' Fills the cell and flux layer names for the chosen alternative by checking SBAS layers at
	''' the top level and inside group layers.
	''' </summary>
	Private Sub cmbAlts_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAlts.SelectedIndexChanged
		' Any error is logged and ends the handler, leaving the text boxes as far as they were
		' filled.
		On Error GoTo Errorhandler
        Dim fldID As Short
		Dim pCursor As IFeatureCursor
        Dim idx, layerIdx, SBASCount As Short 'The variables layerIdx and idx are used to view all layers. SBASCount counts the SBAS layers found
		Dim bolGrouplayer As Boolean
		Dim pCompositeLayer As ICompositeLayer
		Dim pLayer As ILayer = Nothing
		Dim pFeatureLayer As IFeatureLayer
		Dim pFeature As IFeature
		Dim pGrpLayer As IGroupLayer
		Dim pChildLayer As ILayer
		Dim strLayerName As String
		Dim pMap As ESRI.ArcGIS.Carto.IMap
		
		Dim strLayerType As String = ""
		
		' With no alternative chosen, the Copy button stays disabled.
		If cmbAlts.Text = "" Then Exit Sub 'If the cmbAlts box is empty, then exit the subroutine.
		btnCopy.Enabled = True
        pMap = GetpMap() 'Initialize the pMap object
		
		For layerIdx = 0 To (pMap.LayerCount - 1)
			If TypeOf pMap.Layer((layerIdx)) Is ESRI.ArcGIS.Carto.IGroupLayer Then 'Check if a layer is a group layer or not.
				pGrpLayer = pMap.Layer((layerIdx))
				pCompositeLayer = pGrpLayer 'Convert the group layer into a composite layer
				For idx = 0 To (pCompositeLayer.Count - 1)
					pChildLayer = pCompositeLayer.Layer((idx))
                    bolGrouplayer = True
                    If modCheckValues.Check_IsSBASLayer(layerIdx, bolGrouplayer, idx) And InStr(pMap.Layer(layerIdx).Name, "Macro") = 0 Then 'Check if the layer is an SBAS Layer
							
						pLayer = pChildLayer
                        bolGrouplayer = True
                        strLayerType = GetSBASLayerType(layerIdx, bolGrouplayer, idx)
                        If pLayer Is Nothing = False Then ' Do not generate alternative name string if the layer has not been created yet.
                            strLayerName = pLayer.Name
                            pFeatureLayer = pLayer
                            pCursor = pFeatureLayer.Search(Nothing, True)
                            pFeature = pCursor.NextFeature

                            fldID = pCursor.FindField(singletonSBAS.AltNameFld)
                            ' A layer is matched to the alternative by its first feature only; an
                            ' empty layer makes NextFeature return Nothing and this raises an
                            ' error.
                            If pFeature.Value(fldID) = cmbAlts.Text Then
                                If strLayerType = "cell" Then
                                    tbCellLayer.Text = strLayerName
                                ElseIf strLayerType = "flux" Then
                                    tbFluxLayer.Text = strLayerName
                                End If
                            End If
							
                            SBASCount = SBASCount + 1
                        End If
                    End If
                Next 'Check next layer within the group layer if applicable.
            Else
                bolGrouplayer = False
                If modCheckValues.Check_IsSBASLayer(layerIdx, bolGrouplayer, 0) And InStr(pMap.Layer(layerIdx).Name, "Macro") = 0 Then
                    pLayer = pMap.Layer(layerIdx)
                    bolGrouplayer = False
                    strLayerType = GetSBASLayerType(layerIdx, bolGrouplayer, idx)
                End If
            End If
            If pLayer Is Nothing = False Then ' Do not generate alternative name string if the layer has not been created yet.
                strLayerName = pLayer.Name
                pFeatureLayer = pLayer
                pCursor = pFeatureLayer.Search(Nothing, True)
                pFeature = pCursor.NextFeature

                fldID = pCursor.FindField(singletonSBAS.AltNameFld)
                If pFeature.Value(fldID) = cmbAlts.Text Then
                    If strLayerType = "cell" Then
                        tbCellLayer.Text = strLayerName
                    ElseIf strLayerType = "flux" Then
                        tbFluxLayer.Text = strLayerName
                    End If
                End If

                SBASCount = SBASCount + 1
            End If
        Next 'Check next layer within the pMap subject to the For Loop conditions
		
		' SBASCount counts SBAS layers found, not matches, so zero means no SBAS layers are loaded
		' at all.
		If SBASCount = 0 Then 'If no SBAS layer found inform user through a message
			MsgBox("Sorry, no Alternative can be applied.  Please first load SBAS layers into the Table of Contents.", MsgBoxStyle.Critical, "Layers Needed")
			Me.Hide()
			Exit Sub
		End If
		
		Exit Sub
		
Errorhandler: 
		ErrorHandling.WriteErrorMsg(Err.Number, Err.Description, "cmbAlts/Click")
    End Sub

    Private Sub frmAltCopy_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        singletonSBAS.InitDefaultFeatureClassAttributes()
        'Add options to the combo box
        If singletonSBAS.SBAS.GetNumberAlternatives > 0 Then
            Dim i, intUBound As Integer
            Dim AltName As String
            ' strAltArray is indexed from 0 to its upper bound; names are trimmed before being
            ' listed.
            intUBound = UBound(modAlternatives.strAltArray, 1)
            For i = 0 To intUBound
                AltName = modAlternatives.strAltArray(i).AltName 'Get alternative names for the combo box
                cmbAlts.Items.Add(Trim(AltName))
            Next i
        End If
	End Sub
End Class
