' Holds the settings shared by the SBAS tools in one form instance. These are the attribute field
' names used on feature classes, a default folder, the unit and uncertainty choice lists, and live
' references to the running ArcMap application, its document and its focus map. GetSingleton
' creates the form once, and its constructor fills the lists and finds ArcMap through the running
' object table, so every caller sees the same hooks. Field names come either from
' InitDefaultFeatureClassAttributes or from WriteAttributeValues, and UseAttribDefaults records
' which one ran last.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Public Class frmSingletonSBAS
   Inherits System.Windows.Forms.Form

   Public gUseAttribDefaults As String

   Property NewProperty() As String
      Get
         Return newPropertyValue
      End Get
      Set(ByVal value As String)
         newPropertyValue = value
      End Set
   End Property
   Private newPropertyValue As String

   Property ErrorAlt() As String
      Get
         Return errorAltValue
      End Get
      Set(ByVal value As String)
         errorAltValue = value
      End Set
   End Property
   Private errorAltValue As String

   Property DefaultPath() As String
      Get
         Return defaultPathValue
      End Get
      Set(ByVal value As String)
         defaultPathValue = value
      End Set
   End Property
   Private defaultPathValue As String

   ''' <summary>
   ''' Holds "DEFAULT" after the default names are loaded and "CUSTOM" after WriteAttributeValues.
   ''' Any other value, including the initial Nothing, lets SetDefaultAttributes load the defaults.
   ''' </summary>
   Property UseAttribDefaults() As String
      Get
         Return UseAttribDefaultsValue
      End Get
      Set(ByVal value As String)
         UseAttribDefaultsValue = value
      End Set
   End Property
   Private UseAttribDefaultsValue As String

   Property AltIDFld() As String
      Get
         Return altIDFldValue
      End Get
      Set(ByVal value As String)
         altIDFldValue = value
      End Set
   End Property
   Private altIDFldValue As String

   Property IDFld() As String
      Get
         Return IDFldValue
      End Get
      Set(ByVal value As String)
         IDFldValue = value
      End Set
   End Property
   Private IDFldValue As String

   Property ConfidenceFld() As String
      Get
         Return ConfidenceFldValue
      End Get
      Set(ByVal value As String)
         ConfidenceFldValue = value
      End Set
   End Property
   Private ConfidenceFldValue As String

   Property PlacementFld() As String
      Get
         Return PlaceFldValue
      End Get
      Set(ByVal value As String)
         PlaceFldValue = value
      End Set
   End Property
   Private PlaceFldValue As String

   Property ResidualFld() As String
      Get
         Return ResidualFldValue
      End Get
      Set(ByVal value As String)
         ResidualFldValue = value
      End Set
   End Property
   Private ResidualFldValue As String

   Property RemoveFld() As String
      Get
         Return RemoveFldValue
      End Get
      Set(ByVal value As String)
         RemoveFldValue = value
      End Set
   End Property
   Private RemoveFldValue As String

   Property NameFld() As String
      Get
         Return NameFldValue
      End Get
      Set(ByVal value As String)
         NameFldValue = value
      End Set
   End Property
   Private NameFldValue As String

   Property NameFldPC() As String
      Get
         Return NameFldPCValue
      End Get
      Set(ByVal value As String)
         NameFldPCValue = value
      End Set
   End Property
   Private NameFldPCValue As String

   Property AltNameFld() As String
      Get
         Return altNameFldValue
      End Get
      Set(ByVal value As String)
         altNameFldValue = value
      End Set
   End Property
   Private altNameFldValue As String

   Property AltNameFldPC() As String
      Get
         Return altNameFldPCValue
      End Get
      Set(ByVal value As String)
         altNameFldPCValue = value
      End Set
   End Property
   Private altNameFldPCValue As String

   Property DVFld() As String
      Get
         Return DVFldValue
      End Get
      Set(ByVal value As String)
         DVFldValue = value
      End Set
   End Property
   Private DVFldValue As String

   Property QValFld() As String
      Get
         Return QValValue
      End Get
      Set(ByVal value As String)
         QValValue = value
      End Set
   End Property
   Private QValValue As String

   Property SBASFld() As String
      Get
         Return SBASFldValue
      End Get
      Set(ByVal value As String)
         SBASFldValue = value
      End Set
   End Property
   Private SBASFldValue As String

   Property SBASFileLocation() As String
      Get
         Return SBASFileLocationValue
      End Get
      Set(ByVal value As String)
         SBASFileLocationValue = value
      End Set
   End Property
   Private SBASFileLocationValue As String

   Property StartDateFld() As String
      Get
         Return StartDateValue
      End Get
      Set(ByVal value As String)
         StartDateValue = value
      End Set
   End Property
   Private StartDateValue As String

   Property EndDateFld() As String
      Get
         Return EndDateValue
      End Get
      Set(ByVal value As String)
         EndDateValue = value
      End Set
   End Property
   Private EndDateValue As String

   Property SaveAltPathFileName() As String
      Get
         Return SaveAltPathFileNameValue
      End Get
      Set(ByVal value As String)
         SaveAltPathFileNameValue = value
      End Set
   End Property
   Private SaveAltPathFileNameValue As String

   Property RecreateAlt() As Boolean
      Get
         Return RecreateAltValue
      End Get
      Set(ByVal value As Boolean)
         RecreateAltValue = value
      End Set
   End Property
   Private RecreateAltValue As Boolean

   ''' <summary>
   ''' The shapefile loaders in modAddShape2Map set this to False when one particular error code
   ''' occurs; they only ever clear it and never set it to True.
   ''' </summary>
   Property Status() As Boolean
      Get
         Return StatusValue
      End Get
      Set(ByVal value As Boolean)
         StatusValue = value
      End Set
   End Property
   Private StatusValue As Boolean

   ''' <summary>
   ''' Display text for the unit choices, filled by the constructor with four entries: two volume
   ''' rates followed by two plain volumes.
   ''' </summary>
   Property UnitsOfMeasures() As String()
      Get
         Return UnitsOfMeasureValues
      End Get
      Set(ByVal value As String())
         UnitsOfMeasureValues = value
      End Set
   End Property
   Private UnitsOfMeasureValues() As String

   Property UncertaintyMethods() As String()
      Get
         Return UncertaintyMethodValues
      End Get
      Set(ByVal value As String())
         UncertaintyMethodValues = value
      End Set
   End Property
   Private UncertaintyMethodValues() As String

   Property Map() As IMap
      Get
         Return MapValue
      End Get
      Set(ByVal value As IMap)
         MapValue = value
      End Set
   End Property
   Private MapValue As IMap

   Property Doc() As IMxDocument
      Get
         Return DocValue
      End Get
      Set(ByVal value As IMxDocument)
         DocValue = value
      End Set
   End Property
   Private DocValue As IMxDocument

   ''' <summary>
   ''' App, Doc and Map are filled together by SetAppHooksViaAppROT; the modules read App and reach
   ''' the document and focus map from it themselves.
   ''' </summary>
   Property App() As IApplication
      Get
         Return AppValue
      End Get
      Set(ByVal value As IApplication)
         AppValue = value
      End Set
   End Property
   Private AppValue As IApplication

   ''' <summary>
   ''' Shared, so every caller in the process reaches the same form and the same settings.
   ''' </summary>
   Private Shared instance As frmSingletonSBAS

   ''' <summary>
   ''' The first call builds the form, which runs the constructor and so the ArcMap lookup; every
   ''' later call returns that same instance. The modules call this while initializing their own
   ''' fields, so whichever module is used first triggers construction.
   ''' </summary>
   Public Shared Function GetSingleton() As frmSingletonSBAS
      If instance Is Nothing Then
         instance = New frmSingletonSBAS
      End If

      Return instance
   End Function

   ''' <summary>
   ''' A stored custom set wins: once WriteAttributeValues has run, this call changes nothing.
   ''' Otherwise every default name is written again, replacing names that were set one by one.
   ''' </summary>
   Sub SetDefaultAttributes()
      'This method sets the default attributes
      If Not UseAttribDefaults = "CUSTOM" Then
         InitDefaultFeatureClassAttributes()
         UseAttribDefaults = "DEFAULT"
      End If
   End Sub

   ''' <summary>
   ''' The arguments are only read, so ByRef leaves the caller's strings as they were. AltNameFldPC
   ''' and NameFldPC are not touched. Marking the set CUSTOM at the end stops SetDefaultAttributes
   ''' from overwriting these names later.
   ''' </summary>
   Sub WriteAttributeValues(ByRef strAltName As String, ByRef strAltID As String, _
      ByRef strID As String, ByRef strName As String, ByRef strConfidence As String, _
      ByRef strResidual As String, ByRef strSBAS As String, ByRef strQVal As String)
      'This method takes strings for the new attributes
      'Associates custom names of user
      '   This includes: AltName, ID, Confidence, Residual, and SBAS
      'This method also sets the static attribute names for attributes that
      'have names that stay constant throughout all sites

      AltNameFld = strAltName
      AltIDFld = strAltID
      IDFld = strID
      NameFld = strName
      ResidualFld = strResidual
      ConfidenceFld = strConfidence
      QValFld = strQVal
      SBASFld = strSBAS
      'The following variables have a constant, standard name throughout all feature classes
      PlacementFld = "PLACEMENT"
      RemoveFld = "REMOVAL"
      DVFld = "DV"
      StartDateFld = "START_DATE"
      EndDateFld = "END_DATE"
      UseAttribDefaults = "CUSTOM"
   End Sub

   ''' <summary>
   ''' Uses fixed upper-case names, plus a mixed-case variant for AltNameFldPC. NameFldPC is left as
   ''' it was.
   ''' </summary>
   Sub InitDefaultFeatureClassAttributes()
      'This method initializes all names of feature class attributes
      'to their default values.
      AltNameFld = "ALT_NAME"
      AltNameFldPC = "Alt_Name"
      AltIDFld = "ALT_ID"
      IDFld = "ID"
      NameFld = "NAME"
      ResidualFld = "RESIDUAL"
      ConfidenceFld = "CONFIDENCE"
      QValFld = "QVALUE"
      SBASFld = "SBAS_FILE"
      PlacementFld = "PLACEMENT"
      RemoveFld = "REMOVAL"
      DVFld = "DV"
      StartDateFld = "START_DATE"
      EndDateFld = "END_DATE"
      UseAttribDefaults = "DEFAULT"
   End Sub

   ''' <summary>
   ''' Stores the first ArcMap application found in the running object table, then its document and
   ''' focus map. If none is running, App ends up Nothing and reading its Document throws; the catch
   ''' shows a message, and Doc and Map keep their earlier values, which are Nothing on the first
   ''' call. Map is returned in every case.
   ''' </summary>
   Function SetAppHooksViaAppROT() As IMap
      Try
         App = GetMxApplicationFromAppROT(New AppROT)
         Doc = App.Document
         Map = GetMapFromArcMap(App)
      Catch ex As Exception
         MsgBox("Err: " & ex.Message, MsgBoxStyle.Critical, "App Hooks Init Error")
      End Try

      Return Map
   End Function

   ''' <summary>
   ''' Scans the table in order and returns the first entry that is an ArcMap application. It
   ''' returns Nothing when the table is Nothing or holds no such entry. With two ArcMap sessions
   ''' open, the earlier entry wins.
   ''' </summary>
   Function GetMxApplicationFromAppROT(ByVal rot As AppROT) As IApplication
      If rot Is Nothing Then Return Nothing
      Dim mxApp As IApplication = Nothing
      For i As Integer = 0 To rot.Count - 1
         If TypeOf (rot(i)) Is IMxApplication Then
            mxApp = rot(i)
            Exit For
         End If
      Next i
      Return mxApp
   End Function

   ''' <summary>
   ''' Goes through the active view, so in layout view the result is the data frame that has focus.
   ''' The application must not be Nothing.
   ''' </summary>
   Function GetMapFromArcMap(ByVal application As IApplication) As ESRI.ArcGIS.Carto.IMap
      Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
      Dim pActiveView As ESRI.ArcGIS.Carto.IActiveView

      pMxDocument = application.Document
      pActiveView = pMxDocument.ActiveView
      Return pActiveView.FocusMap
   End Function

   ''' <summary>
   ''' Converts the generic document to IMxDocument by plain assignment. A Nothing application gives
   ''' Nothing back.
   ''' </summary>
   Function GetMxDocumentFromArcMap(ByVal application As ESRI.ArcGIS.Framework.IApplication) As ESRI.ArcGIS.ArcMapUI.IMxDocument
      If application Is Nothing Then Return Nothing
      Dim pDoc As ESRI.ArcGIS.Framework.IDocument
      pDoc = application.Document
      Dim pMD As ESRI.ArcGIS.ArcMapUI.IMxDocument
      pMD = pDoc

      Return pMD
   End Function

   ''' <summary>
   ''' Returns Nothing both for a missing application and for one that is not ArcMap, so a caller
   ''' cannot tell the two cases apart.
   ''' </summary>
   Function GetMxApplicationFromArcMap(ByVal application As ESRI.ArcGIS.Framework.IApplication) As ESRI.ArcGIS.ArcMapUI.IMxApplication

      If application Is Nothing Then Return Nothing
      If Not (TypeOf application Is ESRI.ArcGIS.ArcMapUI.IMxApplication) Then Return Nothing

      Dim pMxAppl As ESRI.ArcGIS.ArcMapUI.IMxApplication = application
      Return pMxAppl

   End Function

   ''' <summary>
   ''' The designer controls are built first. Then the working directory at the moment of
   ''' construction becomes DefaultPath, both SBAS selections are set to 1, the choice lists are
   ''' filled, and ArcMap is hooked last. A failed hook only shows a message, so the form is still
   ''' created with App, Doc and Map left Nothing.
   ''' </summary>
   Sub New()
      MyBase.New()
      InitializeComponent()
      defaultPathValue = System.IO.Directory.GetCurrentDirectory()
      SBAS.QUnitsofMeasurement = 1
      SBAS.UncertaintyMethod = 1

      UnitsOfMeasures = New String() _
      {
         "Cubic Meters Per Year", _
         "Cubic Yards Per Year", _
         "Cubic Meters", _
         "Cubic Yards" _
      }

      UncertaintyMethods = New String() _
      {
         "Root Mean Square", _
         "Maximum" _
      }

      'Set application's hooks
      SetAppHooksViaAppROT()

   End Sub

End Class
