' Holds the add-in's fixed identity strings as read-only properties, along with a nested class of
' command identifier strings. Every value is a literal returned unchanged on each call, so nothing
' here depends on runtime state. The IDs strings follow one pattern built from a common prefix,
' the add-in Name and the member's own name.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports System.Windows.Forms

Namespace My
Friend Module ThisAddIn

    ''' <summary>
    ''' Name appears as the middle part of every string in IDs.
    ''' </summary>
    Friend ReadOnly Property Name() As String
        Get
            Return "SBAS_Arc10_Tools"
        End Get
    End Property
    ''' <summary>
    ''' The ID is a braced GUID kept as text and never parsed here.
    ''' </summary>
    Friend ReadOnly Property AddInID() As String
        Get
            Return "{78712f09-167f-474a-bd3c-e999798dcbec}"
        End Get
    End Property
    Friend ReadOnly Property Company() As String
        Get
            Return "SELLANO"
        End Get
    End Property
    ''' <summary>
    ''' Version is plain text, so any comparison on it is a string comparison, not a numeric one.
    ''' </summary>
    Friend ReadOnly Property Version() As String
        Get
            Return "1.0"
        End Get
    End Property
    Friend ReadOnly Property Description() As String
        Get
            Return "Sediment Budget Analysis System"
        End Get
    End Property
    Friend ReadOnly Property Author() As String
        Get
            Return "developer01"
        End Get
    End Property
    ''' <summary>
    ''' The brackets are needed because Date is a Visual Basic keyword.
    ''' </summary>
    Friend ReadOnly Property [Date]() As String
        Get
            Return "7/11/2011"
        End Get
    End Property

    ''' <summary>
    ''' Each ID is the common prefix, then SBAS_Arc10_Tools, then the property's own name, all
    ''' joined by underscores. For example, AltSave ends in _SBAS_Arc10_Tools_AltSave.
    ''' </summary>
    Friend Class IDs
        Friend Shared ReadOnly Property AltNew As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_AltNew"
            End Get
        End Property
        Friend Shared ReadOnly Property AltLoad As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_AltLoad"
            End Get
        End Property
        Friend Shared ReadOnly Property AltCopy As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_AltCopy"
            End Get
        End Property
        Friend Shared ReadOnly Property AltSave As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_AltSave"
            End Get
        End Property

        Friend Shared ReadOnly Property Preferences As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_Preferences"
            End Get
        End Property

        ''' <summary>
        ''' LoadSBASLayer keeps the same casing in its string as in its property name.
        ''' </summary>
        Friend Shared ReadOnly Property LoadSBASLayer As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_LoadSBASLayer"
            End Get
        End Property



        Friend Shared ReadOnly Property ConvertGraphicsToLayer As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_ConvertGraphicsToLayer"
            End Get
        End Property

        Friend Shared ReadOnly Property AddGraphics As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_AddGraphics"
            End Get
        End Property


        Friend Shared ReadOnly Property RemoveCells As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_RemoveCells"
            End Get
        End Property

        Friend Shared ReadOnly Property SetConfidenceLevel As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_SetConfidenceLevel"
            End Get
        End Property

        Friend Shared ReadOnly Property ShowConfidence As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_ShowConfidence"
            End Get
        End Property

        ''' <summary>
        ''' The string ends in EdiValues, spelled exactly as the property name. A rename of one
        ''' without the other would break the pattern shared by every member.
        ''' </summary>
        Friend Shared ReadOnly Property EdiValues As String
            Get
                Return "SELLANO_SBAS_Arc10_Tools_EdiValues"
            End Get
        End Property

    End Class
End Module
End Namespace
