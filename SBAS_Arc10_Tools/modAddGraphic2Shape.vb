' Copies selected map graphics into a feature layer as new features inside an ArcMap edit session.
' StartEditing opens a session on the layer's workspace and keeps the editor in module state.
' AddGraphic2CurrentLayer turns each selected graphic of matching geometry type into a feature,
' and StopEditing ends the session with edits saved. AddGraphic2CurrentLayer's error handler uses
' the editor that StartEditing stored in the module fields, so StartEditing has to run first.
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor

Module modAddGraphic2Shape

   Dim pID As New UID

   Dim pAppROT As AppROT
   Dim pApp As IApplication
   Dim pDoc As IMxDocument
   Dim pMap As IMap
   Dim pFeatLayer As IFeatureLayer
   Dim pEditor As IEditor

    'for the status bar
    Dim LayerCount As Short
   Dim pLayer As ILayer
   Dim pFeatureLayer As IFeatureLayer
   Dim pFeatClass As IFeatureClass
   Dim pDataset As IDataset
   Dim pWorkspace As IWorkspace
   Dim frmLoad As Boolean
   Dim pTable As ITable
   Dim pRow As IRow
   Dim pCursor As ICursor

   Dim strAltID As String
   Dim strAltName As String
   Dim iFld As Short
   Dim iFld2 As Short

   'Create a reference to the form
   Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()

   ''' <summary>
   ''' Runs ArcMap's select-all command so that every graphic joins the selection. If the command is
   ''' not on the standard toolbar, nothing happens. Errors go to ErrorHandling.WriteErrorMsg.
   ''' </summary>
   Public Sub SelectAll()
      On Error GoTo Err
      Dim pSelCmdItem As ESRI.ArcGIS.Framework.ICommandItem
      Dim pSelUID As New UID

      pSelUID.Value = "esriControls.ControlsSelectAllCommand"
      pSelCmdItem = GetCommandOnToolbar(singletonSBAS.App, "esriArcMapUIStandardToolbar", pSelUID.Value)

      If Not IsNothing(pSelCmdItem) Then
         pSelCmdItem.Execute()
      End If
      Exit Sub
Err:
      Call ErrorHandling.WriteErrorMsg(Err.Number.ToString(), Err.Description, "SelectAll")
   End Sub

   ''' <summary>
   ''' Looks up the toolbar by its identifier among the document's command bars, then looks up the
   ''' command inside it. Returns Nothing when the toolbar is absent or the item found is not a
   ''' toolbar.
   ''' </summary>
   Private Function GetCommandOnToolbar(ByVal application As IApplication, _
   ByVal toolbarName As String, ByVal commandName As String) As ICommandItem
      Dim pCommandBars As ICommandBars = application.Document.CommandBars
      Dim pToolbarID As New UID
      pToolbarID.Value = toolbarName
      Dim pBar As ICommandItem = pCommandBars.Find(pToolbarID, False, False)

      If Not pBar Is Nothing AndAlso pBar.Type = esriCommandTypes.esriCmdTypeToolbar Then
         Dim pToolbar As ICommandBar = pBar
         Dim pCmdID As New UID
         pCmdID.Value = commandName

         Return pToolbar.Find(pCmdID)
      End If

      Return Nothing
   End Function

   Public Sub StartEditing(ByRef pLayer As ILayer)
      On Error GoTo Err

      'Get a reference to the document's map
      pApp = singletonSBAS.App
      pDoc = pApp.Document
      pMap = pDoc.FocusMap

      Dim gUID As New UID
      Dim lUID As New UID
      Dim pData As IDataset
      gUID.Value = "esriEditor.Editor"
      lUID.Value = "esriEditor.SketchTool"
      pEditor = pApp.FindExtensionByCLSID(gUID)

      ' An open session is kept as it is, even one on another workspace; the layer's workspace is
      ' opened only when nothing is being edited.
      If pEditor.EditState = esriEditState.esriStateEditing Then
         Exit Sub
      End If

      pFeatLayer = pLayer
      pData = pFeatLayer.FeatureClass
      pEditor.StartEditing(pData.Workspace)
      Exit Sub

Err:
      Call ErrorHandling.WriteErrorMsg(Err.Number.ToString(), Err.Description, "StartEditing")
   End Sub

   ''' <summary>
   ''' With no layer passed, the focus map's first layer is used and must be a feature layer. A
   ''' graphic becomes a feature only when its geometry type equals the class shape type; for
   ''' example, a polygon graphic is skipped for a point layer. The selection is read once, after
   ''' the optional select-all.
   ''' </summary>
   Public Sub AddGraphic2CurrentLayer(ByRef bolSelectAllGraphic As Boolean, _
    Optional ByRef theSelectedFLayer As IFeatureLayer = Nothing)
      On Error GoTo Err

      'Get a reference to the document's map
      pApp = singletonSBAS.App
      pDoc = pApp.Document
      pMap = pDoc.FocusMap

      If theSelectedFLayer Is Nothing Then
         'Get first layer the user has
         pLayer = pMap.Layer(0)
         pFeatLayer = pLayer
      Else
         pFeatLayer = theSelectedFLayer
      End If

      If bolSelectAllGraphic = True Then
         'Select all graphics on the map
        Call SelectAll()
      End If

      Dim pAV As IActiveView = pMap
      Dim pGraphicsContainer As IGraphicsContainer = pAV.GraphicsContainer
      Dim pGraphicsContainerSelect As IGraphicsContainerSelect = pGraphicsContainer
      Dim pEnumElement As IEnumElement = pGraphicsContainerSelect.SelectedElements

      'Loop through each graphic
      pEnumElement.Reset()
      Dim pElem As IElement = pEnumElement.Next()

      Dim pFeature As IFeature
      Dim pGeom As IGeometry
      Dim FldIndex As Integer
      Dim pGeomDef As IGeometryDef

      While Not pElem Is Nothing
         pGeom = pElem.Geometry
         If pGeom.GeometryType = pFeatLayer.FeatureClass.ShapeType Then
            pFeature = pFeatLayer.FeatureClass.CreateFeature
            FldIndex = pFeatLayer.FeatureClass.FindField(pFeatLayer.FeatureClass.ShapeFieldName)
            pGeomDef = pFeatLayer.FeatureClass.Fields.Field(FldIndex).GeometryDef
            pFeature.Shape = pGeom
            pFeature.Store()
         End If
         pElem = pEnumElement.Next()
      End While

      'Refresh On Screen
      pDoc.ActiveView.Refresh()
      Exit Sub

' Any failing statement aborts the current edit operation, then execution continues with the
' statement after the one that failed, so one bad graphic does not stop the rest.
Err:
      Call pEditor.AbortOperation()
      Resume Next
   End Sub

   ''' <summary>
   ''' Finds ArcMap through the running object table instead of the shared form, and uses its own
   ''' local editor variable. When a session is open, it records an operation named Add Graphics and
   ''' ends the session with edits saved; otherwise it returns without doing anything.
   ''' </summary>
   Public Sub StopEditing()
      On Error GoTo Err
      Dim z As Short
      Dim pID As UID
      Dim lUID As UID
      Dim pEditor As IEditor

      'Get application
      pAppROT = New AppROT
      For z = 0 To pAppROT.Count - 1
         If TypeOf (pAppROT.Item(z)) Is IMxApplication Then
            pApp = pAppROT(z)
            Exit For
         End If
      Next

      'Get a reference to the document's map
      pDoc = pApp.Document
      pMap = pDoc.FocusMap

      'Get a reference to the Editor Extension
      pID = New UID
      lUID = New UID
      pID.Value = "esriEditor.Editor"
      pEditor = pApp.FindExtensionByCLSID(pID)

      If pEditor.EditState = esriEditState.esriStateEditing Then
         pEditor.StartOperation()
         pEditor.StopOperation("Add Graphics")
         pEditor.StopEditing(True)
      Else
         Exit Sub
      End If
      Exit Sub

' One specific error code is passed over silently; any other code is shown in a message box.
Err:
      If Err.Number <> -2147467259 Then
         MsgBox(Err.Number.ToString + "  " + Err.Description + " StopEditing")
      End If

   End Sub
End Module
