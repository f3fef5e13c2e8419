Imports SBAS2001

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Loads the alternative of the first SBAS layer, then sets end arrows on vector SBAS layers and
''' legends on cell layers.
''' </summary>
Public Class AltLoad
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Private singletonSBAS As frmSingletonSBAS

    Public Sub New()
        singletonSBAS = frmSingletonSBAS.GetSingleton
    End Sub

    Protected Overrides Sub OnUpdate()

    End Sub

    Protected Overrides Sub OnClick()
        MyBase.OnClick()
        LoadAlt()
    End Sub

    Private Sub LoadAlt()
        ' Errors jump to the handler without resuming, so one failing layer stops styling for all
        ' later layers.
        On Error GoTo ErrorHandler
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pGrpLayer As IGroupLayer
        Dim pcLayer As ICompositeLayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pLayer As ILayer
        Dim fFInterchg As frmFieldInterchange
        Dim lyrIndex As Short
        Dim sublayerIndex As Short
        Dim Index As Short
        Dim bolIsGroup As Boolean
        Dim cellLayerIndex As Short
        Dim bolIsCellLayer As Boolean


        pMxDoc = singletonSBAS.Doc
        pMap = pMxDoc.FocusMap
        'check if any layers are in the TOC
        If pMap.LayerCount < 1 Then
            ' An empty map stops here, before the default attributes are reset or anything is
            ' loaded.
            MsgBox("Please add SBAS layers to the Table of Contents, then load the associated Alternative.", _
                   vbCritical, "Missing SBAS Layers")
            Exit Sub
        End If
        Call singletonSBAS.SetDefaultAttributes()

        'Load Alternative from FIRST SBAS Layer found
        Dim res As Short = 0
        ' Loading happens once, before the styling loop. The loop only styles and never loads.
        Call FindSBASLayer_LoadAlt(pMap)

        'loop map's layers; check if layer is an SBAS Cell layer
        'if not a cell layer check if it is an SBAS Vector Layer and set arrow
        For lyrIndex = 0 To pMap.LayerCount - 1
            If TypeOf pMap(lyrIndex) Is IGroupLayer Then
                pGrpLayer = pMap(lyrIndex) 'cast to group layer
                pcLayer = pGrpLayer 'cast to composite layer
                Dim rec As Integer
                For sublayerIndex = 0 To pcLayer.Count - 1
                    pLayer = pcLayer.Layer(sublayerIndex)
                    ' Layers are identified by top-level and sublayer index, so these must match
                    ' the layer held in pLayer.
                    If Check_IsSBASLayer(lyrIndex, True, sublayerIndex) Then
                        bolIsCellLayer = Check_IsCellLayer(lyrIndex, True, sublayerIndex)
                        If bolIsCellLayer = False Then
                            'set arrows
                            pFeatureLayer = pLayer
                            Call ArrowAtEnd(pFeatureLayer)
                        ElseIf bolIsCellLayer = True Then
                            'set cell layer legend
                            Call ApplyCellLegend(pLayer)
                        End If
                    End If 'check is sbas layer
                Next 'loop through group layers
            Else
                ' Top-level layers are checked with the group flag False and sublayer index 0.
                If Check_IsSBASLayer(lyrIndex, False, 0) Then
                    bolIsCellLayer = Check_IsCellLayer(lyrIndex, False, 0)
                    If bolIsCellLayer = False Then
                        'set arrows
                        pFeatureLayer = pMap.Layer(lyrIndex)
                        Call ArrowAtEnd(pFeatureLayer)
                    ElseIf bolIsCellLayer = True Then
                        'set cell layer legend
                        pLayer = pMap.Layer(lyrIndex)
                        Call ApplyCellLegend(pLayer)
                    End If
                End If 'test if sbas layer
            End If 'test if group layer 
        Next

        Exit Sub

ErrorHandler:
        ' This code is read as a missing file-location field and opens the field interchange form.
        If Err.Number = -2147467261 Then
            MsgBox("Field Attribute for SBAS File Location Not Found." & vbNewLine _
                   & "Please set field interchange properties and try again.", vbCritical, "Field Not Found")
            fFInterchg = New frmFieldInterchange
            fFInterchg.Show()
            Exit Sub
        ElseIf Err.Number <> 13 Then
            ' Error 13 falls through silently. Other codes are logged as clsAltLoad.
            Call WriteErrorMsg(CStr(Err.Number), Err.Description, "clsAltLoad")
        End If
    End Sub

End Class
