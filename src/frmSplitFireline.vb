''' <summary>
''' Dialog that lets the user choose a blue and a green fireline type from two combo boxes, both
''' filled from the same coded value domain. The caller assigns FirelineTypes first to fill the
''' combos, may then set BlueType and GreenType to preselect entries, and shows the form. After the
''' form hides, the caller reads Cancelled and the two type values. OK copies the selected codes
''' into the fields, while Cancel only raises the flag.
''' </summary>
Friend Class frmSplitFireline

    ' <summary> Holding variable for cancelled </summary>
    Private mCancelled As Boolean

    ' <summary> Holding variables for return values </summary>
    Private mBlueType As Integer
    Private mGreenType As Integer

#Region " Properties "

    ' <summary> Was the operation cancelled? </summary>
    Public ReadOnly Property Cancelled() As Boolean
        Get
            On Error Resume Next

            Cancelled = mCancelled

        End Get
    End Property


    ' <summary> Get/set blue fireline type </summary>
    Public Property BlueType() As Integer
        Get
            BlueType = mBlueType


        End Get
        Set(ByVal Value As Integer)
            Try
                ' PreselectSubtype logs and swallows its own errors, so the field is stored even
                ' when no matching entry could be selected.
                Call PreselectSubtype(cmbBlueSubtype, Value)
                mBlueType = Value


            Catch ex As Exception
                LogError(ex.ToString)
            End Try

        End Set
    End Property


    ' <summary> Get/set green fireline type </summary>
    Public Property GreenType() As Integer
        Get
            GreenType = mGreenType


        End Get
        Set(ByVal Value As Integer)
            Try
                Call PreselectSubtype(cmbGreenSubtype, Value)
                mGreenType = Value

            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        End Set
    End Property


    ' <summary> Set all line type domains from a CVD </summary>
    Public WriteOnly Property FirelineTypes() As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
        Set(ByVal Value As ESRI.ArcGIS.Geodatabase.ICodedValueDomain)
            ' Clearing first means a repeated assignment replaces the domain's entries instead of
            ' appending duplicates.
            cmbBlueSubtype.Items.Clear()
            cmbGreenSubtype.Items.Clear()

            Call LoadComboWithCVDomain(cmbBlueSubtype, Value)
            Call LoadComboWithCVDomain(cmbGreenSubtype, Value)
        End Set
    End Property

#End Region

#Region " Events "
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Hide rather than Close keeps the instance alive, so the caller can still read
            ' Cancelled after the dialog returns.
            mCancelled = True
            Me.Hide()

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            Dim pCVDItem As clsCVDItem

            mCancelled = False

            ' If no item is selected, the cast gives Nothing and reading Value throws. The error
            ' is logged, Hide is skipped and the dialog stays open.
            pCVDItem = CType(cmbBlueSubtype.SelectedItem, clsCVDItem)
            mBlueType = pCVDItem.Value

            pCVDItem = CType(cmbGreenSubtype.SelectedItem, clsCVDItem)
            mGreenType = pCVDItem.Value


            Me.Hide()

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub frmSplitFireline_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Load starts each use with not-cancelled and both types at zero.
            mCancelled = False
            mBlueType = 0
            mGreenType = 0

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub PreselectSubtype(ByRef Combo As ComboBox, ByRef SubtypeCode As Integer)
        Try
            Call SetCodedValue(SubtypeCode, Combo)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
#End Region

End Class
