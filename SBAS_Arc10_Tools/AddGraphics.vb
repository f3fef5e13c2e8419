' Toolbar button that checks the ArcMap selection before opening the add-cells form. On click it
' needs a feature layer selected in the Table of Contents and at least one selected graphic; it
' shows a message and stops at the first check that fails. The constructor stores the editor
' extension and the graphics container of the active view at creation time. The click reads the
' document through the shared singleton's application.
Imports SBAS2001

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class AddGraphics
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    ' ArcMap Editor/ GraphicContainer framework object
    Private m_pApp As IApplication
    Private m_pEd As IEditor
    Private m_pGraphContSel As IGraphicsContainerSelect
    Private m_pMXDoc As IMxDocument
    Private pApp As IApplication
    Private singletonSBAS As frmSingletonSBAS

    Public Sub New()
        ' Initials
        singletonSBAS = frmSingletonSBAS.GetSingleton

        ' Get editor extension
        m_pApp = My.ArcMap.Application
        m_pEd = m_pApp.FindExtensionByName("ESRI Object Editor")

        ' Get graphic container select for later use
        m_pMXDoc = m_pApp.Document
        Dim pActiveView = m_pMXDoc.ActiveView
        Dim pGraphCont = pActiveView.GraphicsContainer
        ' This keeps the container of the view that was active when the button was built; a later
        ' change of active view does not update this field.
        m_pGraphContSel = pGraphCont
    End Sub

    Protected Overrides Sub OnClick()
        ConvertGraphicToFeature()
    End Sub

    Private Sub ConvertGraphicToFeature()
        Dim f As frmAddCells
        Dim pLayer As ILayer
        Dim pFeatureLayer As IFeatureLayer
        Dim theType As String
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        'set reference to the singleton app
        pApp = singletonSBAS.App
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pLayer = pMxDoc.SelectedLayer
        'check if a feature layer is selected in the Table of Contents
        If pLayer Is Nothing Then
            MsgBox("Please select a layer in the Table of Contents.", vbInformation, "Select Layer")
            Exit Sub
        End If
        ' This tests only the interface, so any feature layer passes; nothing here checks that it
        ' is a sediment budget layer.
        If Not TypeOf (pLayer) Is IFeatureLayer Then
            MsgBox("Please select a vector sediment budget layer in the Table of Contents.", _
                   vbInformation, "Select Layer")
            Exit Sub
        End If

        'check if a graphic is selected
        theType = GetSelGraphicType()
        ' Only the exact string "NONE" stops the command; any other value returned lets the form
        ' open.
        If theType = "NONE" Then
            MsgBox("This command requires one or more graphics to be selected in the data frame.",
                   vbInformation, "No Graphics Selected")
            Exit Sub
        End If

        f = New frmAddCells
        ' Show is modeless, so this method returns while the form is still open.
        f.Show()

    End Sub


End Class
