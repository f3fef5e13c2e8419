Imports SBAS2001

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class ConvertGraphicsToLayer
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button
    Private singletonSBAS As frmSingletonSBAS

    Public Sub New()
        singletonSBAS = frmSingletonSBAS.GetSingleton
    End Sub

    ''' <summary>
    ''' The graphic check comes first, so no alternative is created when nothing is selected.
    ''' </summary>
    Protected Overrides Sub OnClick()

        'if graphics are not selected do not proceed
        If GetSelGraphicType() = "NONE" Then
            MsgBox("This command requires one or more graphics to be selected in the data frame.", _
                   vbInformation, "No Graphics Selected")
            Exit Sub
        End If

        Dim intNumberAlternatives As Short
        Dim response As Object
        Dim fNewBudget As frmNewBudget

        intNumberAlternatives = singletonSBAS.SBAS.GetNumberAlternatives()
        'check if Alternative has been created
        'use loaded alternative if loaded
        If intNumberAlternatives < 1 Then
            'If No alternatives loaded user must create new alternative
            CreateAlternative()
        End If
        ' The count is not checked again after CreateAlternative, so the budget form opens whether
        ' or not an alternative was created.
        fNewBudget = New frmNewBudget
        ' Modal: ArcMap waits until the form closes.
        fNewBudget.ShowDialog()
    End Sub

    Protected Overrides Sub OnUpdate()
    End Sub
End Class
