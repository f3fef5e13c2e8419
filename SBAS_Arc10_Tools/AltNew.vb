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
''' Creates a new alternative and reports the result in a message box.
''' </summary>
Public Class AltNew
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Private singletonSBAS As frmSingletonSBAS

    Public Sub New()
        singletonSBAS = frmSingletonSBAS.GetSingleton
    End Sub


    Protected Overrides Sub OnUpdate()

    End Sub

    Protected Overrides Sub OnClick()
        MyBase.OnClick()

        If Not CreateAlternative() Is Nothing Then
            MsgBox("Alternative successfully created.", MsgBoxStyle.Information, "New Alternative")
        Else
            MsgBox("Alternative creation failed.", MsgBoxStyle.Information, "New Alternative")
        End If

    End Sub

    ''' <summary>
    ''' Scans every layer, not only the first SBAS one. After the first load, a later SBAS layer is
    ''' loaded only when CheckDupAlt does not report its alternative name. The return value is never
    ''' set, so callers get Nothing.
    ''' </summary>
    Function FindSBASLayer_LoadAlt(ByRef pMap As IMap) As Object
        ' Purpose: if multiple SBAS files are added to ArcMap,
        ' then Find the first SBAS File Layer in the Table of Contents
        ' and allow the user to load that Alternative record
        ' OR if the Alternative Object already has an alternative loaded
        ' then find the first SBAS layer WITHOUT the selected alternative record and
        ' then allow the user to load that record

        On Error GoTo ErrorHandler


        Dim lyrIndex As Short
        Dim sublayerIndex As Short
        Dim index As Integer
        Dim os As Object
        Dim intAltNameFldIndex As Integer
        Dim pGrpLayer As IGroupLayer
        Dim pcLayer As ICompositeLayer
        Dim pLayer As ILayer
        Dim CurrentAltName As String = vbNullString 'current alternative record name
        Dim res As Short

        Dim pFeatClass As IFeatureClass
        Dim pFeatCursor As IFeatureCursor
        Dim pFeatLayer As IFeatureLayer
        Dim pFeature As IFeature
        Dim pFields As IFields 'fields of the layer
        For lyrIndex = 0 To pMap.LayerCount - 1
            If TypeOf pMap(lyrIndex) Is IGroupLayer Then
                pGrpLayer = pMap(lyrIndex) 'cast to group layer
                pcLayer = pGrpLayer 'cast to composite layer
                For sublayerIndex = 0 To pcLayer.Count - 1
                    pLayer = pcLayer.Layer(sublayerIndex)
                    If Check_IsSBASLayer(lyrIndex, True, sublayerIndex) Then
                        'if sbas layer, load alternative record associated with layer; 
                        'check if Alternative has any alternative records
                        'loaded if so, find the next or first layer with a different alternative record
                        'and load that record; else just load
                        'check if alternative object has an alternative loaded 
                        If singletonSBAS.SBAS.GetNumberAlternatives() = 0 Then
                            'if no record loaded load 
                            If LoadAltByLayer(pMap, lyrIndex, True, sublayerIndex) Then
                                res = res + 1
                            End If
                        Else
                            'if there are alternatives loaded, check if the layer's record is already loaded
                            pFeatLayer = CType(pLayer, IFeatureLayer)
                            pFeatClass = pFeatLayer.FeatureClass
                            ' Unfiltered search. Only the first feature is read, so the
                            ' alternative name comes from the layer's first record.
                            pFeatCursor = pFeatClass.Search(Nothing, False)

                            pFeature = pFeatCursor.NextFeature
                            pFields = pFeatClass.Fields
                            index = pFeatCursor.FindField(singletonSBAS.AltNameFld)
                            If index = -1 Then
                                index = pFeatCursor.FindField(singletonSBAS.AltNameFldPC)
                            End If
                            CurrentAltName = pFeature.Value(index) 'name of named Alt
                            res = res + 1
                            'check if current alt name is already loaded; if so go to next
                            If Not CheckDupAlt(CurrentAltName) Then
                                'if not already loaded, load the record
                                'if layer and record loaded successfully, res = res
                                If LoadAltByLayer(pMap, lyrIndex, True, sublayerIndex) Then
                                    res = res
                                End If
                            End If

                        End If ' is no alternative loaded yet?
                    End If 'check is sbas layer
                Next 'loop through group layers
            Else
                ' Top-level layers are checked with the group flag False and sublayer index 0.
                If Check_IsSBASLayer(lyrIndex, False, 0) Then
                    'check if Alternative Object has an Alternative Record loaded
                    If singletonSBAS.SBAS.GetNumberAlternatives() = 0 Then
                        'if no record loaded load record
                        If LoadAltByLayer(pMap, lyrIndex, False, 0) Then
                            res = res + 1
                        End If
                    Else
                        'if there are Alt records loaded find the next sbas file
                        'with a different alternative record. Load that layer.
                        pFeatLayer = CType(pMap(lyrIndex), IFeatureLayer)
                        pFeatClass = pFeatLayer.FeatureClass
                        pFeatCursor = pFeatClass.Search(Nothing, False)

                        'give file name to see if already loaded
                        pFeature = pFeatCursor.NextFeature
                        'if feature is nothing is not an alternative record
                        If Not pFeature Is Nothing Then
                            ' Reached only when the layer has a feature, so an empty layer is
                            ' skipped without loading.
                            pFields = pFeatClass.Fields
                            index = pFeatCursor.FindField(singletonSBAS.AltNameFld)
                            If index = -1 Then
                                index = pFeatCursor.FindField(singletonSBAS.AltNameFldPC)
                            End If
                            CurrentAltName = pFeature.Value(index) 'name of named Alt
                            res = res + 1 'SBAS FILE IS LOADED so set result = 1
                            'check if current alt name is already loaded; if so go to next
                            If Not CheckDupAlt(CurrentAltName) Then
                                'if not already loaded, load the record
                                'if layer and record loaded successfully, keep res = res
                                If LoadAltByLayer(pMap, lyrIndex, False, 0) Then
                                    res = res
                                End If
                            End If

                        End If ' feature found with alternative record
                    End If 'first record loaded or not
                End If 'test if sbas layer
            End If 'test if group layer   
        Next

        If res = 0 And Not singletonSBAS.RecreateAlt = True Then
            Exit Function
        Else
            Exit Function
        End If

ErrorHandler: 'OTHER ERRORS
        ' Error 13 ends the scan silently and other errors are logged. Either way, layers after
        ' the failing one are not examined.
        If Not Err.Number = 13 Then
            Call WriteErrorMsg(CStr(Err.Number), Err.Description, "FindSBASLayer_LoadAlt")
        End If
        Exit Function
    End Function

End Class
