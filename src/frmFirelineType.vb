' Presents a dialog for describing a fireline: the caller loads two coded value domains into the
' type and width-unit combo boxes, may preselect codes, and hands in unit assignment and metadata
' objects. The user fills in width and label and may launch unit assignment or metadata entry from
' buttons. OK and Cancel only hide the form, so the caller reads Cancelled and the properties
' afterwards. The domain loaders should run before the matching code setters, and UnitA and
' FireMetadata must be set before their buttons are clicked.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataManagementTools


Partial Friend Class frmFirelineType
	Inherits System.Windows.Forms.Form
	
	' Global Variables
	Private m_bCancelled As Boolean
	''' <summary>
	''' Chosen by the caller; decides whether the Assign To button runs the new-feature or the
	''' existing-feature unit assignment routine.
	''' </summary>
	Public m_bCreateNewFeature As Boolean
	''' <summary>
	''' Receives the results of the domain load and code set calls; the FirelineType getter reads
	''' the combo box directly instead of this field.
	''' </summary>
	Private m_nFirelineType As Integer
	Private m_nUnitOfMeasure As Integer
	Private mDivisionLabel As String
	
	Private mUnitA As clsUnitAssignmentDH
	Private m_FireMetadata As clsFIMTMetadataNET
	
	' MxMap
	Public mMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication
	
	Private Sub frmFirelineType_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        Try
            ' Load runs before the form is first shown; a hidden form shown again does not run it
            ' again.
            m_bCancelled = False
            m_nFirelineType = 0
            m_nUnitOfMeasure = 0

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
	End Sub

	' Get Cancelled
	Public ReadOnly Property Cancelled() As Boolean
		Get
			On Error Resume Next
			Cancelled = m_bCancelled
		End Get
	End Property
	
	' Decode the combo box value to retrieve
	' the corresponding coded value for the Feature type domain
	Public Property FirelineType() As Integer
		Get
			' Read live from the current combo selection, so it reflects whatever the user picked
			' last.
			FirelineType = GetCodedValue(cmbType)
		End Get
		Set(ByVal Value As Integer)
			' Works against the entries loaded through FirelineTypes, so that setter should be
			' called first.
			m_nFirelineType = SetCodedValue(Value, cmbType)
		End Set
	End Property
	
	' Load the combo box for the fireline types (feature types domain)
	Public WriteOnly Property FirelineTypes() As ICodedValueDomain
		Set(ByVal Value As ICodedValueDomain)
			m_nFirelineType = LoadComboWithCVDomain(cmbType, Value)
		End Set
	End Property
	
	' Decode the combo box value to retrieve
	' the corresponding coded value for the Width Units domain
	Public Property UnitOfMeasure() As Integer
		Get
			UnitOfMeasure = GetCodedValue(cmbWidthUnits)
		End Get
		Set(ByVal Value As Integer)
			' Works against the entries loaded through UnitsOfMeasure, so that setter should be
			' called first.
			m_nUnitOfMeasure = SetCodedValue(Value, cmbWidthUnits)
		End Set
	End Property
	
	' Load the combo box for the Width Units (measurement unit domain)
	Public WriteOnly Property UnitsOfMeasure() As ICodedValueDomain
		Set(ByVal Value As ICodedValueDomain)
			m_nUnitOfMeasure = LoadComboWithCVDomain(cmbWidthUnits, Value)
		End Set
	End Property
	
	' GET Feature Width
    Public Property Feature_Width() As String
        Get
            On Error Resume Next
            ' Trimmed on read, so " 12 " comes back as "12"; the label is returned untrimmed.
            Feature_Width = Trim(txtWidth.Text)
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            txtWidth.Text = Value
        End Set
    End Property
	
	' GET Feature Label
    Public Property Feature_Label() As String
        Get
            On Error Resume Next
            Feature_Label = txtLabel.Text
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            txtLabel.Text = Value
        End Set
    End Property
	
	' GET / SET UnitA (unit assignment object)
	Public Property UnitA() As clsUnitAssignmentDH
		Get
            Try
                UnitA = mUnitA
            Catch ex As Exception
                LogError(ex.ToString)
                UnitA = Nothing
            End Try
		End Get
		Set(ByVal Value As clsUnitAssignmentDH)
            Try
                mUnitA = Value
            Catch ex As Exception
                LogError(ex.ToString)
                mUnitA = Nothing
            End Try
		End Set
	End Property
	
	' GET / SET FireMetadata
	Public Property FireMetadata() As clsFIMTMetadataNET
		Get
            Try
                FireMetadata = m_FireMetadata
            Catch ex As Exception
                LogError(ex.ToString)
                FireMetadata = Nothing
            End Try
		End Get
		Set(ByVal Value As clsFIMTMetadataNET)
            Try
                m_FireMetadata = Value
            Catch ex As Exception
                m_FireMetadata = Nothing
                LogError(ex.ToString)
            End Try
		End Set
	End Property

    
	' Start the unit assignment process
	Private Sub cmdAssignTo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAssignTo.Click
        Try
            ' The workspace is reassigned on every click. If UnitA was never set, mUnitA is
            ' Nothing, and the resulting exception is caught and logged.
            mUnitA.Workspace = GetFIMTWorkspace()
            mUnitA.m_bNewFeature = m_bCreateNewFeature
            If m_bCreateNewFeature = True Then
                mUnitA.DoUnitAssignForNewFeature()
            Else
                mUnitA.DoUnitAssignForExistingFeature()
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
	End Sub
	
	' Cancel the operation
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            m_bCancelled = True
            ' Hiding rather than closing keeps the controls alive, so the caller can still read
            ' the properties after the dialog returns.
            Me.Hide()

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
	End Sub
	
	' Start the metadata form
    Private Sub cmdMetaData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMetaData.Click
        Try
            ' Fails into the log if FireMetadata was never assigned.
            m_FireMetadata.GetUserMetadata()

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            ' An empty width is allowed, as is anything IsNumeric accepts, such as "12.5". Text
            ' like "abc" shows the message and leaves the form open.
            If IsNumeric(txtWidth.Text) = True Or txtWidth.Text = "" Then
                m_bCancelled = False
                Me.Hide()

            Else
                MsgBox("The value entered in the 'Width' field is not a " & vbCrLf & _
                        "numeric value." & vbCrLf & "This field will only accept numeric values.", MsgBoxStyle.Exclamation, "Fireline Line Width")
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
End Class
