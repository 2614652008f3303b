''' <summary>
''' Dialog that collects attributes for a fire perimeter feature and hands them back to its caller.
''' The caller assigns Workspace first, which fills the three coded-value combos from geodatabase
''' domains. It then sets UnitA, FireMetadata and mCreateNewFeature, seeds the text properties, and
''' shows the form. OK and Cancel only hide the form and record the choice, so the caller can still
''' read Cancelled and the attribute properties afterwards. The unit-assignment and metadata buttons
''' pass work to the injected helper objects.
''' </summary>
Public Class frmFirePerimeterType

    ''' <summary>
    ''' Starts as True, so a form that is hidden or closed without pressing OK reads as cancelled.
    ''' </summary>
    Private mCancelled As Boolean
    ''' <summary>
    ''' Read by btnAssignToUnits_Click to pick between the new-feature and existing-feature unit
    ''' assignment paths, so callers must set it before the user can press that button.
    ''' </summary>
    Public mCreateNewFeature As Boolean
    Private mUnitA As clsUnitAssignmentDH
    Private mFireMetadata As clsFIMTMetadataNET
    Public mMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication

    ''' <summary>
    ''' These hold whatever LoadComboWithCVDomain and SetCodedValue return. The public code
    ''' properties never read them back; they read the combos instead.
    ''' </summary>
    Private m_nFireClassCode As Integer
    Private m_nBurnClassCode As Integer
    Private m_nBurnCode As Integer

    Sub New()
        Try
            Call InitializeComponent()
            mCancelled = True
            mCreateNewFeature = False
            mUnitA = Nothing
            mFireMetadata = Nothing
            mMxApp = Nothing
            ' Assigning Nothing to an Integer stores 0.
            m_nFireClassCode = Nothing
            m_nBurnClassCode = Nothing
            m_nBurnCode = Nothing
        Catch ex As Exception
            Call LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Try
            ' Hide rather than Close keeps the controls alive, so the caller can read the entered
            ' values after the dialog returns.
            mCancelled = False
            Me.Hide()
        Catch ex As Exception
            Call LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            mCancelled = True
            Me.Hide()
        Catch ex As Exception
            Call LogError(ex.ToString)
        End Try
    End Sub

    Private Sub btnAssignToUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssignToUnits.Click
        Try

            ' UnitA must be assigned before this click. Otherwise the null dereference is caught
            ' and logged, and no assignment runs. The workspace is fetched fresh on every click.
            mUnitA.Workspace = GetFIMTWorkspace()
            mUnitA.m_bNewFeature = mCreateNewFeature
            If mCreateNewFeature Then
                mUnitA.DoUnitAssignForNewFeature()
            Else
                mUnitA.DoUnitAssignForExistingFeature()
            End If

        Catch ex As Exception
            Call LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdMetadata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMetadata.Click
        Try
            ' Needs FireMetadata to be set first. Otherwise the exception is only logged.
            mFireMetadata.GetUserMetadata()
        Catch ex As Exception
            Call LogError(ex.ToString)
        End Try
    End Sub

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Dim bRetVal As Boolean
            Try
                bRetVal = mCancelled
            Catch ex As Exception
                Call LogError(ex.ToString)
                ' On failure this reports cancelled, so callers do not act on an uncertain result.
                bRetVal = True
            End Try
            Return bRetVal
        End Get
    End Property

    Public WriteOnly Property Workspace() As ESRI.ArcGIS.Geodatabase.IWorkspace
        Set(ByVal vNewValue As ESRI.ArcGIS.Geodatabase.IWorkspace)
            ' All three combos are filled from this single workspace. It must be assigned before
            ' the BurnCode, BurnClassCode and FireClassCode setters, because those select from
            ' combo items that are loaded here. If one domain lookup throws, the combos after it
            ' are left unfilled.
            Try
                Dim cvd As ESRI.ArcGIS.Geodatabase.ICodedValueDomain

                'Fill the description combo with the FIMTBurnClass domain

                'get a handle to the domain
                cvd = GetDomainFromWorkspace(vNewValue, "FIMTBurnClass")

                'set up the code values
                cmbBurnClass.Items.Clear()
                ' Clearing first keeps items from doubling when Workspace is assigned more than
                ' once.
                m_nBurnClassCode = LoadComboWithCVDomain(cmbBurnClass, cvd)


                'Fill the description combo with the FIMTFireClass domain

                'get a handle to the domain
                cvd = GetDomainFromWorkspace(vNewValue, "FIMTFireClass")

                'set up the code values
                cmbFireClass.Items.Clear()
                m_nFireClassCode = LoadComboWithCVDomain(cmbFireClass, cvd)


                'Fill the description combo with the FIMTBurnCode domain

                'get a handle to the domain
                cvd = GetDomainFromWorkspace(vNewValue, "FIMTBurnCode")

                'set up the code values
                cmbBurnCode.Items.Clear()
                m_nBurnCode = LoadComboWithCVDomain(cmbBurnCode, cvd)
                ' Defaults the burn code to the second domain entry. With zero or one item nothing
                ' is preselected. For example, three loaded codes give SelectedIndex 1.
                If cmbBurnCode.Items.Count > 1 Then cmbBurnCode.SelectedIndex = 1

            Catch ex As Exception
                Call LogError(ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Exposes the unit-assignment helper that btnAssignToUnits_Click drives. It is held by
    ''' reference, not copied.
    ''' </summary>
    Public Property UnitA() As clsUnitAssignmentDH
        Get
            Try
                UnitA = mUnitA
            Catch ex As Exception
                Call LogError(ex.ToString)
                UnitA = Nothing
            End Try
        End Get
        Set(ByVal vNewValue As clsUnitAssignmentDH)
            Try
                mUnitA = vNewValue
            Catch ex As Exception
                Call LogError(ex.ToString)
            End Try
        End Set
    End Property

    Public Property FireMetadata() As clsFIMTMetadataNET
        Get
            Try
                FireMetadata = mFireMetadata
            Catch ex As Exception
                Call LogError(ex.ToString)
                FireMetadata = Nothing
            End Try
        End Get
        Set(ByVal vNewValue As clsFIMTMetadataNET)
            Try
                mFireMetadata = vNewValue
            Catch ex As Exception
                Call LogError(ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Display only. The size text is trimmed and shown in a label, and there is no getter.
    ''' </summary>
    Public WriteOnly Property PolySize() As String
        Set(ByVal strValue As String)
            Try
                lblPolySize.Text = Trim(strValue)
            Catch ex As Exception
                Call LogError(ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' This and the next three text properties trim on both set and get. For example, "  12 " is
    ''' stored and returned as "12". A failed read returns "".
    ''' </summary>
    Public Property UnitID() As String
        Get
            Try
                UnitID = Trim(txtUnitID.Text)
            Catch ex As Exception
                Call LogError(ex.ToString)
                UnitID = ""
            End Try
        End Get
        Set(ByVal strValue As String)
            Try
                txtUnitID.Text = Trim(strValue)
            Catch ex As Exception
                Call LogError(ex.ToString)
            End Try
        End Set
    End Property

    Public Property FireUnit_ID() As String
        Get
            Try
                FireUnit_ID = Trim(txtFireUnit_Id.Text)
            Catch ex As Exception
                Call LogError(ex.ToString)
                FireUnit_ID = ""
            End Try
        End Get
        Set(ByVal strValue As String)
            Try
                txtFireUnit_Id.Text = Trim(strValue)
            Catch ex As Exception
                Call LogError(ex.ToString)
            End Try
        End Set
    End Property

    Public Property FireNumber() As String
        Get
            Try
                FireNumber = Trim(txtFireNumber.Text)
            Catch ex As Exception
                Call LogError(ex.ToString)
                FireNumber = ""
            End Try
        End Get
        Set(ByVal strValue As String)
            Try
                txtFireNumber.Text = Trim(strValue)
            Catch ex As Exception
                Call LogError(ex.ToString)
            End Try
        End Set
    End Property

    Public Property FireName() As String
        Get
            Try
                FireName = Trim(txtFireName.Text)
            Catch ex As Exception
                Call LogError(ex.ToString)
                FireName = ""
            End Try
        End Get
        Set(ByVal strValue As String)
            Try
                txtFireName.Text = Trim(strValue)
            Catch ex As Exception
                Call LogError(ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other text fields, the label is passed through untrimmed, so leading and trailing
    ''' spaces survive.
    ''' </summary>
    Public Property Feature_Label() As String
        Get
            Try
                Feature_Label = txtLabel.Text
            Catch ex As Exception
                Call LogError(ex.ToString)
                Feature_Label = ""
            End Try
        End Get
        Set(ByVal strLabel As String)
            Try
                txtLabel.Text = strLabel
            Catch ex As Exception
                Call LogError(ex.ToString)
            End Try
        End Set
    End Property

    Public Property BurnCode() As Integer
        Get
            ' The value comes from the combo's current selection through GetCodedValue, not from
            ' m_nBurnCode. These code properties have no Try block, so their exceptions reach the
            ' caller.
            BurnCode = GetCodedValue(cmbBurnCode)
        End Get
        Set(ByVal value As Integer)
            ' Selecting relies on the combo already holding the domain items from the Workspace
            ' setter.
            m_nBurnCode = SetCodedValue(value, cmbBurnCode)
        End Set
    End Property

    Public Property BurnClassCode() As Integer
        Get
            BurnClassCode = GetCodedValue(cmbBurnClass)
        End Get
        Set(ByVal value As Integer)
            m_nBurnClassCode = SetCodedValue(value, cmbBurnClass)
        End Set
    End Property

    Public Property FireClassCode() As Integer
        Get
            FireClassCode = GetCodedValue(cmbFireClass)
        End Get
        Set(ByVal value As Integer)
            m_nFireClassCode = SetCodedValue(value, cmbFireClass)
        End Set
    End Property

End Class
