' Reports the geometry type shared by every graphic element selected in the focus map of the
' running ArcMap session, warning the user and returning early when the selection mixes types.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Module modGraphics


    Dim singletonSBAS As frmSingletonSBAS = frmSingletonSBAS.GetSingleton

    Private pAppROT As AppROT
    Private pApp As IApplication
    Private pDoc As IMxDocument
    Private pMap As IMap

    Public Function GetSelGraphicType() As String

        On Error GoTo ErrorHandler
        Dim pElement As IElement
        Dim pGeometry As IGeometry


        'Set in the initial pApp value 
        pApp = singletonSBAS.GetMxApplicationFromAppROT(New AppROT)
        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        Dim pActivView As IActiveView = pMap
        Dim pGraphicsCont As IGraphicsContainer = pActivView.GraphicsContainer
        Dim pGraphicsContSel As IGraphicsContainerSelect = pGraphicsCont
        Dim pElementEnum As IEnumElement = pGraphicsContSel.SelectedElements


        ' Reset starts the enumeration at the first selected element.
        pElementEnum.Reset()
        pElement = pElementEnum.Next
        Dim geoType As String = ""
        While Not pElement Is Nothing
            pGeometry = pElement.Geometry
            ' The first element fixes geoType; each later element must match it.
            If geoType <> "" Then
                ' GeometryType is compared as the enum's text form.
                If geoType <> CStr(pGeometry.GeometryType) Then
                    MsgBox("2 Different types of graphics (polygons and polylines) are displayed on the screen." & vbCrLf & _
                           "You can only covert one type at a time." & vbCrLf & _
                           "Please delete a graphic type and try again.", _
                           vbCritical, "Type Difference")
                    ' With Option Strict Off, 0 becomes the string "0", distinct from any match or
                    ' "NONE".
                    Return 0
                End If
            Else
                geoType = CStr(pGeometry.GeometryType)
            End If
            pElement = pElementEnum.Next
        End While
        ' No selected elements yields "NONE".
        If geoType = "" Then
            geoType = "NONE"
        End If
        Return geoType
ErrorHandler:
        WriteErrorMsg(CStr(Err.Number), Err.Description, "GetSelGraphicType")
    End Function


End Module
