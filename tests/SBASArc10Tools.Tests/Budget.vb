Imports ESRI.ArcGIS.Carto
Imports SBAS_Arc10_Tools

''' <summary>
''' Budget layers made through the add-in's own job, as a user makes them: graphics drawn and selected,
''' Convert Graphics to Layer, frmNewBudget answered (Browse to the path, Create). When the engine has no
''' alternative yet the job asks for one and gets "ALT"; otherwise the last alternative of the session is used.
''' </summary>
Public Module Budget
    ''' <summary>A new cell layer &lt;folder&gt;/&lt;name&gt;.shp from the POLYGON wkts; returns the new top layer.</summary>
    Public Function Cells(folder As String, name As String, ParamArray wkts() As String) As IFeatureLayer
        Return Convert(folder, name, wkts)
    End Function

    ''' <summary>A new flux layer &lt;folder&gt;/&lt;name&gt;.shp from the LINESTRING wkts; returns the new top layer.</summary>
    Public Function Fluxes(folder As String, name As String, ParamArray wkts() As String) As IFeatureLayer
        Return Convert(folder, name, wkts)
    End Function

    ''' <summary>The answer to frmNewBudget: Macro with the related cell layer when given, Browse to path (its save dialog answered), Create; run after the answer returns so their dialogs get answered too.</summary>
    Public Function NewBudget(path As String, Optional relatedCellLayer As String = Nothing) As Action(Of Form)
        Return Sub(f) f.BeginInvoke(Sub()
                                        Dim form = DirectCast(f, frmNewBudget)
                                        If relatedCellLayer IsNot Nothing Then form.optMacro.Checked = True : form.cmbLayer.Text = relatedCellLayer
                                        form.CommonDialog1Save.FileName = path
                                        Dialogs.Answer(Dialogs.Press("Save"))
                                        Dialogs.Click(form, "Browse ...")
                                        Dialogs.Click(form, "Create New Layer")
                                        form.Dispose()   ' the job never disposes it; under Mono its finalizer would lay it out after GDI+ is gone
                                    End Sub)
    End Function

    Private Function Convert(folder As String, name As String, wkts() As String) As IFeatureLayer
        For Each w In wkts : Host.AddGraphic(w) : Next
        Host.SelectAllGraphics()
        Dim steps As New List(Of Action(Of Form))
        If Singleton.SBAS.GetNumberAlternatives() < 1 Then steps.Add(Dialogs.Type("ALT"))
        steps.Add(NewBudget(IO.Path.Combine(folder, name & ".shp")))
        Click(Of ConvertGraphicsToLayer)(steps.ToArray())
        Return DirectCast(Host.Map.Layer(0), IFeatureLayer)
    End Function
End Module
