' Removes the selected cells or fluxes of an SBAS layer from their alternatives, then has the
' selected features deleted from the map layer. A click runs Remove. Remove refreshes the shared
' singleton's application hooks, checks the layer chosen in the table of contents, and walks that
' layer's selected rows one at a time. Each row names an alternative, which is made current; the
' user confirms the removal, and the feature class's geometry type picks cell or flux removal.
' Confirmed rows stay selected for one feature delete after the loop, and alternatives are saved
' as the rows move between them and again at the end.
Imports System 
Imports System.Math
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor
Imports SBAS2001


Public Class RemoveCells
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Private pAppROT As ESRI.ArcGIS.Framework.AppROT
    Private pApp As ESRI.ArcGIS.Framework.IApplication
    Private pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private pMap As ESRI.ArcGIS.Carto.IMap
    Private pLayer As ESRI.ArcGIS.Carto.ILayer
    Private strLayer As String
    Private pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
    Private pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Private pFeatSelection As ESRI.ArcGIS.Carto.IFeatureSelection
    Private pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
    Private pRow As ESRI.ArcGIS.Geodatabase.IRow
    Private pCursor As ESRI.ArcGIS.Geodatabase.ICursor
    Private status As Boolean
    Private pTable As ITable
    ''' <summary>
    ''' The shared form instance supplies the application hooks, the ID, name and alternative field
    ''' names, and the SBAS model used below.
    ''' </summary>
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton
    Public Sub New()


        m_pApp = singletonSBAS.App
    End Sub

    Protected Overrides Sub OnClick()
        Call Remove()
    End Sub
    Private Sub Remove()
        ' This is called first on every click, before the App, Doc and Map properties are read.
        singletonSBAS.SetAppHooksViaAppROT()
        pApp = singletonSBAS.App
        pDoc = singletonSBAS.Doc
        pMap = singletonSBAS.Map
        pLayer = pDoc.SelectedLayer

        Dim iID As Short 'position in the field list for the ID field
        Dim iAlt As Short 'position in the field list of the alternative
        Dim sID As String
        Dim iName As Short
        Dim sName As String

        Dim pEdit As ESRI.ArcGIS.Editor.IEditor
        Dim uid As ESRI.ArcGIS.esriSystem.UID
        Dim pfeatCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pGrpLayer As IGroupLayer
        Dim pCompLayer As ICompositeLayer
        Dim pILayer As ILayer
        Dim msg As String
        ' The selected layer comes from the table of contents; with none chosen, the tool stops
        ' before touching any data.
        If pLayer Is Nothing Then
            MsgBox("Please select a layer in the Table of Contents.", MsgBoxStyle.Information, "Select Layer")
            Return
        End If
        Dim lname As String
        Dim fIndex As Short
        Dim ai As Short
        lname = pLayer.Name
        Dim bolGroupLayer As Boolean
        Dim index As Short
        ' Only top-level map layers are compared by name, and a match replaces pLayer with the
        ' map's own layer object. Check_IsSBASLayer gets the map position, a group flag and the
        ' sublayer index, and a False result ends the tool.
        For ai = 0 To pMap.LayerCount - 1
            If pMap.Layer(ai).Name = lname Then
                pLayer = pMap.Layer(ai)
                If TypeOf pLayer Is IGroupLayer Then
                    pGrpLayer = pLayer
                    pCompLayer = pGrpLayer
                    ' For a group layer, each sublayer is checked in turn, so one failing sublayer
                    ' stops the whole run.
                    For fIndex = 0 To pCompLayer.Count - 1
                        pILayer = pCompLayer.Layer(fIndex)
                        bolGroupLayer = True
                        If Not Check_IsSBASLayer(ai, bolGroupLayer, fIndex) Then
                            Return
                        End If

                    Next
                Else
                    bolGroupLayer = False
                    index = 0
                    If Not Check_IsSBASLayer(ai, bolGroupLayer, index) Then
                        Return
                    End If
                End If

            End If
        Next


        pFeatLayer = pLayer
        pFeatSelection = pFeatLayer
        pFeatClass = pFeatLayer.FeatureClass
        Dim AltPart As String

        'Get the selection set(hopefully only one)
        pSelectionSet = pFeatSelection.SelectionSet
        ' This non-recycling cursor covers only the selected rows, and each row's alternative, ID
        ' and name are read from it.
        pSelectionSet.Search(Nothing, False, pCursor)
        pRow = pCursor.NextRow
        Dim pAlt As SBAS2001.Alternative = Nothing
        Dim bDelete As Boolean = False

        uid = New ESRI.ArcGIS.esriSystem.UID
        uid.Value = "esriEditor.Editor"

        ' The editor extension is found by its ProgID. Its edit state is checked only after a row
        ' is confirmed, so the prompt appears before a missing edit session is reported.
        pEdit = pApp.FindExtensionByCLSID(uid)


        ' Only the first feature of the whole class is read, and its geometry type decides cell or
        ' flux removal for every selected row.
        pfeatCursor = pFeatClass.Search(Nothing, False)
        pFeat = pfeatCursor.NextFeature


        'all we really need is an a selected feature
        Do Until pRow Is Nothing
            iID = pCursor.FindField(singletonSBAS.IDFld)
            sID = pRow.Value(iID).ToString()
            iName = pCursor.FindField(singletonSBAS.NameFld)
            sName = pRow.Value(iName).ToString()
            iAlt = pCursor.FindField(singletonSBAS.AltIDFld)
            AltPart = pRow.Value(iAlt).ToString()
            ' The alternative named in the row's alternative-ID field is made current. Nothing
            ' ends the run; rows handled earlier stay removed. The previous row's alternative is
            ' saved when the row's alternative differs from it.
            If Not pAlt Is Nothing AndAlso pAlt.Id <> AltPart Then Call SBAS_Arc10_Tools.AutoSaveAlternative(pAlt.Id)
            ' The value from SetCurrentAlternative replaces the one from GetAlternative, so only
            ' that value decides the abort below.
            pAlt = singletonSBAS.SBAS.GetAlternative(AltPart)
            pAlt = singletonSBAS.SBAS.SetCurrentAlternative(AltPart)
            If pAlt Is Nothing Then
                MsgBox("Unable to find Alternative, delete aborted", MsgBoxStyle.Critical, "No Alternative Found")
                Return
            End If
            msg = MsgBox("Delete " & sName & " from layer, " & pLayer.Name & "?", MsgBoxStyle.YesNo, "Remove " & sName & "?")
            ' Both the dialog result and vbYes become strings here, so the test holds when Yes is
            ' clicked.
            If msg = CStr(vbYes) Then
                If pFeat.Shape.GeometryType = esriGeometryType.esriGeometryPolygon Then
                    ' Returning here, as at the other returns inside the loop, skips the feature
                    ' delete and the final save.
                    If Not pEdit.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
                        MsgBox("An Edit session must be started, before a cell can be removed.", _
                            MsgBoxStyle.Critical, "Start Edit Session")
                        Return
                    End If
                    Try
                        ' A failure here is only reported; the feature is still deleted after the loop.
                        pAlt.RemoveCell(sID)
                    Catch ex As Exception
                        MsgBox(Err.Number & "  " & Err.Description & ", unable to remove cell")
                    End Try
                    bDelete = True
                ElseIf pFeat.Shape.GeometryType = esriGeometryType.esriGeometryPolyline Then
                    If Not pEdit.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
                        MsgBox("An Edit session must be started, before a cell can be removed.", _
                            MsgBoxStyle.Critical, "Start Edit Session")
                        Return
                    End If
                    Try
                        pAlt.RemoveFlux(sID)
                    Catch ex As Exception
                        MsgBox(Err.Number & "  " & Err.Description & ", unable to remove flux")
                    End Try
                    bDelete = True
                Else
                    MsgBox("Selected layer is not a flux or cell.  Cannot Delete.")
                    Return
                End If
            Else
                ' A declined row leaves the selection, so the delete after the loop keeps its feature.
                pSelectionSet.RemoveList(1, pRow.OID)
            End If
            pRow = pCursor.NextRow
        Loop
        ' One delete by layer name covers every confirmed row, because declined rows were taken
        ' out of the selection set inside the loop.
        If bDelete Then Call DeleteSelectedFeatures(pLayer.Name)
        pCursor.Flush()
        pCursor = Nothing
        pfeatCursor.Flush()
        pfeatCursor = Nothing
        ' With an empty selection pAlt is still Nothing, so reading its Id throws and the catch
        ' shows the save message.
        Try
            ' The alternative of the last row processed is saved here; earlier ones were saved in
            ' the loop.
            Call SBAS_Arc10_Tools.AutoSaveAlternative(pAlt.Id)
        Catch ex As Exception
            MsgBox(Err.Number & "  " & Err.Description & ", unable to save Alternative")
        End Try
    End Sub
End Class
