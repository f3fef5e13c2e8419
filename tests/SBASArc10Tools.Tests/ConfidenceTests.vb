Imports ESRI.ArcGIS.Carto
Imports SBAS_Arc10_Tools
Imports Xunit

''' <summary>
''' Tests the add-in's confidence, zoom, preferences and field interchange jobs, driving them
''' through their forms much as a user would. Each test writes shapefile layers into a data folder
''' and runs a command with Click(Of T). It then checks three things: the form contents, the
''' attributes read back from disk through NetTopologySuite, and the names and settings kept on
''' Singleton. Dispose puts that shared state back between tests. Rate saves a rating for one list
''' row, and Ratings reads the saved CONFIDENCE column from the file.
''' </summary>
Public Class ConfidenceTests
    Inherits AddInTest
    Implements IDisposable

    ''' <summary>The field names, engine settings and layer picked in the table of contents outlive a test.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Host.SelectLayer(Nothing)
        ' Restores the default field names, which the field interchange test replaces with custom
        ' ones (UseAttribDefaults becomes CUSTOM there).
        Singleton.InitDefaultFeatureClassAttributes()
        ' Units and uncertainty method go back to 1 because the preferences test leaves both at 2
        ' in the shared engine, and every later test would inherit that.
        Singleton.SBAS.QUnitsofMeasurement = 1
        Singleton.SBAS.UncertaintyMethod = 1
    End Sub

    ''' <summary>
    ''' Two 10 by 10 squares sharing the edge x = 10: WestCell covers x 0 to 10 and EastCell x 10 to
    ''' 20, both y 0 to 10.
    ''' </summary>
    Private Const WestCell = "POLYGON((0 0,10 0,10 10,0 10,0 0))", EastCell = "POLYGON((10 0,20 0,20 10,10 10,10 0))"

    Private Shared Function Ratings(layer As IFeatureLayer) As String()
        ' The shapefile is read from the layer's workspace folder under the feature class's alias,
        ' so the check sees what was saved to disk rather than what the layer holds.
        Dim path = DirectCast(layer.FeatureClass, ESRI.ArcGIS.Geodatabase.IDataset).Workspace.PathName
        ' Trim removes the space padding of the dBASE text field, so a row written as a single
        ' space reads as an empty string.
        Return NetTopologySuite.IO.Esri.Shapefile.ReadAllFeatures(IO.Path.Combine(path, layer.FeatureClass.AliasName & ".shp")) _
            .Select(Function(f) CStr(f.Attributes("CONFIDENCE")).Trim()).ToArray()
    End Function

    Private Shared Sub Rate(frm As frmConfidence, item As Integer, rating As RadioButton)
        ' The row is selected first so the form loads that feature; the radio button checked next
        ' and the save then both apply to it.
        frm.lstValues.SelectedIndex = item
        rating.Checked = True
        frm.cmdSave.PerformClick()
    End Sub

    <Fact>
    Public Sub SetConfidenceListsCellLayersAlsoInGroupsSelectsThePickedFeatureAndWritesItsRating()
        Dim north = Budget.Cells(DataFolder(), "NORTH", WestCell)
        ' SOUTH gets one cell per polygon, listed below as SOUTH_1 and SOUTH_2.
        Dim south = Budget.Cells(DataFolder(), "SOUTH", WestCell, EastCell)
        Dim group As New GroupLayer With {.Name = "GROUP"}
        ' SOUTH is moved into a group and the dialog must still list it. The group is added last,
        ' so it lies above NORTH, which is why SOUTH comes first in the combo.
        Host.Map.DeleteLayer(south) : group.Add(south) : Host.Map.AddLayer(group)

        ' Seen is cleared so that Single() below sees only the message from the empty save.
        Dialogs.Seen.Clear()
        Click(Of SetConfidenceLevel)()
        Dim frm = Dialogs.OpenForm(Of frmConfidence)()
        Assert.Equal({south.Name, north.Name}, frm.cmbLayer.Items.Cast(Of String)())
        frm.cmbLayer.SelectedItem = south.Name
        Assert.Equal({"SOUTH_1", "SOUTH_2"}, frm.lstValues.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))

        ' Saving with no row selected only shows a message and writes nothing.
        frm.cmdSave.PerformClick()
        Assert.Equal("Please select a feature in the list to edit.", Dialogs.Seen.Single())

        ' _optConf_0 stands for High and _optConf_2 for Low, as the file check below shows.
        Rate(frm, 0, frm._optConf_0)
        Rate(frm, 1, frm._optConf_2)
        Assert.Equal({"High", "Low"}, Ratings(south))
        ' Each row's Tag follows the rating just written, so the list agrees with the file without
        ' a reload.
        Assert.Equal({"High", "Low"}, frm.lstValues.Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)))
        ' Reselecting a saved row puts its rating back on the radio buttons and selects that
        ' feature on the map, as the status text and the selection set both show.
        frm.lstValues.SelectedIndex = 0
        Assert.True(frm._optConf_0.Checked)
        Assert.Contains(south.Name & ": 1 selected", Host.Status)
        Dim picked As ESRI.ArcGIS.Geodatabase.ICursor = Nothing
        ' A Nothing filter returns every selected row, and the cursor comes back through the ByRef
        ' argument.
        DirectCast(south, IFeatureSelection).SelectionSet.Search(Nothing, False, picked)
        Assert.Equal("SOUTH_1", picked.NextRow().Value(picked.FindField("NAME")))

        frm.lstValues.SelectedIndex = -1   ' as when the list is cleared: No Data is shown
        Assert.True(frm._optConf_3.Checked)
    End Sub

    <Fact>
    Public Sub ShowConfidenceAddsACopyOnTheSameShapefileWithTheConfidenceLegendOnce()
        Dim cells = Budget.Cells(DataFolder(), "CELLS", WestCell)
        Dialogs.Seen.Clear()
        ' The copy goes to the top of the map and shares the cell layer's feature class, so saved
        ' ratings appear in both. Only the copy gets the four-value CONFIDENCE legend.
        Click(Of ShowConfidence)()
        Dim copy = DirectCast(Host.Map.Layer(0), IGeoFeatureLayer)
        Assert.Equal("Confidence: " & cells.Name, copy.Name)
        Assert.Same(cells.FeatureClass, copy.FeatureClass)
        Dim legend = Assert.IsType(Of UniqueValueRenderer)(copy.Renderer)
        Assert.Equal({"CONFIDENCE"}, legend.Field)
        Assert.Equal({"High", "Medium", "Low", "No Data"}, legend.Labels)
        Assert.IsNotType(Of UniqueValueRenderer)(DirectCast(cells, IGeoFeatureLayer).Renderer)

        Click(Of SetConfidenceLevel)()
        ' Showing again from the confidence form is refused with a message, so the map keeps just
        ' the cell layer and its one copy.
        Dialogs.OpenForm(Of frmConfidence)().cmdShow.PerformClick()
        Assert.Equal("Confidence Layer already loaded in Table of Contents.", Dialogs.Seen.Single())
        Assert.Equal(2, Host.Map.LayerCount)
    End Sub

    <Fact>
    Public Sub WithNoCellLayerTheConfidenceJobsSaySoAndSetOpensTheFieldInterchange()
        ' On an empty map each job shows its own message, in the order clicked.
        Click(Of ShowConfidence)()
        Click(Of SetConfidenceLevel)()
        Assert.Equal({"No SBAS Cell layer was found in the table of contents." & vbNewLine & "Please add in a cell layer and try again.",
                      "No SBAS layers exist in the table of contents.  Check SBAS-A interchange values."}, Dialogs.Seen)
        ' The confidence form must either never have opened or have been closed and disposed; If
        ' counts a Nothing form as passing.
        Assert.True(If(Dialogs.OpenForm(Of frmConfidence)()?.IsDisposed, True))
        Assert.NotNull(Dialogs.OpenForm(Of frmFieldInterchange)())
    End Sub

    <Fact>
    Public Sub ZoomToLayerTakesTheSelectedLayersExtentAndDoesNothingWithoutOne()
        Dim west = Budget.Cells(DataFolder(), "WEST", WestCell)
        ' EAST spans x 30 to 40 and y 5 to 25, so its extent differs from WEST's in every figure.
        Dim east = Budget.Cells(DataFolder(), "EAST", "POLYGON((30 5,40 5,40 25,30 25,30 5))")
        Host.SelectLayer(west)
        Click(Of ZoomToLayerButton)()
        Assert.EndsWith("Extent: 0, 0 – 10, 10", Host.Status)

        ' With no layer picked the job does nothing, so the status still shows WEST's extent from
        ' the click before.
        Host.SelectLayer(Nothing)
        Click(Of ZoomToLayerButton)()
        Assert.EndsWith("Extent: 0, 0 – 10, 10", Host.Status)
        Host.SelectLayer(east)
        Click(Of ZoomToLayerButton)()
        Assert.EndsWith("Extent: 30, 5 – 40, 25", Host.Status)
    End Sub

    ''' <summary>
    ''' Builds an answer for the preferences dialog: both combos are set by item text, then the
    ''' named button is pressed.
    ''' </summary>
    Private Shared Function Choose(units As String, method As String, button As String) As Action(Of Form)
        Return Sub(f)
                   Dialogs.Find(Of ComboBox)(f, "cmbUnits").SelectedItem = units
                   Dialogs.Find(Of ComboBox)(f, "cmbUncertainty").SelectedItem = method
                   Dialogs.Click(f, button)
               End Sub
    End Function

    <Fact>
    Public Sub PreferencesOkSetsTheEngineUnitsAndMethodWhichShowOnReopeningAndCancelKeepsThem()
        ' Cubic Yards Per Year and Maximum are each stored as the Short 2 in the engine.
        Click(Of Preferences)(Choose("Cubic Yards Per Year", "Maximum", "OK"))
        Assert.Equal(2S, Singleton.SBAS.QUnitsofMeasurement)
        Assert.Equal(2S, Singleton.SBAS.UncertaintyMethod)

        Dim shown As String = Nothing
        ' The combos' text is read before the answer changes them, showing what the dialog loads
        ' on opening. Cancel must then leave the engine's 2s untouched.
        Click(Of Preferences)(Sub(f)
                                  shown = Dialogs.Find(Of ComboBox)(f, "cmbUnits").Text & "/" & Dialogs.Find(Of ComboBox)(f, "cmbUncertainty").Text
                                  Choose("Cubic Meters", "Root Mean Square", "Cancel")(f)
                              End Sub)
        Assert.Equal("Cubic Yards Per Year/Maximum", shown)
        Assert.Equal(2S, Singleton.SBAS.QUnitsofMeasurement)
        Assert.Equal(2S, Singleton.SBAS.UncertaintyMethod)
    End Sub

    ''' <summary>The user's own layer whose .sbd path field is named SBD_PATH (written here, as it comes from elsewhere).</summary>
    Private Shared Function SbdPathLayer(path As String, wkt As String, altId As String, sbd As String, valueField As String) As String
        ' Only the value field differs between the cell and flux layers; CONFIDENCE holds a single
        ' space.
        Dim attrs As New NetTopologySuite.Features.AttributesTable From {
            {"ALT_NAME", "FIELDALT"}, {"ALT_ID", altId}, {"ID", "1"}, {"NAME", "ONE"}, {valueField, 0.0}, {"CONFIDENCE", " "}, {"SBD_PATH", sbd}}
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures({New NetTopologySuite.Features.Feature(New NetTopologySuite.IO.WKTReader().Read(wkt), attrs)}, path)
        Return path
    End Function

    <Fact>
    Public Sub FieldInterchangeAppliesCustomNamesSoLoadAlternativeFindsTheRenamedSbasFileField()
        Dim folder = DataFolder(), sbd = IO.Path.Combine(folder, "FIELDALT.SBD"), ok As Boolean
        ' The alternative is saved to an .SBD file and the engine cleared, so the load below can
        ' only succeed by reading that file through the field named SBD_PATH.
        Dim altId = Singleton.SBAS.CreateAlternative("FIELDALT", ok)
        Singleton.SBAS.SetCurrentAlternative(altId)
        Singleton.SBAS.SaveData(sbd)
        Singleton.SBAS.Clear()
        Host.AddData({SbdPathLayer(IO.Path.Combine(folder, "CELLS.shp"), WestCell, altId, sbd, "RESIDUAL"),
                      SbdPathLayer(IO.Path.Combine(folder, "FLUX.shp"), "LINESTRING(0 0,10 10)", altId, sbd, "QVALUE")})

        ' Under the default field names the path field is not found, so the load reports it and
        ' opens the field interchange.
        Click(Of AltLoad)()
        Assert.StartsWith("Field Attribute for SBAS File Location Not Found.", Dialogs.Seen.First())
        Dim frm = Dialogs.OpenForm(Of frmFieldInterchange)()
        frm.cmbCell.SelectedItem = "CELLS"
        frm.cmbFlux.SelectedItem = "FLUX"
        Assert.Contains("SBD_PATH", frm.cmbSBASFile.Items.Cast(Of String)())
        Assert.Contains("QVALUE", frm.cmbQValue.Items.Cast(Of String)())
        frm.cmbSBASFile.SelectedItem = "SBD_PATH"
        ' Apply stores the picked names on Singleton and switches it to CUSTOM.
        frm.cmdApply.PerformClick()
        Assert.Equal({"CUSTOM", "SBD_PATH", "QVALUE", "ALT_ID"}, {Singleton.UseAttribDefaults, Singleton.SBASFld, Singleton.QValFld, Singleton.AltIDFld})

        ' Another job runs in between, and the load that follows still uses the custom names.
        Click(Of SetConfidenceLevel)()
        Dialogs.OpenForm(Of frmConfidence)().Close()
        Dialogs.Seen.Clear()
        Click(Of AltLoad)()
        Assert.Equal("Alternative: FIELDALT, from " & sbd & vbNewLine & "has successfully loaded for layer: CELLS.", Dialogs.Seen.Single())
        Assert.Equal("FIELDALT", Singleton.SBAS.GetAlternative(altId).Label)
    End Sub

    <Fact>
    Public Sub FieldInterchangeLoadsTheFieldsOfACellLayerInAGroupOnceHoweverOftenItIsPicked()
        Dim folder = DataFolder()
        Host.AddData({SbdPathLayer(IO.Path.Combine(folder, "CELLS.shp"), WestCell, "{1}", IO.Path.Combine(folder, "X.SBD"), "RESIDUAL")})
        Dim cells = Host.Map.Layer(0), group As New GroupLayer With {.Name = "GROUP"}
        ' CELLS sits in a group beneath an empty inner group, so the form must look past a nested
        ' group to find it.
        Host.Map.DeleteLayer(cells) : group.Add(New GroupLayer With {.Name = "INNER"}) : group.Add(cells) : Host.Map.AddLayer(group)

        Click(Of AltLoad)()
        Dim frm = Dialogs.OpenForm(Of frmFieldInterchange)()
        frm.cmbCell.SelectedItem = "CELLS"
        ' Picking CELLS, clearing the pick and picking it again must not add its fields to the
        ' combos twice.
        frm.cmbCell.SelectedIndex = -1
        frm.cmbCell.SelectedItem = "CELLS"
        Assert.Equal(1, frm.cmbSBASFile.Items.Cast(Of String)().Count(Function(n) n = "SBD_PATH"))
        Assert.Equal(1, frm.cmbFeatName.Items.Cast(Of String)().Count(Function(n) n = "NAME"))
    End Sub
End Class
