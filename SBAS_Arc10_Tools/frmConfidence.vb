Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Friend Class frmConfidence
    Inherits System.Windows.Forms.Form
    Dim pAppROT As AppROT
    Dim pApp As IApplication
    Dim i As Short
    Dim pDoc As IMxDocument
    Dim pLayer As ILayer
    Dim pMap As IMap
    Dim pFeatClass As IFeatureClass
    Dim pFeatLayer As IFeatureLayer
    Dim pTable As ITable
    Dim pCursor As ICursor
    Dim pQueryFilter As IQueryFilter
    Dim pFeatSel As IFeatureSelection
    Dim pRow As IRow
    Dim j As Short
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton

    Private Sub cmbLayer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLayer.SelectedIndexChanged
        Dim Ctl As Control

        If cmbLayer.Text <> "" Then
            'clear out the listbox if previously populated
            lstValues.Items.Clear()
            lstValues.Enabled = True
            ' The list, Set button and rating buttons start disabled and are enabled only once a
            ' layer is chosen.
            cmdSave.Enabled = True

            ' enable all controls in Confidence frame Group
            For Each Ctl In Me.ConfidenceGroup.Controls
                Ctl.Enabled = True
            Next Ctl

            ' The extra parentheses pass a copy to the ByRef parameter, so FillList cannot alter
            ' cmbLayer.Text.
            FillList((cmbLayer.Text))
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        ' Hiding first removes the form from view before it is disposed.
        Me.Close()
    End Sub
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        Dim strConfidence As String = String.Empty
        Dim nConfidence As Short
        Dim OptConf As RadioButton

        If String.IsNullOrEmpty(lstValues.Text) Then
            MsgBox("Please select a feature in the list to edit.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Select")
            Exit Sub
        End If

        pApp = singletonSBAS.App
        pDoc = pApp.Document
        pLayer = SetLayerbyName((cmbLayer.Text))
        'Get the featureclass, table, and cursor of the selected feature
        pFeatLayer = pLayer
        pFeatClass = pFeatLayer.FeatureClass
        pTable = pFeatClass
        pQueryFilter = New QueryFilter
        ' Doubling each apostrophe keeps a name such as O'Hara a valid string literal ('O''Hara').
        ' Without it the where clause breaks.
        pQueryFilter.WhereClause = singletonSBAS.NameFld & "='" & Replace(CStr(lstValues.SelectedItem.Text), "'", "''") & "'"
        ' A non-recycling cursor gives a separate row object, so the row can be edited and stored.
        pCursor = pTable.Search(pQueryFilter, False)
        'Get the first row
        pRow = pCursor.NextRow
        nConfidence = pTable.FindField(singletonSBAS.ConfidenceFld)

        'save the confidence level to selected feature
        strConfidence = "No Data"
        ' Every control in ConfidenceGroup must be a RadioButton, or this loop fails before the
        ' error handler is active. If none is checked, the value stays "No Data".
        For Each OptConf In ConfidenceGroup.Controls
            If OptConf.Checked = True Then
                strConfidence = OptConf.Text
            End If
        Next OptConf

        'save the current record

        On Error GoTo ErrSave
        ' Only the first row matching the name is updated. Other features sharing that name keep
        ' their old rating.
        pRow.Value(nConfidence) = strConfidence
        pRow.Store()

        'refresh the tool listings
        RefreshList((cmbLayer.Text))
        ' Rebuilding the list reloads each Tag, so it shows the rating just stored.
        pDoc.UpdateContents()
        pDoc.ActiveView.Refresh()

        Exit Sub

ErrSave:
        ' Error 91 means an object was not set. Here that is usually pRow being Nothing because no
        ' row carried the selected name.
        If Err.Number = 91 Then
            MsgBox("A feature must be selected in the list before a record can be saved.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Select")
            lstValues.Focus()
            Exit Sub
        End If
        MsgBox("Error saving confidence level.  " & Err.Number & ", " & Err.Description)
    End Sub
    Private Sub cmdShow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShow.Click

        'showing layer first to bring it to top and display changes
        ShowConfidenceLayer()
    End Sub

    Private Sub frmConfidence_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any failure during loading shows the message and hides the form without closing it.
        On Error GoTo Skip

        Dim nLayer As Short
        Dim nGrpLyrClass As Short
        Dim pGroupLayer As IGroupLayer
        Dim pCompositeLayer As ICompositeLayer

        singletonSBAS.SetDefaultAttributes()

        'get the hook to the SBAS application
        singletonSBAS.SetAppHooksViaAppROT()
        pDoc = singletonSBAS.Doc
        pMap = singletonSBAS.Map

        j = 0
        For nLayer = 0 To pMap.LayerCount - 1
            'get the ILayer on the speified layer in the Map
            pLayer = pMap.Layer(nLayer)
            If (TypeOf pLayer Is IGroupLayer) Then
                pGroupLayer = pLayer
                pCompositeLayer = pGroupLayer

                For nGrpLyrClass = 0 To pCompositeLayer.Count - 1
                    pLayer = pCompositeLayer(nGrpLyrClass)
                    If Check_IsSBASLayer(nLayer, True, nGrpLyrClass) And Check_IsCellLayer(nLayer, True, nGrpLyrClass) Then 'check if layer is an SBAS layer, and if it has the correct attributes
                        'count selected SBAS layers to see if any exist
                        j = j + 1
                        ' take out all layers with "Confidence"

                        If Strings.Left(pLayer.Name, 10) <> "Confidence" Then
                            ' Layers whose names begin with "Confidence" are still counted in j
                            ' but are not listed. So j can be above zero while the combo box stays
                            ' empty.
                            cmbLayer.Items.Add(pLayer.Name)
                        End If

                    End If
                Next nGrpLyrClass

            Else
                If Check_IsSBASLayer(nLayer, False, 0) And Check_IsCellLayer(nLayer, False, 0) Then 'check if layer is an SBAS layer, and if it has the correct attributes
                    'count selected SBAS layers to see if any exist
                    j = j + 1
                    ' take out all layers with "Confidence"

                    If Strings.Left(pLayer.Name, 10) <> "Confidence" Then
                        cmbLayer.Items.Add(pLayer.Name)
                    End If
                End If
            End If
        Next nLayer

        ' With no qualifying layer the form closes and the field interchange form opens so the
        ' expected field names can be set.
        If j < 1 Then
            Me.Hide()
            Me.Close()
            MsgBox("No SBAS layers exist in the table of contents.  Check SBAS-A interchange values.", MsgBoxStyle.Critical, "No Layers")
            Dim frm As New frmFieldInterchange
            frm.Show()
        End If

        Exit Sub
Skip:
        MsgBox("Error Loading Confidence Form: " & Err.Description)
        Me.Hide()
        Exit Sub
    End Sub
    Public Sub RefreshList(ByVal strLayerName As String)
        'remove the listbox items and refresh with the selected feature's attributes
        lstValues.Items.Clear()
        FillList((cmbLayer.Text))
    End Sub
    Public Sub FillList(ByRef strLayerName As String)
        On Error GoTo skip

        Dim nResult As Integer
        Dim nConfidence As Short
        Dim nName As Short
        Dim lstItem As ListViewItem
        Dim pCursor As ICursor
        Dim pFeatClass As IFeatureClass
        Dim pTable As ITable
        Dim pFeatLayer As IFeatureLayer

        pLayer = SetLayerbyName(strLayerName)
        pFeatLayer = pLayer
        pFeatClass = pFeatLayer.FeatureClass
        pTable = pFeatClass
        'search the entire table and add each records Name field to the list control
        pCursor = pFeatClass.Search(Nothing, False)
        Dim pRow As IRow = pCursor.NextRow
        ' The list shows each item's Text (the name). Tag holds the stored confidence value that
        ' the selection handler reads.
        lstValues.DisplayMember = "Text"

        Do While Not pRow Is Nothing
            ' FindField returns -1 when the field is absent. Reading that index raises an error,
            ' which ends the fill at the message below.
            nName = pRow.Fields.FindField(singletonSBAS.NameFld)
            nConfidence = pRow.Fields.FindField(singletonSBAS.ConfidenceFld)
            lstItem = New ListViewItem
            lstItem.Tag = pRow.Value(nConfidence)
            lstItem.Text = pRow.Value(nName)
            nResult = lstValues.Items.Add(lstItem)
            pRow = pCursor.NextRow
        Loop
        Exit Sub

skip:
        MsgBox("Error FillList: " & Err.Description & ", " & Err.Number)
    End Sub

    Private Sub lstValues_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstValues.SelectedIndexChanged
        Debug.WriteLine(lstValues.Text, "Selected")

        'When you select an item in the list, get the attributes and query the corresponding feature.
        Dim listItem As ListViewItem, strObj As Object, whereClauseName As String, nSelected As Integer

        nSelected = lstValues.SelectedIndex

        If nSelected < 0 Or nSelected > lstValues.Items.Count - 1 Then
            ' The indices 0 to 3 follow the Controls.Add order in the designer (High, Medium, Low,
            ' No Data). Reordering those adds changes which rating gets checked.
            CType(ConfidenceGroup.Controls.Item(3), RadioButton).Checked = True
            Exit Sub
        Else
            listItem = CType(lstValues.SelectedItem, ListViewItem)
            strObj = listItem.Tag

            ' Any stored value other than the three named ratings is shown as No Data.
            If strObj = "High" Then
                CType(ConfidenceGroup.Controls.Item(0), RadioButton).Checked = True
            ElseIf strObj = "Medium" Then
                CType(ConfidenceGroup.Controls.Item(1), RadioButton).Checked = True
            ElseIf strObj = "Low" Then
                CType(ConfidenceGroup.Controls.Item(2), RadioButton).Checked = True
            ElseIf strObj = "No Data" Then
                CType(ConfidenceGroup.Controls.Item(3), RadioButton).Checked = True
            Else
                CType(ConfidenceGroup.Controls.Item(3), RadioButton).Checked = True
            End If

        End If

        pLayer = SetLayerbyName((cmbLayer.Text))

        pFeatLayer = pLayer
        pFeatSel = pLayer

        pQueryFilter = New QueryFilter

        'create where clause for each item selected
        With listItem
            ' Every feature whose name matches is selected, not just one.
            whereClauseName = singletonSBAS.NameFld & "='" & Replace(listItem.Text, "'", "''") & "'"
            pQueryFilter.WhereClause = whereClauseName
        End With


        'select the feature(s) in the layer
        SelectFeature(pQueryFilter, pFeatSel)

    End Sub
End Class
