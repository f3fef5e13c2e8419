' Toolbar button whose click creates a new save-alternative form and shows it without waiting for
' it to close.
Imports SBAS2001

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

Imports System.Windows.Forms

Public Class AltSave
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Private singletonSBAS As frmSingletonSBAS
    Public Sub New()
        singletonSBAS = frmSingletonSBAS.GetSingleton
    End Sub

    Protected Overrides Sub OnUpdate()

    End Sub

    Protected Overrides Sub OnClick()
        MyBase.OnClick()
        Dim fAltSave As frmAltSave
        fAltSave = New frmAltSave
        ' Each click builds a fresh form, so repeated clicks can open several at once.
        fAltSave.Show()
    End Sub

End Class
