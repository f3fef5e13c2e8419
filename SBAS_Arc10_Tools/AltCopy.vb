Imports SBAS2001

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Copies the loaded alternative through frmAltCopy. When no alternative is loaded yet, it loads
''' one from the map's SBAS layers and styles them instead, as AltLoad does.
''' </summary>
Public Class AltCopy
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    ' ArcMap Editor/ GraphicContainer framework object
    Private m_pApp As IApplication
    Private m_pEd As IEditor
    Private m_pGraphContSel As IGraphicsContainerSelect
    Private m_pMXDoc As IMxDocument
    Private singletonSBAS As frmSingletonSBAS

    Public Sub New()
        ' Initials
        singletonSBAS = frmSingletonSBAS.GetSingleton

        m_pApp = My.ArcMap.Application

    End Sub

    Protected Overrides Sub OnClick()
        CopyAlternative()
    End Sub

    Private Sub CopyAlternative()
        ' Any error jumps to the handler with no resume, so layers after the failing one are left
        ' unstyled.
        On Error GoTo ErrorHandler
        Dim fAltCopy As frmAltCopy
        Dim fFInterchg As frmFieldInterchange
        Dim pGrpLayer As IGroupLayer
        Dim pcLayer As ICompositeLayer
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pLayer As ILayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pApp As IApplication
        Dim i As Integer
        Dim r As Integer
        Dim ThereIsGraphic As Boolean
        Dim lyrIndex As Integer
        Dim sublayerIndex As Integer
        Dim Index As Short
        Dim bolIsGroup As Boolean
        Dim cellLayerIndex As Short
        Dim bolIsCellLayer As Boolean
        Dim thePath As String

        'check to see that an Alternative is already loaded or if this is the the first alternative,
        'there is at least one sbas layer in TOC
        If singletonSBAS.SBAS.GetNumberAlternatives = 0 Then
            ' Copying needs a loaded alternative. With none, this branch only loads one, and once
            ' one is loaded the next click opens the copy form.
            pApp = singletonSBAS.App
            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap
            'check if any layers are in the TOC
            If pMap.LayerCount < 1 Then
                MsgBox("Please add SBAS layers to the Table of Contents, then load the associated Alternative.", _
                       vbCritical, "Missing SBAS Layers")
                Exit Sub
            End If
            Call singletonSBAS.SetDefaultAttributes()

            'Load Alternative from FIRST SBAS Layer found
            Dim res As Short = 0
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
                        ' The check takes the top-level index and the sublayer index, not the
                        ' layer object, so both must address the same layer held in pLayer.
                        If Check_IsSBASLayer(lyrIndex, True, sublayerIndex) Then
                            bolIsCellLayer = Check_IsCellLayer(lyrIndex, True, sublayerIndex)
                            If bolIsCellLayer = False Then
                                'set arrows
                                pFeatureLayer = pLayer
                                ' pLayer is cast implicitly to a feature layer. A layer that is
                                ' not one raises an error and leaves through the handler.
                                Call ArrowAtEnd(pFeatureLayer)
                            ElseIf bolIsCellLayer = True Then
                                'set cell layer legend
                                Call ApplyCellLegend(pLayer)
                            End If
                        End If 'check is sbas layer
                    Next 'loop through group layers
                Else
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
        Else
            ' Modeless, so the button returns at once and each click creates a new form.
            fAltCopy = New frmAltCopy
            fAltCopy.Show()
        End If
        Exit Sub

ErrorHandler:
        ' This code is taken to mean the file-location field is missing, so the user is sent to
        ' the field interchange settings instead of getting a log entry.
        If Err.Number = -2147467261 Then
            MsgBox("Field Attribute for SBAS File Location Not Found." & vbNewLine _
                                   & "Please set field interchange properties and try again.", vbCritical, "Field Not Found")
            fFInterchg = New frmFieldInterchange
            fFInterchg.Show()
            Exit Sub
        ElseIf Err.Number <> 13 Then
            ' Error 13 ends the routine with no message. Every other code is logged under the name
            ' clsAltCopy_Click.
            Call WriteErrorMsg(CStr(Err.Number), Err.Description, "clsAltCopy_Click")
        End If

    End Sub

End Class
