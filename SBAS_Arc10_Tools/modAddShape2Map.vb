' Adds a shapefile from disk to ArcMap's focus map as a new feature layer named after the feature
' class alias. The two subs differ only in how they reach ArcMap: AddShapeFile scans the running
' object table, while AddShape2Map uses the App stored in the shared form. On one particular error
' code both set the shared form's Status flag to False and return quietly. Any other error is
' logged through ErrorHandling.WriteErrorMsg.
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Module modAddShape2Map
   Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()

   ''' <summary>
   ''' strPath is the folder opened as a shapefile workspace, and strFeatClass names the shapefile
   ''' inside it. If no ArcMap is found in the table, pApp stays Nothing and the failure reaches the
   ''' error handler.
   ''' </summary>
   Public Sub AddShapeFile(ByRef strPath As String, ByRef strFeatClass As String)
      On Error GoTo Err
      Dim iApp As Short
      Dim pApp As IApplication = Nothing
      Dim pAppROT As AppROT

      'Get application
      pAppROT = New AppROT
      For iApp = 0 To pAppROT.Count - 1
         If TypeOf (pAppROT.Item(iApp)) Is IMxApplication Then
            pApp = pAppROT(iApp)
            Exit For
         End If
      Next

      'Create a workspace factory object
      Dim pWorkspaceFactory As IWorkspaceFactory
      Dim pFeatureWorkspace As IFeatureWorkspace
      Dim pFeatureLayer As IFeatureLayer
      Dim pFeatureClass As IFeatureClass
      Dim pMap As IMap
      Dim pMxDoc As IMxDocument

      'Use factory to open shapefile workspace
      pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
      pFeatureWorkspace = pWorkspaceFactory.OpenFromFile(strPath, 0)

      'Open feature class
      pFeatureLayer = New FeatureLayer
      pFeatureLayer.FeatureClass = pFeatureWorkspace.OpenFeatureClass(strFeatClass)
      pFeatureLayer.Name = pFeatureLayer.FeatureClass.AliasName
      pFeatureClass = pFeatureLayer.FeatureClass

      'Set map
      pMxDoc = pApp.Document
      pMap = pMxDoc.FocusMap
      pMap.AddLayer(pFeatureLayer)
      Exit Sub

Err:
      If Err.Number = -2147467259 Then
         ' This flag is only cleared here and never set back on success, so a False left by one
         ' failure stays until other code changes it.
         singletonSBAS.Status = False
         Exit Sub
      Else
         Call ErrorHandling.WriteErrorMsg(Err.Number.ToString(), Err.Description, "AddShapeFile")
      End If

   End Sub

   Public Sub AddShape2Map(ByRef strPath As String, ByRef strFeatureClassName As String)
      On Error GoTo Err

      'Get a reference to application object
      Dim pApp As IApplication = Nothing

      'Get application
      pApp = singletonSBAS.App

      'Create a workspace factory object
      Dim pWorkspaceFactory As IWorkspaceFactory
      Dim pFeatureWorkspace As IFeatureWorkspace
      Dim pFeatureLayer As IFeatureLayer
      Dim pFeatureClass As IFeatureClass
      Dim pMap As IMap = Nothing
      Dim pMxDoc As IMxDocument

      'Use factory to open shapefile workspace
      pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
      pFeatureWorkspace = pWorkspaceFactory.OpenFromFile(strPath, 0)

      ' Runs after the workspace is opened, so it does not change which folder is read. Because
      ' strPath is ByRef, the caller's string loses a trailing backslash; for example, a path
      ' ending in \data\ comes back ending in \data.
      If Right(strPath, 1) = "\" Then
         strPath = Left(strPath, Len(strPath) - 1)
      End If

      'Open feature class
      pFeatureLayer = New FeatureLayer
      pFeatureLayer.FeatureClass = pFeatureWorkspace.OpenFeatureClass(strFeatureClassName)
      pFeatureLayer.Name = pFeatureLayer.FeatureClass.AliasName
      pFeatureClass = pFeatureLayer.FeatureClass

      'Set map
      pMxDoc = pApp.Document
      pMap = pMxDoc.FocusMap
      pMap.AddLayer(pFeatureLayer)
      Exit Sub

Err:
      If Err.Number = -2147467259 Then
         singletonSBAS.Status = False
         Exit Sub
      Else
         Call ErrorHandling.WriteErrorMsg(Err.Number.ToString(), Err.Description, "AddShape2Map")
      End If

   End Sub

End Module
