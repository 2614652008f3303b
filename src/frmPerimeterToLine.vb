''' <summary>
''' Lets the user pick one feature layer from a list and reports whether they confirmed or
''' cancelled. The caller first passes a Collection of feature layers to LoadFeaLayers, which wraps
''' each one in a clsFeaLayItem and lists it. After OK or Cancel hides the form, the caller reads
''' Cancelled and SelectedLineLayer. mCancelled starts as True, so only the OK button makes
''' Cancelled return False.
''' </summary>
Public Class frmPerimeterToLine
	Inherits System.Windows.Forms.Form

	Public Sub New()
	    MyBase.New()
	    'This call is required by the Windows Form Designer.
	    InitializeComponent()
	    ' Because this starts as True, closing the form any way other than OK leaves Cancelled
	    ' reporting True.
	    mCancelled = True
	End Sub

	    ''' <summary>
	    ''' Returns Nothing when no item is selected or when reading the selection throws.
	    ''' </summary>
	    Public ReadOnly Property SelectedLineLayer() As ESRI.ArcGIS.Carto.IFeatureLayer
	       Get
	            Try
	                Dim pFeatLyr As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
	                Dim pFeatLyrItem As clsFeaLayItem = Nothing
	                If Not Me.lstCurrentLayers.SelectedItem Is Nothing Then
	                    ' The item is converted to clsFeaLayItem at run time, so an item of any
	                    ' other type throws and the Catch returns Nothing.
	                    pFeatLyrItem = Me.lstCurrentLayers.SelectedItem
	                End If
	                If Not pFeatLyrItem Is Nothing Then
	                    pFeatLyr = pFeatLyrItem.FeatureLayer
	                End If
	                SelectedLineLayer = pFeatLyr
	            Catch ex As Exception
	                LogError(ex.ToString)
	                SelectedLineLayer = Nothing
	            End Try
	        End Get
	    End Property
	
	    Private mCancelled As Boolean
	    Public ReadOnly Property Cancelled() As Boolean
	       Get
	            Try
	                Cancelled = mCancelled
	            Catch ex As Exception
	                Cancelled = True
	            End Try
	            
	        End Get
	    End Property

	    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
	        mCancelled = False
	        ' The form is hidden rather than closed, so the caller can still read the list
	        ' selection and Cancelled afterwards.
	        Me.Hide()
	    End Sub

	    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
	        mCancelled = True
	        Me.Hide()
	    End Sub

	    Public Sub LoadFeaLayers(ByVal pCol As Collection)
	        Dim pFeatLyr As ESRI.ArcGIS.Carto.IFeatureLayer
	        Dim pFeatLyrItem As clsFeaLayItem
	        Try
	            pFeatLyr = Nothing
	            ' The list is cleared first, so each call replaces the earlier entries, and a
	            ' Nothing collection leaves the list empty.
	            Me.lstCurrentLayers.Items.Clear()
	            If Not pCol Is Nothing Then
	                ' Every element must convert to IFeatureLayer; one that does not throws, which
	                ' stops the loop and logs the error, while the items already added stay
	                ' listed.
	                For Each pFeatLyr In pCol
	                    pFeatLyrItem = New clsFeaLayItem(pFeatLyr)
	                    Me.lstCurrentLayers.Items.Add(pFeatLyrItem)
	                Next
	            End If
	            pFeatLyr = Nothing
	        Catch ex As Exception
	            LogError(ex.ToString)
	        End Try
	    End Sub
End Class
