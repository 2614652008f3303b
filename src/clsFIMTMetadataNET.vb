' Holds one set of capture metadata (agency, contact, capture date and time, source, GPS and
' projection details, accuracy) and moves it between feature attributes and a modal editing
' dialog. GetFeatureMetaData fills the fields from a feature's attribute values by matching field
' names, GetUserMetadata shows frmFireMetaDataNet prefilled with those values and copies the edits
' back when the user confirms, and SaveMetadata writes the fields into a feature's attribute
' values. The first dialog call snapshots the current values into the m_Init* fields, and after a
' cancel the next dialog is prefilled from that snapshot instead of the current values. Exceptions
' in the three public methods are caught and handed to m_pLog.HandleErrorNET.
Option Compare Text
Option Explicit On
Option Strict Off
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Public Class clsFIMTMetadataNET

#Region "Class Member Variables"
    ' Storage for property values

    Private m_Agency As String
    Private m_Contact As String
    Private m_Phone As String
    Private m_Email As String
    Private m_Comments As String
    ''' <summary>
    ''' The constructor defaults this to today. It is replaced by a feature's CaptureDate value, or
    ''' by today when that value is null, and by the dialog's date on OK.
    ''' </summary>
    Private m_CaptureDate As Date
    ''' <summary>
    ''' Kept as a four-digit 24-hour string. The constructor writes the current time, so 2:05 PM
    ''' gives "1405", and a null feature value becomes "0000".
    ''' </summary>
    Private m_CaptureTime As String
    ''' <summary>
    ''' These Short fields hold codes whose meanings are not defined in this class. A null feature
    ''' value loads as 0.
    ''' </summary>
    Private m_DigitizedSource As Short
    Private m_ImageType As Short
    Private m_SourceMapScale As Short
    Private m_GPSTravelMethod As Short
    Private m_GPSType As Short
    Private m_GPSDifferentialCorrection As Short
    Private m_SourceProjection As String
    Private m_SourceUnits As String
    Private m_SourceDatum As String
    ''' <summary>
    ''' A null feature value loads as 0. The dialog only overwrites it when the form's accuracy is
    ''' not an empty string.
    ''' </summary>
    Private m_Accuracy As Double
    ''' <summary>
    ''' Reset by every GetUserMetadata call from the form's Cancelled flag. It decides whether the
    ''' next dialog opens with the snapshot or with the current values.
    ''' </summary>
    Private m_bCancelled As Boolean
    ''' <summary>
    ''' Set to True once and never cleared in this class, so the m_Init* snapshot is taken only on
    ''' the first GetUserMetadata call.
    ''' </summary>
    Private m_bGotInitialVals As Boolean

    ''' <summary>
    ''' Only handed to the dialog as CurrentWorkspace. Nothing else in this class reads it.
    ''' </summary>
    Private m_IncidentWorkspace As IWorkspace

    'used to restore initial values when user cancels
    Private m_InitAgency As String
    ''' <summary>
    ''' The snapshot taken on the first dialog call. Later OK clicks update the current fields but
    ''' leave these untouched, so a cancel always falls back to the first-call values.
    ''' </summary>
    Private m_InitContact As String
    Private m_InitPhone As String
    Private m_InitEmail As String
    Private m_InitComments As String
    Private m_InitCaptureDate As Date
    Private m_InitCaptureTime As String
    Private m_InitDigitizedSource As Short
    Private m_InitImageType As Short
    Private m_InitSourceMapScale As Short
    Private m_InitGPSTravelMethod As Short
    Private m_InitGPSType As Short
    Private m_InitGPSDifferentialCorrection As Short
    Private m_InitSourceProjection As String
    Private m_InitSourceUnits As String
    Private m_InitSourceDatum As String
    Private m_InitAccuracy As Double
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' These properties pass straight through to their backing fields, with no validation or
    ''' defaulting.
    ''' </summary>
    Public Property CaptureDate() As Date
        Get
            CaptureDate = m_CaptureDate
        End Get
        Set(ByVal dtCaptureDate As Date)
            m_CaptureDate = dtCaptureDate
        End Set
    End Property
    Public Property CaptureTime() As String
        Get
            CaptureTime = m_CaptureTime
        End Get
        Set(ByVal CaptureTime As String)
            m_CaptureTime = CaptureTime
        End Set
    End Property

    Public Property Agency() As String
        Get
            Agency = m_Agency
        End Get
        Set(ByVal Agency As String)
            m_Agency = Agency
        End Set
    End Property

    Public Property Contact() As String
        Get
            Contact = m_Contact
        End Get
        Set(ByVal Contact As String)
            m_Contact = Contact
        End Set
    End Property

    Public Property Phone() As String
        Get
            Phone = m_Phone
        End Get
        Set(ByVal Phone As String)
            m_Phone = Phone
        End Set
    End Property


    Public Property Email() As String
        Get
            Email = m_Email
        End Get
        Set(ByVal Email As String)
            m_Email = Email
        End Set
    End Property

    Public Property Comments() As String
        Get
            Comments = m_Comments
        End Get
        Set(ByVal Comments As String)
            m_Comments = Comments
        End Set
    End Property


    Public Property DIGITIZEDSOURCE() As Short
        Get
            DIGITIZEDSOURCE = m_DigitizedSource
        End Get
        Set(ByVal DigitizedSource As Short)
            m_DigitizedSource = DigitizedSource
        End Set
    End Property


    Public Property IMAGETYPE() As Short
        Get
            IMAGETYPE = m_ImageType
        End Get
        Set(ByVal ImageType As Short)
            m_ImageType = ImageType
        End Set
    End Property


    Public Property SOURCEMAPSCALE() As Short
        Get
            SOURCEMAPSCALE = m_SourceMapScale
        End Get
        Set(ByVal SourceMapScale As Short)
            m_SourceMapScale = SourceMapScale
        End Set
    End Property

    Public Property GPSTRAVELMETHOD() As Short
        Get
            GPSTRAVELMETHOD = m_GPSTravelMethod
        End Get
        Set(ByVal GPSTravelMethod As Short)
            m_GPSTravelMethod = GPSTravelMethod
        End Set
    End Property

    Public Property GPSTYPE() As Short
        Get
            GPSTYPE = m_GPSType
        End Get
        Set(ByVal GPSType As Short)
            m_GPSType = GPSType
        End Set
    End Property

    Public Property GPSDifferentialCorrection() As Short
        Get
            GPSDifferentialCorrection = m_GPSDifferentialCorrection
        End Get
        Set(ByVal GPSDifferentialCorrection As Short)
            m_GPSDifferentialCorrection = GPSDifferentialCorrection
        End Set
    End Property

    Public Property SOURCEPROJECTION() As String
        Get
            SOURCEPROJECTION = m_SourceProjection
        End Get
        Set(ByVal SourceProjection As String)
            m_SourceProjection = SourceProjection
        End Set
    End Property
    Public Property SOURCEUNITS() As String
        Get
            SOURCEUNITS = m_SourceUnits
        End Get
        Set(ByVal SourceUnits As String)
            m_SourceUnits = SourceUnits
        End Set
    End Property
    Public Property SOURCEDATUM() As String
        Get
            SOURCEDATUM = m_SourceDatum
        End Get
        Set(ByVal SourceDatum As String)
            m_SourceDatum = SourceDatum
        End Set
    End Property

    Public Property Accuracy() As Double
        Get
            Accuracy = m_Accuracy
        End Get
        Set(ByVal Accuracy As Double)
            m_Accuracy = Accuracy
        End Set
    End Property

    ''' <summary>
    ''' Set this before GetUserMetadata, because the form receives the workspace at the moment it is
    ''' built.
    ''' </summary>
    Public Property IncidentWorkspace() As IWorkspace
        Get
            IncidentWorkspace = m_IncidentWorkspace
        End Get
        Set(ByVal inWorkspace As IWorkspace)
            m_IncidentWorkspace = inWorkspace
        End Set
    End Property

    ''' <summary>
    ''' Reflects only the most recent dialog. It is False until a dialog has been cancelled.
    ''' </summary>
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = m_bCancelled
        End Get
    End Property

#End Region

#Region "Class Public interface"

    ''' <summary>
    ''' Shows the metadata dialog modally. On OK it copies the form's values into the current
    ''' fields; on cancel it only records the cancel, so the current fields keep their previous
    ''' values.
    ''' </summary>
    Public Sub GetUserMetadata()
        Dim frmMeta As frmFireMetaDataNet = Nothing
        Try
            frmMeta = New frmFireMetaDataNet()
            With frmMeta
                ' Set before the form values and before ShowDialog, so the form has the workspace
                ' while the user edits.
                .CurrentWorkspace = m_IncidentWorkspace
                ' Trace: the first call has m_bCancelled False, so the form gets the current
                ' values and the snapshot is then taken. If the user cancels, the second call
                ' prefills from the snapshot. If the user then clicks OK, the current fields
                ' change and the snapshot stays as it was.
                If m_bCancelled Then
                    'set form values to initial values that were got last time
                    If IsDate(m_InitCaptureDate) Then
                        .FIMT_CaptureDate = m_InitCaptureDate
                    End If
                    .FIMT_CaptureTime = m_InitCaptureTime
                    .FIMT_Agency = m_InitAgency
                    .FIMT_Contact = m_InitContact
                    .FIMT_Phone = m_InitPhone
                    .FIMT_Email = m_InitEmail
                    .FIMT_Comments = m_InitComments
                    .FIMT_DigitizedSource = m_InitDigitizedSource
                    .FIMT_ImageType = m_InitImageType
                    .FIMT_SourceMapScale = m_InitSourceMapScale
                    .FIMT_GPSTravelMethod = m_InitGPSTravelMethod
                    .FIMT_GPSType = m_InitGPSType
                    .FIMT_GPSDifferentialCorrection = m_InitGPSDifferentialCorrection
                    .FIMT_SourceProjection = m_InitSourceProjection
                    .FIMT_SourceUnits = m_InitSourceUnits
                    .FIMT_SourceDatum = m_InitSourceDatum
                    .FIMT_Accuracy = m_InitAccuracy
                Else
                    ' assign the current metadata values to the form
                    If IsDate(m_CaptureDate) Then
                        .FIMT_CaptureDate = m_CaptureDate
                    End If
                    .FIMT_CaptureTime = m_CaptureTime
                    .FIMT_Agency = m_Agency
                    .FIMT_Contact = m_Contact
                    .FIMT_Phone = m_Phone
                    .FIMT_Email = m_Email
                    .FIMT_Comments = m_Comments
                    .FIMT_DigitizedSource = m_DigitizedSource
                    .FIMT_ImageType = m_ImageType
                    .FIMT_SourceMapScale = m_SourceMapScale
                    .FIMT_GPSTravelMethod = m_GPSTravelMethod
                    .FIMT_GPSType = m_GPSType
                    .FIMT_GPSDifferentialCorrection = m_GPSDifferentialCorrection
                    .FIMT_SourceProjection = m_SourceProjection
                    .FIMT_SourceUnits = m_SourceUnits
                    .FIMT_SourceDatum = m_SourceDatum
                    .FIMT_Accuracy = m_Accuracy
                End If

                ' Runs after the form has been filled but copies from the current fields, not from
                ' the form. On the first call both hold the same values, because a cancel cannot
                ' have happened yet.
                If Not m_bGotInitialVals Then 'then this is picking up all the metadata for first time - save off values so that can be restored if user selects cancel
                    If IsDate(m_CaptureDate) Then m_InitCaptureDate = m_CaptureDate
                    m_InitCaptureTime = m_CaptureTime
                    m_InitAgency = m_Agency
                    m_InitContact = m_Contact
                    m_InitPhone = m_Phone
                    m_InitEmail = m_Email
                    m_InitComments = m_Comments
                    m_InitGPSType = m_GPSType
                    m_InitSourceDatum = m_SourceDatum
                    m_InitSourceUnits = m_SourceUnits
                    m_InitSourceMapScale = m_SourceMapScale
                    m_InitGPSTravelMethod = m_GPSTravelMethod
                    m_InitDigitizedSource = m_DigitizedSource
                    m_InitSourceProjection = m_SourceProjection
                    m_InitGPSDifferentialCorrection = m_GPSDifferentialCorrection
                    m_InitAccuracy = m_Accuracy
                    m_InitImageType = m_ImageType
                    m_bGotInitialVals = True
                End If


                .FormBorderStyle = FormBorderStyle.FixedToolWindow
                .StartPosition = FormStartPosition.CenterParent
                .ShowInTaskbar = False
                .ShowIcon = False
                ' Blocks until the user closes the dialog, so the Cancelled check below sees the
                ' final state of the form.
                .ShowDialog()
                If .Cancelled Then         ' if user cancelled
                    m_bCancelled = True
                Else                                      'user clicked ok to form so save metadata values for current metadata

                    m_bCancelled = False
                    ' Accuracy is handled separately, but every other field is copied back without
                    ' checks, including values the user left blank.
                    m_CaptureDate = .FIMT_CaptureDate
                    m_CaptureTime = .FIMT_CaptureTime
                    m_Agency = .FIMT_Agency
                    m_Contact = .FIMT_Contact
                    m_Phone = .FIMT_Phone
                    m_Email = .FIMT_Email
                    m_Comments = .FIMT_Comments
                    m_GPSType = .FIMT_GPSType
                    m_SourceDatum = .FIMT_SourceDatum
                    m_SourceUnits = .FIMT_SourceUnits
                    m_SourceMapScale = .FIMT_SourceMapScale
                    m_GPSTravelMethod = .FIMT_GPSTravelMethod
                    m_DigitizedSource = .FIMT_DigitizedSource
                    m_SourceProjection = .FIMT_SourceProjection
                    m_GPSDifferentialCorrection = .FIMT_GPSDifferentialCorrection
                    ' An empty accuracy entry keeps the previous m_Accuracy rather than being
                    ' converted, since an empty string cannot become a Double.
                    If Not .FIMT_Accuracy = "" Then m_Accuracy = .FIMT_Accuracy
                    m_ImageType = .FIMT_ImageType
                End If

            End With
            frmMeta.Close()
        Catch ex As Exception
            ' When an exception occurs, the current fields may be left partly updated if it was
            ' raised during the copy-back above.
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        Finally
            ' Dispose sits in Finally so the form is released even when building, showing or
            ' reading it throws.
            If frmMeta IsNot Nothing Then frmMeta.Dispose()
            frmMeta = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Walks every attribute of the feature by index and loads the ones whose names match. Fields
    ''' with other names are ignored, and a field absent from the feature leaves its member
    ''' unchanged, so values from an earlier load or from the constructor carry over.
    ''' </summary>
    Public Sub GetFeatureMetaData(ByRef pFeat As IFeature)
        Try
            Dim i As Short
            Dim pField As IField
            Dim pFields As IFields
            pFields = pFeat.Fields
            ' The index is a Short, so the field count must stay within Short range for the loop
            ' bound conversion to succeed.
            For i = 0 To CShort(pFields.FieldCount - 1)

                pField = pFields.Field(i)

                ' Option Compare Text makes these name matches case-insensitive, so a field named
                ' "GPSTYPE" or "gpstype" still matches "GPSType". Several field names differ from
                ' the property names, for example "Source" maps to DigitizedSource and
                ' "DiffCorrection" to GPSDifferentialCorrection.
                Select Case pField.Name

                    Case "GPSType"
                        ' IIf evaluates both branches and returns Object. Option Strict Off lets
                        ' the result convert implicitly to Short. A value that cannot convert
                        ' throws, and the Catch below then stops the loop, so later fields are not
                        ' loaded.
                        m_GPSType = IIf(IsDBNull(pFeat.Value(i)), 0, pFeat.Value(i))
                    Case "CaptureDate"
                        ' A null date becomes today rather than an empty date, which matches the
                        ' constructor's default.
                        m_CaptureDate = IIf(IsDBNull(pFeat.Value(i)), Today(), pFeat.Value(i))
                    Case "CaptureTime"
                        ' A null time becomes "0000", not the current time, unlike the
                        ' constructor.
                        m_CaptureTime = IIf(IsDBNull(pFeat.Value(i)), "0000", pFeat.Value(i))
                    Case "Agency"
                        m_Agency = IIf(IsDBNull(pFeat.Value(i)), "", pFeat.Value(i))
                    Case "Contact"
                        m_Contact = IIf(IsDBNull(pFeat.Value(i)), "", pFeat.Value(i))
                    Case "Phone"
                        m_Phone = IIf(IsDBNull(pFeat.Value(i)), "", pFeat.Value(i))
                    Case "Email"
                        m_Email = IIf(IsDBNull(pFeat.Value(i)), "", pFeat.Value(i))
                    Case "Comments"
                        m_Comments = IIf(IsDBNull(pFeat.Value(i)), "", pFeat.Value(i))
                    Case "Units"
                        m_SourceUnits = IIf(IsDBNull(pFeat.Value(i)), "", pFeat.Value(i))
                    Case "Datum"
                        m_SourceDatum = IIf(IsDBNull(pFeat.Value(i)), "", pFeat.Value(i))
                    Case "MapScale"
                        m_SourceMapScale = IIf(IsDBNull(pFeat.Value(i)), 0, pFeat.Value(i))
                    Case "Source"
                        m_DigitizedSource = IIf(IsDBNull(pFeat.Value(i)), 0, pFeat.Value(i))
                    Case "TravelMethod"
                        m_GPSTravelMethod = IIf(IsDBNull(pFeat.Value(i)), 0, pFeat.Value(i))
                    Case "Projection"
                        m_SourceProjection = IIf(IsDBNull(pFeat.Value(i)), "", pFeat.Value(i))
                    Case "DiffCorrection"
                        m_GPSDifferentialCorrection = IIf(IsDBNull(pFeat.Value(i)), 0, pFeat.Value(i))
                    Case "Accuracy"
                        ' Converts the stored value implicitly to Double; a null value becomes 0.
                        m_Accuracy = IIf(IsDBNull(pFeat.Value(i)), 0, pFeat.Value(i))
                    Case "ImageType"
                        m_ImageType = IIf(IsDBNull(pFeat.Value(i)), 0, pFeat.Value(i))

                End Select

            Next
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Mirror of GetFeatureMetaData, using the same field-name mapping. It only sets values on the
    ''' feature object and never calls Store, so the caller has to persist the feature.
    ''' </summary>
    Public Sub SaveMetadata(ByRef pFeat As IFeature)
        Try
            Dim pField As IField
            Dim pFields As IFields
            Dim i As Short
            pFields = pFeat.Fields
            For i = 0 To CType(pFields.FieldCount - 1, Short)
                pField = pFields.Field(i)
                Select Case pField.Name
                    Case "GPSType"
                        ' Short codes and strings are assigned as they are, so an unset string
                        ' field is written as Nothing rather than as an empty string.
                        pFeat.Value(i) = m_GPSType
                    Case "CaptureDate"
                        ' Always written, because the constructor or GetFeatureMetaData guarantees
                        ' a date value.
                        pFeat.Value(i) = m_CaptureDate
                    Case "CaptureTime"
                        pFeat.Value(i) = m_CaptureTime
                    Case "Agency"
                        pFeat.Value(i) = m_Agency
                    Case "Contact"
                        pFeat.Value(i) = m_Contact
                    Case "Phone"
                        pFeat.Value(i) = m_Phone
                    Case "Email"
                        pFeat.Value(i) = m_Email
                    Case "Comments"
                        pFeat.Value(i) = m_Comments
                    Case "Units"
                        pFeat.Value(i) = m_SourceUnits
                    Case "Datum"
                        pFeat.Value(i) = m_SourceDatum
                    Case "MapScale"
                        pFeat.Value(i) = m_SourceMapScale
                    Case "Source"
                        pFeat.Value(i) = m_DigitizedSource
                    Case "TravelMethod"
                        pFeat.Value(i) = m_GPSTravelMethod
                    Case "Projection"
                        pFeat.Value(i) = m_SourceProjection
                    Case "DiffCorrection"
                        pFeat.Value(i) = m_GPSDifferentialCorrection
                    Case "Accuracy"
                        If Not IsDBNull(m_Accuracy) Then pFeat.Value(i) = m_Accuracy
                    Case "ImageType"
                        pFeat.Value(i) = m_ImageType
                End Select
            Next
        Catch ex As Exception
            ' An exception partway through leaves the earlier fields already assigned on the
            ' feature and the later ones unchanged.
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub


#End Region


    ''' <summary>
    ''' Gives a new instance a usable capture date and time before any feature is loaded or any
    ''' dialog is shown.
    ''' </summary>
    Public Sub New()
        ' If either assignment fails, the failure is skipped and the field keeps its default
        ' value.
        On Error Resume Next
        Me.m_CaptureDate = Today()
        ' Uses the same four-digit "HHmm" format as the time field loaded from features, so 9:07
        ' AM gives "0907".
        Me.m_CaptureTime = System.DateTime.Now.ToString("HHmm")
    End Sub

End Class
