' Adds a confidence view of the SBAS cell layer to the map. ShowConfidenceLayer stops if a
' top-level layer already carries the confidence prefix, then finds the cell layer and makes it
' the contents view's context item before running two command-bar commands. Afterwards it finds
' the first layer with the cell layer's name, renames it with the prefix, turns off annotation and
' applies the confidence legend. Application, document and map hooks come from the shared
' singleton form.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcCatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Desktop.AddIns
Imports SBAS_Arc10_Tools.modCommon
Imports SBAS_Arc10_Tools.modLegends

Module modConfidence
  ''' <summary>
  ''' Shared singleton form supplying the application, document and map hooks used below.
  ''' </summary>
  Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()

#Region "Confidence Layer"

  ''' <summary>
  ''' Exactly 11 characters long, so the duplicate check compares the first 11 characters of each
  ''' layer name.
  ''' </summary>
  Private Const CONFIDENCE_LAYER_NAME As String = "Confidence:"

  Public Sub ShowConfidenceLayer()
    ' Any runtime error, including a failed CShort or a Find that returns Nothing, jumps to
    ' critical and is shown in a message box, not raised.
    On Error GoTo critical

    'Set the singleton form objects via the ROT
    singletonSBAS.SetAppHooksViaAppROT()

    Dim pApp As IApplication = singletonSBAS.App
    Dim pDoc As IMxDocument = singletonSBAS.Doc
    Dim pCommandItem As ICommandItem
    Dim pComLay As ICompositeLayer
    Dim pContView As IContentsView
    Dim pGeoFeatLayer As IGeoFeatureLayer
    Dim pGroupLayer As IGroupLayer
    Dim pLayer As ILayer
    Dim pMap As IMap = singletonSBAS.Map
    Dim sCellLayer As String
    Dim messageText As String
    Dim messageCaption As String
    Dim i,k As Integer
    Dim exLayer As ILayer
    Dim layerNum As String
    Dim posDot As Short

    'Check for existing CONFIDENCE_LAYERas it should only be loaded once.
    For i = 0 To pMap.LayerCount - 1
      ' Only top-level layers are checked; for example, "Confidence: Cells" starts with
      ' "Confidence:" and ends the routine.
      If Left(pMap.Layer(i).Name, 11) = CONFIDENCE_LAYER_NAME Then
        messageText = "Confidence Layer already loaded in Table of Contents."
        messageCaption = "Layer Found"
        MsgBox(messageText, MsgBoxStyle.Information, messageCaption)
        Exit Sub
      End If
    Next i

    singletonSBAS.SetDefaultAttributes()
    pContView = pDoc.CurrentContentsView
    Dim pUID As New UID

    'Add in the confidence layer for SBAS
    pLayer = GetSBASCellLayer()
    If pLayer Is Nothing Then
      messageText = "No SBAS Cell layer was found in the table of contents." & vbNewLine & _
                    "Please add in a cell layer and try again."
      messageCaption = "Missing Cell Layer"
      MsgBox(messageText, MsgBoxStyle.Information, messageCaption)
      Exit Sub
    End If

    'the added layer must be the selected cell layer name.
    sCellLayer = pLayer.Name
    ' The ID is either a top-level index or a group index and a sublayer index joined by a dot,
    ' and InStr gives 0 when there is no dot. For example, "3" selects map layer 3, and "2.1"
    ' selects sublayer 1 of group 2.
    posDot = CShort(InStr(GetIDofSelectedLayer(pLayer), "."))
    If posDot = 0 Then
      'selected layer is not located in a group layer.
      Dim layerNum1 As Short = CShort(GetIDofSelectedLayer(pLayer))
      pContView.ContextItem = pMap.Layer(layerNum1)
    Else
      Dim parts() As String = Split(GetIDofSelectedLayer(pLayer), ".")
      Dim gLayerNum As Short = CShort(parts(0))
      Dim subLayerNum As Short = CShort(parts(1))
      ' The top-level layer at that index must be a group layer, or the cast fails and control
      ' jumps to critical.
      pGroupLayer = CType(pMap.Layer(gLayerNum), IGroupLayer)
      pComLay = CType(pGroupLayer, ICompositeLayer)
      exLayer = pComLay.Layer(subLayerNum)
      pContView.ContextItem = exLayer
    End If

    ' Each command is found in the document's command bars by class ID, with a subtype for the
    ' first, and runs while the context item set above is still in place.
    pUID.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}"
    pUID.SubType = 10
    pCommandItem = pApp.Document.CommandBars.Find(pUID, False, False)
    pCommandItem.Execute()

    pUID.Value = "{A33D9407-7ED5-11D0-8D7C-0080C7A4557D}"
    pCommandItem = pApp.Document.CommandBars.Find(pUID, False, False)
    pCommandItem.Execute()

    ' Searches top-level layers and one level inside group layers; only the first layer named like
    ' the cell layer is renamed.
    For i = 0 To pMap.LayerCount - 1
      If TypeOf pMap.Layer(i) Is IGroupLayer Then
        pGroupLayer = CType(pMap.Layer(i), IGroupLayer)
        pComLay = CType(pGroupLayer, ICompositeLayer)
        For k = 0 To pComLay.Count - 1
          exLayer = pComLay.Layer(k)
          If exLayer.Name = sCellLayer Then
            pLayer = exLayer
            pGeoFeatLayer = CType(pLayer, IGeoFeatureLayer)

            'Rename the layer.
            exLayer.Name = CONFIDENCE_LAYER_NAME & sCellLayer
            pGeoFeatLayer.DisplayAnnotation = False
            ' Passes the containing group's top-level index i, not the sublayer index k.
            ApplyConfidenceLegend(CShort(i))
            Exit For
          End If
        Next k
        ' A match in the group ends the outer scan too.
        If pLayer Is exLayer Then Exit For
      ElseIf pMap.Layer(i).Name = sCellLayer Then
        pLayer = pMap.Layer(i)
        pGeoFeatLayer = CType(pLayer, IGeoFeatureLayer)

        'Rename the layer.
        pLayer.Name = "Confidence: " & sCellLayer
        pGeoFeatLayer.DisplayAnnotation = False
        ApplyConfidenceLegend(CShort(i))
        Exit For
      End If
    Next i

    ' Refreshes the table of contents so the new name shows, then redraws the selection phase of
    ' the active view.
    pDoc.UpdateContents()
    pDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
    Exit Sub

critical:
    WriteErrorMsg(CStr(Err.Number), Err.Description, "ShowConfidenceLayer")
  End Sub

#End Region

End Module
