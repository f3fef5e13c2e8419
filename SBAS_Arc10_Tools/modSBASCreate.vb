' For each feature of a parent layer, finds the child-layer features whose shapes intersect it and
' that belong to the given alternative, and registers each such child as a collapsed cell of that
' parent through the shared singleton's SBAS object. CreateParentCell walks the parent features
' with one cursor and runs one spatial query per parent shape. After each parent's children are
' handled, residuals are stored for that parent cell. The ID and alternative field names come from
' the singleton, and each call overwrites the module-level layer and class fields.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Drawing.Imaging
Imports System.Drawing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Imports SBAS2001

Module modSBASCreate
    ''' <summary>
    ''' Obtained once when the module initialises, and shared by every call for field names and the
    ''' SBAS object.
    ''' </summary>
    Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Private m_pBitmap As Image
    Private pAppROT As ESRI.ArcGIS.Framework.AppROT
    Private pApp As ESRI.ArcGIS.Framework.IApplication
    Private pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private pMap As ESRI.ArcGIS.Carto.IMap
    Private pLayer As ESRI.ArcGIS.Carto.ILayer
    Private strLayer As String 'Used to select proper layer's Feature Cursor
    Private pFeatLayer As IFeatureLayer
    Private pFeatClass As IFeatureClass
    Private pFeatSelection As IFeatureSelection
    Private pSelectionSet As ISelectionSet
    Private pRow As IRow
    Private pCursor As ICursor
  
    Dim status As Boolean
    Dim pTable As ITable

    Public Sub CreateParentCell(ByRef pChildLayer As ILayer, ByRef pParentLayer As ILayer, ByRef theParentAlternative As SBAS2001.Alternative)

        On Error GoTo error_handler
        Dim pChildName As String = pChildLayer.Name
        ' populate all local & global variables defined above

        pFeatLayer = pChildLayer
        pFeatClass = pFeatLayer.FeatureClass

        'set FeatureClass Locals
        Dim pFClass As IFeatureClass = CType(pChildLayer, IFeatureLayer).FeatureClass
        Dim pFeatClassCursor As IFeatureCursor = Nothing
        Dim pFeature As IFeature

        Dim pChildCellID As String
        Dim pChildAltID As String

        Dim pAltid As String = theParentAlternative.Id

        'set Parent FclassCursor & pFeatures
        Dim pFeatClassSearch As IFeatureClass = CType(pParentLayer, IFeatureLayer).FeatureClass
        ' A Nothing filter returns every parent feature, and a non-recycling cursor hands back a
        ' separate feature object on each NextFeature.
        Dim pFeatClassCursor_Parent As IFeatureCursor = pFeatClassSearch.Search(Nothing, False)

        Dim pFeatureP As IFeature = pFeatClassCursor_Parent.NextFeature

        Dim strCellID As String
        Dim pCellP, pCell As SBAS2001.Cell
        Dim pGeom As IGeometry
        Dim theSpatialRel As esriSpatialRelEnum
        Dim strWhere As String
        Dim status As Boolean

        Do While Not pFeatureP Is Nothing
            ' The parent cell ID is read by looking up the field index on the parent cursor.
            strCellID = pFeatureP.Value(pFeatClassCursor_Parent.FindField(singletonSBAS.IDFld))
            pCellP = theParentAlternative.GetCell(strCellID)

            pGeom = pFeatureP.Shape
            theSpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            strWhere = ""
            ' The where clause is empty, so only the intersects test limits the children; with
            ' intersects, shapes that only touch the parent's boundary also match.
            pFeatClassCursor = modSBASEdit.SpatialQuery(pFClass, pGeom, theSpatialRel, strWhere)

            pFeature = pFeatClassCursor.NextFeature

            Do While Not pFeature Is Nothing
                'check for same alt - cells within P
                pChildAltID = pFeature.Value(pFeatClassCursor.FindField(singletonSBAS.AltIDFld))
                ' Children from other alternatives that overlap this parent are ignored.
                If pChildAltID = pAltid Then
                    pChildCellID = pFeature.Value(pFeatClassCursor.FindField(singletonSBAS.IDFld))
                 
                    pCell = theParentAlternative.GetCell(pChildCellID)
                    ' A child whose cell already reports itself as collapsed is not added again.
                    If pCell.IsCollapsedCell = False Then
                        status = singletonSBAS.SBAS.AddCollapsedCell(strCellID, pChildCellID)
                    End If


                End If
             
                pFeature = pFeatClassCursor.NextFeature
            Loop
            ' Runs once per parent, after all its intersecting children have been processed.
            modSBASGetValues.StoreResidualbyCell(pFeatureP, pFeatClassCursor_Parent, strCellID, theParentAlternative)
            pFeatureP = pFeatClassCursor_Parent.NextFeature

        Loop

        Exit Sub
error_handler:

        ' Error 91 ends the sub without a message, and other errors are logged with this
        ' procedure's name. In both cases the parents not yet visited are not processed.
        If Err.Number = 91 Then
        Else
            ErrorHandling.WriteErrorMsg(Err.Number, Err.Description, "CreateParentCell")
        End If

    End Sub

    

End Module
