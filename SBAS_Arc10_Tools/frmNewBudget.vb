' Turns graphics drawn in the ArcMap view into a new sediment budget shapefile layer tied to a
' chosen SBAS alternative. On load the form pulls the document and map from the shared
' frmSingletonSBAS, fills the alternative list from strAltArray and the related-layer list from
' cell layers in the map, and sets a default output name and folder that Browse can replace. The
' create button sends a micro request to CreateMicroLayer, or finds the chosen cell layer by name
' and sends a macro request to CreateMacroLayer. Both resolve the alternative through
' GetFormAlternative and call CreateBasicSBASLayer. They then take map layer 0 as the new layer to
' give it attributes, symbology and a suffixed name, and finally auto-save the alternative and
' zoom.
#Region "Imports"
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports System.ComponentModel
#End Region

''' <summary>
''' Holds the output target and the map handles that Load, Browse and the create button share.
''' </summary>
Friend Class frmNewBudget
    Inherits System.Windows.Forms.Form

#Region "Class Scope Form Variables"
    Private theAlternative As SBAS2001.Alternative
    Private theAltID As String
    Private theAltName As String
    Private strFieldName As String
    Private strFieldValue As String
    ''' <summary>
    ''' Document and map are filled from the singleton in frmNewBudget_Load, and the create methods
    ''' read them after that.
    ''' </summary>
    Private pDoc As IMxDocument
    Private pMap As IMap
    Private pLayer As ILayer
    Private pFeatLayer As IFeatureLayer
    Private pFeatClass As IFeatureClass
    Private pTable As ITable
    Private pCursor As ICursor
    Private pRow As IRow

    ''' <summary>
    ''' Shared instance fetched when the form is built; its Status flag carries the outcome of
    ''' CreateMicroLayer back to btnCreateLayer_Click.
    ''' </summary>
    Private singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton()
    ''' <summary>
    ''' Folder and file name handed to CreateBasicSBASLayer. Load sets newlayer.shp in the user's
    ''' Personal folder, cmdBrowse_Click replaces both, and the duplicate-file handler in
    ''' CreateMicroLayer replaces the name.
    ''' </summary>
    Private alternateFilePath As String
    Private alternateLayerName As String
#End Region

#Region "Button Events"

    ''' <summary>
    ''' Checks the form for the chosen budget type and hands off to the matching create method; any
    ''' error goes to WriteErrorMsg.
    ''' </summary>
    Private Sub btnCreateLayer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCreateLayer.Click
        On Error GoTo ErrHandler
        Dim j As Short
        Dim i As Integer
        Dim pGL As IGroupLayer
        Dim comp As ICompositeLayer
        Dim pUpdateLayer As ILayer
        Dim chosenLayer As ILayer = Nothing

        If optMicro.Checked Then
            If tbFileName.Text = "" Then
                MsgBox("Please select a path and name for the new data layer.", MsgBoxStyle.Critical, "Save Layer")
                tbFileName.Focus()
                Exit Sub
            Else
                CreateMicroLayer(pMap)
                If singletonSBAS.Status = False Then Exit Sub
            End If
        Else
            ' Set the relation layer...
            For i = 0 To pMap.LayerCount - 1
                ' Check for grouped layers as well
                If TypeOf pMap.Layer(i) Is IGroupLayer Then
                    pGL = pMap.Layer(i)
                    comp = pGL

                    ' Only direct children of a group layer are checked; a group inside a group is
                    ' not opened.
                    For j = 0 To comp.Count - 1
                        pUpdateLayer = comp.Layer(j)
                        If pUpdateLayer.Name = cmbLayer.Text Then
                            ' A later match overwrites an earlier one, so with duplicate names the
                            ' last layer in map order is used.
                            chosenLayer = pUpdateLayer
                        End If
                    Next j
                Else
                    If pMap.Layer(i).Name = cmbLayer.Text Then
                        chosenLayer = pMap.Layer(i)
                    End If
                End If
            Next i

            If cmbLayer.Text <> "" Then
                If tbFileName.Text = "" Then
                    MsgBox("Please select a path and name for the new data layer.", MsgBoxStyle.Critical, "Save Layer")
                    tbFileName.Focus()
                    Exit Sub
                Else
                    ' chosenLayer is passed as found; if no layer carried the text in cmbLayer it
                    ' is still Nothing here.
                    CreateMacroLayer(chosenLayer)
                End If
            Else
                MsgBox("You must select a related Micro Budget Layer.", MsgBoxStyle.Critical, "Related Micro Budget")
                cmbLayer.Focus()
                Exit Sub
            End If
        End If

        ' Refreshes the table of contents and the view. This and Me.Close also run when a create
        ' path exited early with a message, but not after a failed micro layer, whose form stays
        ' open for another file name.
        pDoc.UpdateContents()
        pDoc.ActiveView.Refresh()

        Me.Close()
        Exit Sub

ErrHandler:
        WriteErrorMsg(Err.Number, Err.Description, "btnCreateLayer_Click")
    End Sub

    ''' <summary>
    ''' Builds a macro budget from the selected or all graphics; for cells it also ties the new
    ''' parent layer to the child layer chosen on the form through CreateParentCell.
    ''' </summary>
    Sub CreateMacroLayer(ByRef pChildLayer As ILayer)
        On Error GoTo CreateMacroLayer_Error

        Dim pParentLayer As ILayer
        Dim sMacroLayerName As String
        Dim sGraphicType As String
        Dim macroAlt As SBAS2001.Alternative
        Dim boolAll As Boolean
        Dim pLyrCurrent As ILayer
        Dim strRel As String
        Dim strCriteria As String

        ' GetFormAlternative runs twice here, and each call repeats the name lookup and
        ' SetCurrentAlternative. If no alternative is selected it returns Nothing, and reading
        ' Label then raises an error that lands in CreateMacroLayer_Error.
        macroAlt = GetFormAlternative()
        sMacroLayerName = GetFormAlternative.Label
        sGraphicType = modGraphics.GetSelGraphicType

        ' boolAll stays False when only selected graphics are wanted, and that path first requires
        ' a selection in the view.
        If optAllGraphics.Checked = True Then
            boolAll = True
        Else
            If modGraphics.GetSelGraphicType = "NONE" Then
                MsgBox("No graphics are selected in the view.  Please select graphics and try again.", _
                MsgBoxStyle.Information, "Select Graphics")
                Exit Sub
            End If
        End If

        ' Graphic types other than 3 and 4 are not rejected beforehand here; if creation succeeds
        ' with such a type, neither branch below runs, so the layer gets no attributes and no
        ' suffix.
        If CreateBasicSBASLayer(macroAlt, alternateFilePath, alternateLayerName, _
                                sGraphicType, boolAll, False) = True Then

            If chDeleteAllGraphics.CheckState = CheckState.Checked Then modCommon.ClearGraphics()

            If sGraphicType = "4" Then
                ' Map layer 0 is taken as the layer just created.
                pParentLayer = pMap.Layer(0)
                CreateFeatureAttributes(macroAlt.Id, "macro_cell", False)
                CreateParentCell(pChildLayer, pParentLayer, macroAlt)
                ' Last Steps
                ApplyCellLegend()
                Me.Hide()
                MsgBox("Macro Budget Successfully Created!" & vbCrLf & vbCrLf & _
                "Note:" & vbCrLf & "To edit any 'child' cells contained in the Macro Budget," & _
                vbCrLf & "they will need to be removed from the Macro Budget first.", MsgBoxStyle.Information, _
                "Macro Budget")

                ' The suffix is added only after the message box is dismissed.
                pParentLayer.Name = pParentLayer.Name & " (Macro Budget Cell)"
            ElseIf sGraphicType = "3" Then
                pParentLayer = pMap.Layer(0)
                'Create Macro Budget Layer Attributes
                CreateFeatureAttributes(macroAlt.Id, "flux", False)

                pParentLayer.Name = pParentLayer.Name & " (Macro Budget Flux)"
                Me.Hide()
            End If
        End If
        ' These two steps run whether or not CreateBasicSBASLayer returned True.
        AutoSaveAlternative(macroAlt.Id)
        ZoomToLayer()

        Exit Sub
CreateMacroLayer_Error:
        WriteErrorMsg(Err.Number, Err.Description, "CreateMacroLayer")
    End Sub

    ''' <summary>
    ''' Builds a micro budget layer of fluxes or littoral cells. The pMap parameter and the local
    ''' layer variables shadow the form fields of the same names, so those fields are left
    ''' unchanged.
    ''' </summary>
    Sub CreateMicroLayer(ByRef pMap As IMap)
        On Error GoTo CreateMicroLayer_Error

        Dim selGraphics As String
        Dim theSelAltName As String
        Dim pFeatClass As IFeatureClass
        Dim pFeatLayer As IFeatureLayer
        Dim pLayer As ILayer
        Dim sGraphicType As String
        Dim boolAll As Boolean
        Dim theAltName As String

        ' An unselected alternative makes GetFormAlternative return Nothing, so reading Label
        ' raises error 91, which the handler below answers with a prompt to pick one.
        theSelAltName = GetFormAlternative.Label

        'Get the selected Alternative, the theAlt variable holds what we want.
        theAlternative = CurrentAlternative(theSelAltName)
        ' Type 3 means fluxes and 4 means cells; any other code ends the method here with a
        ' message.
        sGraphicType = GetSelGraphicType()

        If sGraphicType = "3" Then
            selGraphics = "Flux(es)"
        ElseIf sGraphicType = "4" Then
            selGraphics = "Cell(s)"
        Else
            MsgBox("Sorry, the graphics selected in view cannot be used to create a Sediment Budget Layer.", MsgBoxStyle.Critical, "Graphic Type")
            Exit Sub
        End If

        ' Check if all active Graphics or user selected graphics are to be converted.
        If optAllGraphics.Checked = True Then
            boolAll = True
        Else
            If GetSelGraphicType() = "NONE" Then
                MsgBox("No graphics are selected in the view.  Please select graphics and try again.", MsgBoxStyle.Information, "Select Graphics")
                Exit Sub
            End If
        End If

        ' Status is set to True before each attempt and read after it, here and in
        ' btnCreateLayer_Click, to decide whether the form stays open.
        singletonSBAS.Status = True

        ' Create the Layer and Attributes
        If CreateBasicSBASLayer(theAlternative, alternateFilePath, alternateLayerName, sGraphicType, boolAll, False) = True Then
            ' The first map layer is taken as the one just created.
            pLayer = pMap.Layer(0)
            pFeatLayer = pLayer
            pFeatClass = pFeatLayer.FeatureClass

            'Create the attribute table for this new feature layer
            If sGraphicType = 3 Then 'flux
                ' Flux layers get the flux attribute set and arrow symbology; cell layers get the
                ' cell attribute set and the cell legend.
                CreateFeatureAttributes(theAlternative.Id, "flux", False)
                'add the arrow symbology to the new layer
                ArrowAtEnd(pFeatLayer)
                pLayer.Name = pLayer.Name & " (Flux)"
            ElseIf sGraphicType = 4 Then 'littoral cell
                CreateFeatureAttributes(theAlternative.Id, "cell", False)
                ApplyCellLegend()
                pLayer.Name = pLayer.Name & " (Littoral Cell)"
            End If

            If chDeleteAllGraphics.CheckState = CheckState.Checked Then modCommon.ClearGraphics()
            ' On success the form closes here; btnCreateLayer_Click then refreshes the view and
            ' calls Close again.
            Me.Hide()
            Me.Close()
        End If

        If singletonSBAS.Status = False Then
            MsgBox("There has been an error creating this sediment budget layer.  " & _
            "Please try again using a different file name.", MsgBoxStyle.Critical, "Error")
            ' Showing the form again lets the user enter another file name and retry.
            Me.Show()
        End If

        ' These run after a failed creation as well as after a successful one.
        AutoSaveAlternative(theAlternative.Id)
        ZoomToLayer()

        Exit Sub
CreateMicroLayer_Error:
        ' Error -2147220653 is treated as a file that already exists. After the prompt, Resume
        ' runs the failing statement again with the new layer name.
        If Err.Number = -2147220653 Then 'File Already Exists
            MsgBox("File of same name already exists.  Please use other filename.", MsgBoxStyle.Critical, "Duplicate Filename")
            alternateLayerName = InputBox("Enter Name for new Layer/Sediment Budget", "New Layer")
            Resume
        ElseIf Err.Number = 91 Then ' If none of the Alternative found in List
            MsgBox("Please SELECT an Alternative from the list.", MsgBoxStyle.Information, "Select Alternative")
            Exit Sub
        Else
            WriteErrorMsg(Err.Number, Err.Description, "CreateMicroLayer")
            ' Any other error is logged and the form closes.
            Me.Hide()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Maps the name in cmbAltName to an ID through strAltArray by comparing trimmed names, makes
    ''' that alternative current in the SBAS object and returns it. With duplicate names the last
    ''' match in the array wins. An empty box gives a message and Nothing. After a logged error the
    ''' function returns whatever was assigned so far, which is Nothing if the error came before
    ''' SetCurrentAlternative.
    ''' </summary>
    Function GetFormAlternative() As SBAS2001.Alternative
        On Error GoTo ErrHandler
        Dim strAltNameSelected As String = String.Empty
        Dim intArrayCounter As Short
        Dim tempAltName As String
        Dim strID As String = String.Empty

        If String.IsNullOrEmpty(Me.cmbAltName.Text) Then
            MsgBox("You must first select an Alternative to continue.", MsgBoxStyle.Information, "Select Alternative")
            Return Nothing
        End If

        strAltNameSelected = Me.cmbAltName.Text

        For intArrayCounter = 0 To UBound(strAltArray)
            tempAltName = strAltArray(intArrayCounter).AltName
            If Trim(tempAltName) = Trim(strAltNameSelected) Then
                strID = strAltArray(intArrayCounter).ID
            End If
        Next

        'Apply the alternative
        GetFormAlternative = singletonSBAS.SBAS.SetCurrentAlternative(strID)

        'Copied from graphics.vb ApplyAttributes
        If singletonSBAS.UseAttribDefaults = "CUSTOM" Then
            'setup default attribute values
            singletonSBAS.InitDefaultFeatureClassAttributes()
        End If

        Exit Function
ErrHandler:
        WriteErrorMsg(Err.Number, Err.Description, "GetFormAlternative")
    End Function

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Any change to the alternative box enables the create button; no code here sets it back to
    ''' False.
    ''' </summary>
    Private Sub cmbAltName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAltName.TextChanged
        btnCreateLayer.Enabled = True
    End Sub

    Private Sub cmbAltName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAltName.SelectedIndexChanged
        btnCreateLayer.Enabled = True
    End Sub

    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        ' The filter pairs a description with a pattern, separated by a bar, so the save dialog
        ' offers only .shp files.
        Dim buf As String = "ESRI Shapefile (*.shp)"

        buf = buf & "|*.shp"

        Me.CommonDialog1Save.Filter = buf
        If Me.CommonDialog1Save.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        Me.tbFileName.Text = Me.CommonDialog1Save.FileName

        ' Splits the chosen path for CreateBasicSBASLayer. For example, C:\data\beach.shp gives
        ' name beach.shp and folder C:\data. A cancelled dialog leaves the box and the path as
        ' they were.
        Me.alternateLayerName = System.IO.Path.GetFileName(Me.CommonDialog1Save.FileName)
        Me.alternateFilePath = System.IO.Path.GetDirectoryName(Me.CommonDialog1Save.FileName)

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs when the form opens. It refreshes attribute defaults and app hooks in the singleton
    ''' before reading Doc and Map, then fills both combo boxes.
    ''' </summary>
    Private Sub frmNewBudget_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler

        Dim i As Short
        Dim j As Short
        Dim intLayerCountCell As Short
        Dim cellLayerCount As Short
        Dim intNumberAlternatives As Short
        Dim pGL As IGroupLayer
        Dim Comp As ICompositeLayer
        Dim pUpdateLayer As ILayer
        Dim strAlternativeName As String = String.Empty

        'setup default attribute values
        singletonSBAS.InitDefaultFeatureClassAttributes()

        'Set SBAS Class Variables
        singletonSBAS.SetAppHooksViaAppROT()
        pDoc = singletonSBAS.Doc
        pMap = singletonSBAS.Map

        intNumberAlternatives = singletonSBAS.SBAS.GetNumberAlternatives

        ' Default write target until Browse is used.
        Me.alternateLayerName = "newlayer.shp"
        Me.alternateFilePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)


        'Make sure that alternatives exist.
        If intNumberAlternatives > 0 Then
            'Check each alternative and add to combo box
            For i = 0 To UBound(strAltArray)
                ' Only names that pass isWord or IsNumeric after trimming are listed.
                ' strAlternativeName still ends up holding the last array entry's name, listed or
                ' not, and that name becomes the default choice below.
                strAlternativeName = strAltArray(i).AltName
                'Add the alternative names to combobox.
                If isWord(Trim(strAlternativeName)) Or _
                IsNumeric(Trim(strAlternativeName)) Then
                    Me.cmbAltName.Items.Add(Trim(strAlternativeName))
                End If
            Next

            'Check to see if we have items in the combobox
            If Me.cmbAltName.Items.Count = 0 Then
                ' If no name passed the filter, the form closes right away.
                MsgBox("Error Loading Alternative in form.", MsgBoxStyle.Critical, "Alternative Error")
                Me.Hide()
                Me.Close()
                Exit Sub
            End If

            ' Collects cell layers for the macro option, both top-level ones and direct children
            ' of group layers. Check_IsCellLayer gets the map index, a group flag and, for groups,
            ' the child index.
            For j = 0 To pMap.LayerCount - 1
                ' Check for grouped layers as well
                If TypeOf pMap.Layer(j) Is IGroupLayer Then
                    pGL = pMap.Layer(j)
                    Comp = pGL

                    For i = 0 To Comp.Count - 1
                        pUpdateLayer = Comp.Layer(i) ' This is layer that you want to change.
                        If Check_IsCellLayer(j, True, i) = True Then
                            ' Layers whose names start with Confidence are skipped even when
                            ' Check_IsCellLayer accepts them.
                            If Not Strings.Left(pUpdateLayer.Name, 10) = "Confidence" Then
                                cellLayerCount = cellLayerCount + 1
                                ' Load the combo box with the Cell Layer Names
                                cmbLayer.Items.Add(pUpdateLayer.Name)
                            End If
                        End If
                    Next i
                Else
                    If Check_IsCellLayer(j, False) = True Then
                        If Not Strings.Left(pMap.Layer(j).Name, 10) = "Confidence" Then
                            cellLayerCount = cellLayerCount + 1
                            ' Load the combo box with the Cell Layer Names
                            cmbLayer.Items.Add(pMap.Layer(j).Name)
                        End If
                    End If
                End If
            Next j

        End If ' Number alternatives > 0.

        ' Lock Option Macro if no cell layers
        If cellLayerCount < 1 Then optMacro.Enabled = False

        ' Set the default alternative
        cmbAltName.Text = Trim(strAlternativeName)
        ' Set the default values for the filename.txt box
        ' The box shows DefaultPath, while the write target stays the defaults set above until
        ' Browse.
        tbFileName.Text = singletonSBAS.DefaultPath


        Exit Sub
ErrHandler:
        ' Error 9 is handled by giving strAltArray a single element and resuming after the failing
        ' statement; other errors show a message and end Load.
        If Err.Number = 9 Then ' No items in sbas array
            ReDim strAltArray(0)
            Resume Next
        Else
            MsgBox("Form_Load: " & Err.Number & "  " & Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the sender becomes checked, then clears the other graphics option;
    ''' optSelGraphics_CheckedChanged mirrors this.
    ''' </summary>
    Private Sub optAllGraphics_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAllGraphics.CheckedChanged
        If eventSender.Checked Then
            If optAllGraphics.Checked Then
                optSelGraphics.Checked = False
            Else
                optSelGraphics.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking macro enables the related-layer box and sets its colors, which are given as OLE
    ''' color values.
    ''' </summary>
    Private Sub optMacro_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMacro.CheckedChanged
        If eventSender.Checked Then
            If optMacro.Checked Then
                cmbLayer.Enabled = True
                cmbLayer.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                lblMicroLayer.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Checking micro only recolors optMacro; cmbLayer stays enabled, but the micro path in
    ''' btnCreateLayer_Click never reads it.
    ''' </summary>
    Private Sub optMicro_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMicro.CheckedChanged

        If eventSender.Checked Then
            If optMacro.Checked Then
                'all of this is handled in the optMacro function.
            Else
                optMacro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0C0C0)
            End If
        End If
    End Sub

    Private Sub optSelGraphics_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSelGraphics.CheckedChanged
        If eventSender.Checked Then
            If optSelGraphics.Checked Then
                optAllGraphics.Checked = False
            Else
                optAllGraphics.Checked = True
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Empty handler; both create methods read the checkbox directly after a layer is made.
    ''' </summary>
    Private Sub chDeleteAllGraphics_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chDeleteAllGraphics.CheckedChanged
    End Sub

End Class
