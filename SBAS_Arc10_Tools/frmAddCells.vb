Option Strict Off
Option Explicit On
Imports SBAS2001
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
''' <summary>
''' Dialog that turns map graphics into features on a flux or cell layer. Which layers are offered
''' depends on the type of the selected graphic. A macro cell layer can also be tied to a micro
''' budget cell layer.
''' </summary>
Friend Class frmAddCells
    Inherits System.Windows.Forms.Form
    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()
    Dim pAppROT As AppROT

    Dim pApp As IApplication
    Dim pEditor As IEditor


    Dim pID As New UID
    Dim pLayer As ILayer
    Dim pFeatureLayer As IFeatureLayer
    Dim pFeatClass As IFeatureClass
    Dim pDataset As IDataset

    Dim pDoc As IMxDocument
    Dim pMap As IMap

    Dim LayerCount As Short

    Dim pWorkspace As IWorkspace


    Private Sub btnAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAdd.Click
        On Error GoTo ErrHandler
        ' Before any SBAS layers are created, the error
        ' handler will be called. After the user creates
        ' new SBAS layers, the error routine will be called only if appropriate
        Dim OpMode As Boolean
        Dim i As Short
        Dim pOLayer As ILayer
        Dim pGComposite As ICompositeLayer
        Dim pGLayer As IGroupLayer
        Dim pSubLayer As ILayer
        Dim sGraphicType As String
        Dim strLayerType As String
        Dim strSelectedLayer As String = cmbBudget.Text
        Dim selAlternative As Alternative
        Dim pChildLayer As ILayer

        ' Entering cmbBudget enables the Add button before any layer is chosen, so an empty target
        ' has to be caught here.
        If cmbBudget.Text = "" Then
            MsgBox("Please select the target layer.", MsgBoxStyle.Information, "Append Graphic")
            Exit Sub
        End If

        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap

        'Determine which layer is selected
        For i = 0 To pMap.LayerCount - 1

            ' The target is matched by exact name against the combo text. Group layers are
            ' searched one level deep only.
            pLayer = pMap.Layer(i)

            ' Raster layers are skipped because they cannot be cast to IFeatureLayer below.
            If TypeOf pLayer Is IRasterLayer Then
                GoTo NextiCount '(Jump to next layer in TOC)
            ElseIf TypeOf pMap.Layer(i) Is IGroupLayer Then

                pGLayer = pMap.Layer(i) 'cast group layer to a Composite layer
                pGComposite = pGLayer

                Dim j As Short
                For j = 0 To pGComposite.Count - 1

                    pSubLayer = pGComposite.Layer(j)
                    If pSubLayer.Name = strSelectedLayer Then
                        pLayer = pSubLayer
                        If TypeOf pLayer Is IRasterLayer Then GoTo NextjCount '(Jump to next layer in TOC)
                        pFeatureLayer = pLayer 'if the layer is a featurelayer
                        pDataset = pFeatureLayer.FeatureClass
                        If pFeatureLayer Is Nothing Then
                            MsgBox("Feature Layer not selected! Select Layer and try again.", MsgBoxStyle.Critical, "Nothing Selected")
                            Exit Sub
                        End If
                        ' Exit For leaves only the j loop. The scan of top-level layers carries
                        ' on, so a later top-level layer with the same name would replace this
                        ' match.
                        Exit For
                    End If
NextjCount:
                Next j
            Else

                If pDoc.FocusMap.Layer(i).Name = strSelectedLayer Then

                    pLayer = pMap.Layer(i)
                    pFeatureLayer = pLayer

                    pDataset = pFeatureLayer.FeatureClass
                    If pFeatureLayer Is Nothing Then
                        MsgBox("Feature Layer not selected! Select Layer and try again.", MsgBoxStyle.Critical, "Nothing Selected")
                        Exit Sub
                    End If
                    Exit For
                End If
            End If
NextiCount:
        Next i

        ' "3" means a flux graphic and "4" a cell graphic. This picks which attribute routine runs
        ' below.
        sGraphicType = GetSelGraphicType()
        pOLayer = GetLayerbyName(cmbBudget.Text)
        selAlternative = GetAltByLayerName(pOLayer.Name)


        ' True converts every graphic and False converts only the selected ones.
        If optAllGraphics.Checked = True Then
            OpMode = True
        Else
            OpMode = False
        End If

        'Start Editing
        modAddGraphic2Shape.StartEditing(pOLayer)

        ' The features are added inside the edit session opened on the target layer. Editing is
        ' stopped before the graphics are cleared, so the conversion still sees them.
        AddGraphic2CurrentLayer(OpMode, pFeatureLayer)

        'Stop editing
        modAddGraphic2Shape.StopEditing()

        If chDeleteAllGraphics.CheckState = System.Windows.Forms.CheckState.Checked Then
            ClearGraphics()
        End If

        ' the following attributes need to be set for all feature classes
        EditAltAttribute(selAlternative.Id, selAlternative.Label, pOLayer)

        'Macro layer
        If cmbChildLayers.Text <> "" Then

            If sGraphicType = "4" Then

                CreateFeatureAttributes(selAlternative.Id, "macro_cell", True, cmbBudget.Text)

                pChildLayer = GetLayerbyName(cmbChildLayers.Text)

                ' This runs after the macro cell attributes are written, so the new cells already
                ' carry the alternative Id.
                CreateParentCell(pChildLayer, pOLayer, selAlternative)

            End If

        Else
            If sGraphicType = "3" Then 'flux layer
                'Call appropriate subroutine
                CreateFeatureAttributes(selAlternative.Id, "flux", True, cmbBudget.Text)
            ElseIf sGraphicType = "4" Then 'Micro budget cell layer

                CreateFeatureAttributes(selAlternative.Id, "cell", True, cmbBudget.Text)
            End If

        End If
        pDoc.ActiveView.Refresh()

        ' The form is closed before the save. selAlternative is a local, so it is still usable
        ' after Close.
        Me.Close()
        Me.Hide()
        AutoSaveAlternative(selAlternative.Id)
        Exit Sub
ErrHandler:
        ' Every failure in this routine ends here. The message shows the error number and
        ' description along with the routine name.
        MsgBox(Err.Number & "  " & Err.Description & " btnAdd_Click")
    End Sub

    Private Sub chRelatedMicro_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chRelatedMicro.MouseDown
    End Sub

    Private Sub chRelatedMicro_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles chRelatedMicro.CheckStateChanged

        'If the user checks the macro layer box, then populate combo box with the budget layers


        Dim CurrentBudgetCount As Integer
        Dim MacroCount As Integer
        Dim i As Integer
        Dim pActiveView As IActiveView
        Dim dLayerStart As Date
        Dim dLayerEnd As Date

        ' A CheckState of 1 is Checked. The list is not cleared first, so each check appends every
        ' budget layer again.
        If chRelatedMicro.CheckState = CheckState.Checked Then

            For i = 0 To cmbBudget.Items.Count - 1


                cmbChildLayers.Items.Add(cmbBudget.Items(i).ToString)

            Next

            cmbChildLayers.Enabled = True
            ' This replaces the InactiveBorder colour set in the designer, so the combo looks
            ' enabled.
            cmbChildLayers.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            ' Add stays disabled until a child layer is picked.
            ' cmbChildLayers_SelectedIndexChanged turns it back on.
            btnAdd.Enabled = False

        Else

            cmbChildLayers.Enabled = False

        End If

    End Sub

    Private Sub cmbBudget_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBudget.SelectedIndexChanged


        On Error GoTo ErrHandler
        Dim j As Short
        Dim i As Short
        Dim pGLayer As IGroupLayer
        Dim pGComposite As ICompositeLayer

        Dim pSubLayer As ILayer
        Dim index As Short
        Dim pChildLayer As ILayer
        Dim pFeatLayer As IFeatureLayer
        Dim pFeatClass As IFeatureClass

        Dim m As Short
        Dim n As Short

        Dim cboText As String = cmbBudget.Text
        Dim cboIndex As Short
        Dim i2 As Short

        Dim strLayerType As String

        Dim pdataset As IDataset

        If Not cmbBudget.Text = "" Then

            Dim pMxDoc As IMxDocument
            Dim pMap As IMap
            'get the current document
            'set the map of the current document


            'find the selected layer and if it is a macro layer, find the micro layers

            pMap = GetpMap
            pFeatLayer = GetLayerbyName(cboText)
            pFeatClass = pFeatLayer.FeatureClass
            cmbChildLayers.Items.Clear()

            ' The checkbox state is passed in, so the macro test depends on whether chRelatedMicro
            ' is checked.
            If Check_IsMacroBudget(pFeatClass, chRelatedMicro.CheckState) Then

                cmbChildLayers.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                cmbChildLayers.Enabled = True

                For m = 0 To pMap.LayerCount - 1

                    If TypeOf pMap.Layer(m) Is IGroupLayer Then

                        pGLayer = pMap.Layer(m)
                        pGComposite = pGLayer
                        'populate all the micro layers into the cmbChildLayers combo box


                        For n = 0 To pGComposite.Count - 1

                            pSubLayer = pGComposite.Layer(n)

                            ' Cell sublayers that are not macro budgets become micro candidates.
                            ' Names starting with "Confidence" are left out. Left on a shorter
                            ' name returns the whole name, so short names do not raise an error.
                            If Check_IsCellLayer(m, True, n) Then

                                pFeatLayer = GetLayerbyName(pSubLayer.Name)
                                pFeatClass = pFeatLayer.FeatureClass
                                If Not Check_IsMacroBudget(pFeatClass, chRelatedMicro.CheckState) Then

                                    If Not Strings.Left(pFeatLayer.Name.ToString(), 10) = "Confidence" Then
                                        cmbChildLayers.Items.Add((pSubLayer.Name))
                                    End If
                                End If
                            Else
                                ' A non-cell sublayer disables both controls; the combo is enabled
                                ' again after the loop.
                                chRelatedMicro.Enabled = False
                                cmbChildLayers.Enabled = False
                            End If

                        Next n

                        'when a micro-budget layer is combined with macro layer, the combined layer is displayed
                        'in the macro layer combo box and its name is set to "Macro Budget"
                    ElseIf Check_IsCellLayer(m, False, 0) Then

                        ' cboText is reused from here on and no longer holds the selected budget
                        ' layer name.
                        cboText = pMap.Layer(m).Name 'gives the name of the next layer in the legend
                        pFeatLayer = GetLayerbyName(cboText) 'cast as a feature layer
                        pFeatClass = pFeatLayer.FeatureClass 'make it into a feature class

                        If Not Check_IsMacroBudget(pFeatClass, chRelatedMicro.CheckState) Then
                            If Not Strings.Left(pFeatLayer.Name.ToString(), 10) = "Confidence" Then
                                cmbChildLayers.Items.Add((pFeatLayer.Name.ToString()))
                            End If

                        End If

                    Else
                        chRelatedMicro.Enabled = False
                        cmbChildLayers.Enabled = False


                    End If

                Next m
                cmbChildLayers.Enabled = True
            Else
                'The previous selected layer is not a macro layer

                chRelatedMicro.Enabled = False
                cmbChildLayers.Enabled = False
            End If
        End If
        ' This runs last, so chRelatedMicro is always re-enabled when a budget layer is chosen,
        ' whatever the loop above set. cmbChildLayers keeps the state set above.
        If Not cmbBudget.Text = "" Then
            'for now just enable the ADD GRAPHICS button.... if a micro layer is selected
            btnAdd.Enabled = True
            chRelatedMicro.Enabled = True

        End If

        Exit Sub
ErrHandler:
        WriteErrorMsg(Err.Number, Err.Description, "cmbBudget_Click/frmAddCells")
    End Sub

    Private Sub cmbBudget_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBudget.Enter
        btnAdd.Enabled = True
    End Sub

    Private Sub cmbChildLayers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbChildLayers.SelectedIndexChanged
        If Not cmbChildLayers.Text = "" Then
            btnAdd.Enabled = True
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        Me.Close()
    End Sub
    Private Sub frmAddCells_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim j As Short
        Dim i As Integer
        Dim pGLayer As IGroupLayer
        Dim pGComposite As ICompositeLayer
        Dim pSubLayer As ILayer
        Dim index As Short
        Dim pChildLayer As ILayer
        Dim pFeatLayer As IFeatureLayer
        Dim strSelGraphicType As String
        Dim output As String

        On Error GoTo ErrHandler

        ' Default attributes are initialised before any layer is read or listed.
        singletonSBAS.InitDefaultFeatureClassAttributes()

        cmbBudget.Enabled = True

        'initialize map to current map displayed in ArcMap
        pDoc = singletonSBAS.Doc
        pMap = pDoc.FocusMap



        ' The graphic type filters the list: "3" offers only flux layers and "4" only cell layers.
        ' Any other type lists nothing and ends in the no-match message below.
        strSelGraphicType = GetSelGraphicType()

        'if no SBAS layers have values and the cmbBudget is empty load the layers into cmbBudget
        If singletonSBAS.SBAS.GetNumberAlternatives() < 1 Then
            FindSBASLayer_LoadAlt(pMap)
        End If
        If singletonSBAS.SBAS.GetNumberAlternatives() < 1 Then
            MsgBox("No SBAS layers are found in the Table of Contents." & vbCrLf & vbCrLf & _
                   "Please load or create SBAS layers to continue.", MsgBoxStyle.Critical, "No SBAS Layers")
            Me.Hide()
            Me.Close()
            Exit Sub
        End If

        For i = 0 To pMap.LayerCount - 1
            If TypeOf (pMap.Layer(i)) Is IGroupLayer Then
                pGLayer = pMap.Layer(i)
                pGComposite = pGLayer

                For j = 0 To pGComposite.Count - 1

                    pChildLayer = pGComposite.Layer(j)

                    If Check_IsSBASLayer(i, True, j) Then

                        If strSelGraphicType = "3" Then

                            'if selected graphic is a flux layer and the SBAS layer is a Flux layer then
                            'enable the change macro layer button
                            If Check_IsFluxLayer(i, True, j) Then
                                ' The caption is set again on every match, so the last matching
                                ' layer decides it.
                                btnAdd.Text = "Add to Flux Layer"
                                cmbBudget.Items.Add((pChildLayer.Name))
                            End If

                            'if the selected graphic is a cell layer and the SBAS layer is a cell then
                            'enable the change macro layer button

                        ElseIf strSelGraphicType = "4" Then

                            If Check_IsCellLayer(i, True, j) Then

                                btnAdd.Text = "Add to Cell Layer"
                                ' Cell layers whose names start with "Confidence" are never
                                ' offered as targets. Flux layers are not filtered this way.
                                If Not Strings.Left(pChildLayer.Name, 10) = "Confidence" Then
                                    cmbBudget.Items.Add((pChildLayer.Name))
                                End If

                            End If
                        End If
                    End If
                Next j

            Else

                If Check_IsSBASLayer(i, False, 0) Then

                    'if selected graphic is a flux layer and the SBAS layer is a Flux layer then
                    'enable the change macro layer button
                    If strSelGraphicType = "3" Then
                        If Check_IsFluxLayer(i, False, 0) Then
                            btnAdd.Text = "Add to Flux Layer"
                            cmbBudget.Items.Add((pMap.Layer(i).Name))
                        End If
                        'if the selected graphic is a cell layer and the SBAS layer is a cell then
                        'enable the change macro layer button

                    ElseIf strSelGraphicType = "4" Then
                        If Check_IsCellLayer(i, False, 0) Then

                            btnAdd.Text = "Add to Cell Layer"
                            If Not Strings.Left(pMap.Layer(i).Name, 10) = "Confidence" Then
                                cmbBudget.Items.Add((pMap.Layer(i).Name))
                            End If
                        End If
                    End If
                End If
            End If

        Next i

        If cmbBudget.Items.Count = 0 Then
            MsgBox("No SBAS layers exist that match the geometry of the selected graphic." & vbCrLf & _
                    "Draw a different type graphic and try again.", MsgBoxStyle.Critical, "SBAS-A")

            ' The form is only hidden here. In the no-alternatives case above it is also closed.
            Me.Hide()
            Exit Sub
        End If

        Exit Sub
ErrHandler:
        WriteErrorMsg(Err.Number, Err.Description, "Form_Activate/frmAddCells")
    End Sub
    Private Sub chDeleteAllGraphics_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chDeleteAllGraphics.CheckedChanged

    End Sub
End Class
