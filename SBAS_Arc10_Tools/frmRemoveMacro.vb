' Lets the user pick a macro or collapsed budget cell layer in the ArcMap focus map, then removes
' it from both the map and its SBAS2001 alternative. On Load, the form fills cmbMacroCell with the
' names of polygon layers whose alternative holds at least one parent cell. btnRemove_Click finds
' the chosen name again in the map of the first running ArcMap, removes each row's cell ID from
' the alternative, removes the layer from the view and autosaves the alternative. Both handlers
' reuse the same map, layer and cursor fields.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Class frmRemoveMacro
	Inherits System.Windows.Forms.Form
	'Purpose: To remove macro/collapsed budget cells from an alternative
	Dim pAppROT As AppROT
	Dim pApp As IApplication
	
	Dim pDoc As IMxDocument
	Dim pMap As IMap
	''' <summary>
	''' This is a form field, shared by Load and Click; Click clears it before its search.
	''' </summary>
	Dim pLayer As ILayer
	Dim strLayer As String
	Dim pFeatLayer As IFeatureLayer
    Dim pFeatClass As IFeatureClass
    Dim pFeatCursor As IFeatureCursor
    Dim pFeatCur As IFeatureCursor
    Dim pFeature As IFeature
	Dim pFeatSelection As IFeatureSelection
	Dim pSelectionSet As ISelectionSet
	Dim pRow As IRow
	Dim pCursor As ICursor
	Dim status As Boolean
    Dim pTable As ITable

    Private i As Short
    ''' <summary>
    ''' Set only in Load: the alternative ID of the layer being examined and the cell ID of the
    ''' current row.
    ''' </summary>
    Private strAltID As String
    Private strCellID As String

    'SBAS2001.
    Private theAlternative As SBAS2001.Alternative
    'SBAS2001.
    Private theCell As SBAS2001.Cell

    'Singleton accessor
    Private singletonSBAS As frmSingletonSBAS


    Private Sub btnRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnRemove.Click
        On Error GoTo ErrHandler

        Dim msg As String
        Dim intLayer As Short
        Dim pLayer1 As ICompositeLayer
        Dim pGroupLayer As IGroupLayer
        Dim pLayer2 As ILayer

        Dim strAltID1 As String 'alternative ID
        Dim strCellID1 As String 'cell ID
        Dim strLayer1 As String 'selected layer name

        'SBAS2001.
        Dim theAlternative As SBAS2001.Alternative

        Dim intApp As Integer
        Dim intCount As Integer

        theAlternative = Nothing


        ' MsgBox returns a MsgBoxResult, and storing it in the String msg turns it into numeric
        ' text, which is why the test below compares against CStr(vbNo).
        msg = MsgBox("This will remove the selected Macro/Collapsed Budget Cell from the view and the alternative.  Do you want to continue?", MsgBoxStyle.YesNo, "SBAS-A")

        If msg = CStr(vbNo) Then Exit Sub

        ' This is a name from the list Load built, and the search below must match it exactly
        ' against a layer name.
        strLayer1 = cmbMacroCell.Text

        pAppROT = New AppROT

        ' Takes the first ArcMap application found in the running object table and ignores any
        ' later instances.
        For intApp = 0 To pAppROT.Count - 1
            If TypeOf pAppROT.Item(intApp) Is IMxApplication Then
                pApp = pAppROT.Item(intApp)
                Exit For
            End If
        Next intApp

        pDoc = pApp.Document
        pMap = pDoc.FocusMap
        pLayer = Nothing

        ' Top-level layers are compared directly, while group layers are searched one level deep.
        ' If several children of a group share the name, the last one wins.
        For intCount = 0 To pMap.LayerCount - 1
            If TypeOf pMap.Layer(intCount) Is IGroupLayer Then
                pGroupLayer = pMap.Layer(intCount)
                pLayer1 = pGroupLayer
                For intLayer = 0 To pLayer1.Count - 1
                    pLayer2 = pLayer1.Layer(intLayer)
                    If pLayer2.Name = strLayer1 Then
                        pLayer = pLayer2
                    End If 'pLayer2.Name
                Next intLayer
            Else
                If pMap.Layer(intCount).Name = strLayer1 Then
                    pLayer = pMap.Layer(intCount)
                End If
            End If 'TypeOf pMap.Layer(intCount)

            ' Once a layer matches, every row of its feature class is treated as a cell of the
            ' layer's alternative. The outer loop then ends, so only this one layer is processed.
            If Not pLayer Is Nothing Then
                pFeatLayer = pLayer
                pFeatClass = pFeatLayer.FeatureClass

                pTable = pFeatClass

                ' A Nothing filter returns all rows, and passing False for recycling gives each
                ' NextRow its own row object.
                pCursor = pTable.Search(Nothing, False)

                pRow = pCursor.NextRow
                ' The alternative ID comes from the layer itself through the AltIDFld attribute,
                ' not from its rows.
                strAltID1 = modSBASGetValues.GetLayerID(pLayer, singletonSBAS.AltIDFld)

                'SBAS2001
                theAlternative = singletonSBAS.SBAS.SetCurrentAlternative(strAltID1)

                While Not pRow Is Nothing
                    ' The cell ID column is the one named by singletonSBAS.IDFld.
                    strCellID1 = pRow.Value(pCursor.FindField(singletonSBAS.IDFld))

                    theAlternative.RemoveCell(strCellID1)

                    pRow = pCursor.NextRow

                End While 'End While Not pRow Is Nothing

                Exit For
            End If 'End If Not pLayer Is Nothing 

        Next 'next intCount

        'Remove selected layer from the view
        RemoveSelectedLayer(pLayer)

        ' Runs after the layer is removed, and saves the alternative that was made current above.
        AutoSaveAlternative(theAlternative.Id)

        Exit Sub
        ErrHandler:
        ' Any failure in the steps above lands here, so the user sees the error number and text
        ' instead of an unhandled exception.
        MsgBox("ErrRemove: " & Err.Number & " " & Err.Description)

    End Sub

    Private Sub Combo1_Change()
	End Sub

    Private Sub frmRemoveMacro_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Dim intLayer As Short
        Dim pLayer1 As ICompositeLayer
        Dim pGroupLayer As IGroupLayer
        Dim pLayer2 As ILayer
        Dim strList As String
        Dim intCount As Integer
        strList = String.Empty

        ' Sets up the default attribute names, such as AltIDFld and IDFld, before the loop below
        ' reads them.
        singletonSBAS.InitDefaultFeatureClassAttributes()
        pDoc = singletonSBAS.Doc

        pMap = pDoc.FocusMap

        For intCount = 0 To pMap.LayerCount - 1
            If TypeOf pMap.Layer(intCount) Is IGroupLayer Then
                pGroupLayer = pMap.Layer(intCount)
                pLayer1 = pGroupLayer
                For intLayer = 0 To pLayer1.Count - 1
                    pLayer2 = pLayer1.Layer(intLayer)
                    pLayer = pLayer2
                    strList = pLayer.Name
                Next intLayer
            Else
                strList = pMap.Layer(intCount).Name
                pLayer = pMap.Layer(intCount)
            End If 'pmap.layer(intcount)

            If Not pLayer Is Nothing Then
                pFeatLayer = pLayer
                pFeatClass = pFeatLayer.FeatureClass
                ' Only the first feature is read, just to test the geometry type, so empty or
                ' non-polygon layers add nothing to the list.
                pFeatCur = pFeatClass.Search(Nothing, False)
                pFeature = pFeatCur.NextFeature

                If Not pFeature Is Nothing AndAlso pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPolygon Then
                    strAltID = modSBASGetValues.GetLayerID(pLayer, singletonSBAS.AltIDFld)
                    pFeatLayer = pLayer
                    pFeatClass = pFeatLayer.FeatureClass
                    pTable = pFeatClass
                    pCursor = pTable.Search(Nothing, False)
                    pRow = pCursor.NextRow
                    strAltID = modSBASGetValues.GetLayerID(pLayer, singletonSBAS.AltIDFld)
                    'SBAS2001
                    theAlternative = singletonSBAS.SBAS.SetCurrentAlternative(strAltID)

                    ' Scanning stops at the first parent cell, so each qualifying layer is added
                    ' once. A layer whose alternative has no parent cell never appears in the
                    ' list.
                    While Not pRow Is Nothing And Not theAlternative Is Nothing
                        strCellID = pRow.Value(pCursor.FindField(singletonSBAS.IDFld))
                        'SBAS2001
                        theCell = theAlternative.GetCell(strCellID)
                        If Not theCell Is Nothing AndAlso theCell.IsParentCell Then
                            ' strList holds the name of the layer being examined, so this adds
                            ' that layer's name to the combo.
                            cmbMacroCell.Items.Add(strList)
                            Exit While
                        End If
                        pRow = pCursor.NextRow
                    End While 'end while not prow is nothing

                End If '  pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPolygon Then
            End If 'end if Not pLayer Is Nothing Then
        Next  'pMap.LayerCount - 1
    End Sub
End Class
