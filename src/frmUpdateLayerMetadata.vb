Imports ESRI.ArcGIS.Framework
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Callers read Cancel and AutoUpdate after the dialog; both buttons only hide the form, so the
''' instance must stay alive until then.
''' </summary>
Friend Class frmUpdateLayerMetadata
    Inherits System.Windows.Forms.Form

    '''<summary> My Application </summary>
    Private mpApp As IApplication

    'Used to determine if the tool should continue
    '''<summary> Cancel </summary>
    Private mbCancel As Boolean
    'used to determine if the update should be automatically performed
    '''<summary> AutoUpdate </summary>
    Private mbAutoUpdate As Boolean

    '''<summary> Set </summary>
    Friend WriteOnly Property App() As IApplication
        Set(ByVal value As IApplication)
            mpApp = value
        End Set
    End Property

    '''<summary> Cancel </summary>
    Friend ReadOnly Property Cancel() As Boolean
        Get
            Cancel = mbCancel
        End Get
    End Property

    '''<summary> AutoUpdate </summary>
    Friend Property AutoUpdate() As Boolean
        Get
            AutoUpdate = mbAutoUpdate
        End Get
        Set(ByVal value As Boolean)
            mbAutoUpdate = value
        End Set
    End Property

    Private Sub cmdUpdateMetadata_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateMetadata.Click
        Dim nCount As Short
        ' This runs at once whether or not OK or Cancel is pressed later, and App must be set
        ' first.
        nCount = UpdateLayerMetadataAllLayers(mpApp)

        MsgBox("Metadata updated for " & nCount & " layers.")
    End Sub

    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        mbCancel = False
        'Check the autoUpdate chkbx
        If chkAutoUpdate.CheckState = CheckState.Checked Then
            mbAutoUpdate = True
        Else
            mbAutoUpdate = False
        End If
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        ' On Cancel, AutoUpdate keeps its previous value.
        mbCancel = True
        Me.Hide()
    End Sub
End Class
