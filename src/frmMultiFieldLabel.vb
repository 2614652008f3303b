Public Class frmMultiFieldLabel
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Raised with the chosen layer's name when Label is clicked; the caller builds the label
	''' expression from the checked fields.
	''' </summary>
	Public Event LabelFeatures(ByRef sCurrentLayerName As String)

	''' <summary>
	''' Raised with the chosen layer's name when another layer is picked; the caller refills
	''' lstFieldNames.
	''' </summary>
	Public Event UpdateFieldNames(ByRef sCurrentLayerName As String)

	Public Sub New()
	    MyBase.New()
	    'This call is required by the Windows Form Designer.
	    InitializeComponent()
	End Sub

	    Private Sub cmbLayers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLayers.SelectedIndexChanged
	        Dim sLayerName As String = Me.cmbLayers.Text
	        RaiseEvent UpdateFieldNames(sLayerName)
	    End Sub

	    Private Sub cmdLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLabel.Click
	        Dim sLayerName As String = Me.cmbLayers.Text
	        RaiseEvent LabelFeatures(sLayerName)
	    End Sub

	    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
	        Me.Hide()
	    End Sub
End Class
