' Dialog that collects the settings for an ownership report from the active map: a polygon layer,
' one of that layer's attribute fields, an output feature class path, and two check-box options.
' The caller must assign ActMap before the form first loads, because both Load and the layer
' list's change handler walk mMap's layers. Picking a layer refills the field list from that
' layer's fields. OK validates and hides the form, and Cancel just hides it, so the caller reads
' Cancelled and then the read-only properties from the still-living form. Option Compare Text
' makes every layer-name comparison here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem

Friend Class frmOwnerRept
    Inherits System.Windows.Forms.Form

    '=========================================================================
    '   Description:    This form allows the user to choose the ownership
    '           layer, the ownership layer summary field, and an
    '           output polygon feature class.  This form also supports
    '           an option to include geoprocessor messages in the report.
    '=========================================================================
    Friend Cancelled As Boolean
    ''' <summary>
    ''' Supplied through ActMap; if it is still Nothing when Load runs, the Layers call throws, the
    ''' error is logged, and both lists stay empty.
    ''' </summary>
    Private mMap As IMap

    '=========================================================================
    '   Procedure:    cmdBrowse_Click
    '
    '   Description:  Browse for output file.
    '=========================================================================
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click

        Try

            Dim pFilter As IGxObjectFilter
            pFilter = New GxFilterFeatureClasses

            Dim pObjFilter As IGxObjectFilterCollection

            Dim pDialog As IGxDialog
            pDialog = New GxDialog

            ' Both interfaces point at the same dialog object, so filters added through pObjFilter
            ' apply to pDialog.
            pObjFilter = pDialog

            ' True makes the feature class filter the dialog's default filter.
            pObjFilter.AddFilter(pFilter, True)

            pDialog.Title = "Create a new feature class..."
            Dim pTest As Boolean

            ' Returns False when the user cancels the save dialog, and the earlier path in txtPath
            ' is then kept.
            pTest = pDialog.DoModalSave(0)

            If pTest = False Then Exit Sub

            txtPath.ReadOnly = False
            ' The folder and the typed name are joined with a backslash, so a location "A\B" and
            ' name "own" give "A\B\own". The box is otherwise read-only, so this dialog is the
            ' only way to fill it.
            txtPath.Text = pDialog.FinalLocation.FullName & "\" & pDialog.Name
            txtPath.ReadOnly = True

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    '=========================================================================
    '   Procedure:    cmdCancel_Click
    '
    '   Description:  Cancel form.
    '=========================================================================
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        ' With no control box, Alt+F4 still closes the form; Load sets Cancelled to True, so that
        ' reads as Cancel too.
        Cancelled = True
        ' Hiding instead of closing keeps the form and its controls alive for the caller to
        ' inspect.
        Me.Hide()

    End Sub

    '=========================================================================
    '   Procedure:    cmdOK_Click
    '
    '   Description:  Make sure the form is filled out correctly then
    '           hide the form.
    '=========================================================================
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Both lists are drop-down lists, which keep no text but an item's: the "<SELECT ONE>"
        ' set in Load and SelectedIndexChanged leaves nothing selected.
        If cmbLayer.SelectedIndex = -1 Then
            MsgBox("Please choose an ownership layer.", MsgBoxStyle.Exclamation, "Ownership Report")
            Exit Sub
        ElseIf cmbField.SelectedIndex = -1 Then
            MsgBox("Please choose an summary field.", MsgBoxStyle.Exclamation, "Ownership Report")
            Exit Sub
        ElseIf Len(txtPath.Text) = 0 Then
            MsgBox("Please enter an output feature class path.", MsgBoxStyle.Exclamation, "Ownership Report")
            Exit Sub
        End If

        Cancelled = False
        ' Cancelled is cleared only here, after all three checks pass.
        Me.Hide()

    End Sub

    '=========================================================================
    '   Procedure:    frmOwnerRept_Load
    '
    '   Description:  Load combo box with the map document polygon layers.
    '=========================================================================
    Private Sub frmOwnerRept_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Set before anything else so that any exit other than a valid OK reports as cancelled.
        ' Load fires only on an instance's first show, so a hidden and reshown form keeps its
        ' previous values.
        Cancelled = True
        Try

            txtPath.Enabled = True
            txtPath.Text = ""
            txtPath.ReadOnly = True
            ' The geoprocessor-messages option is turned on each time Load runs.
            chkGeoPr.CheckState = System.Windows.Forms.CheckState.Checked

            Dim pLayer As ILayer = Nothing
            Dim pFLayer As IFeatureLayer = Nothing
            Dim pFeatCls As IFeatureClass = Nothing
            Dim pEnumLayer As IEnumLayer = Nothing

            Dim pUID As UID = New UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"

            ' True asks for layers nested inside group layers as well, limited to the type given
            ' by pUID.
            pEnumLayer = mMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next

            'Add all polygon layers to the combobox.
            cmbLayer.Items.Clear()
            Do While (Not pLayer Is Nothing)
                If TypeOf pLayer Is FeatureLayer Then

                    pFLayer = pLayer
                    pFeatCls = pFLayer.FeatureClass

                    ' A layer joins the list only if it has a feature class, its shapes are
                    ' polygons, and its name is neither of the two fire layer names. Because And
                    ' and AndAlso bind equally left to right, ShapeType is read only when pFeatCls
                    ' is not Nothing.
                    If Not pFeatCls Is Nothing AndAlso pFeatCls.ShapeType = esriGeometryType.esriGeometryPolygon And _
                       pLayer.Name <> "FirePolygon" And _
                       pLayer.Name <> "Hist_FirePolygon" Then

                        cmbLayer.Items.Add(pLayer.Name)

                    End If

                End If

                pLayer = pEnumLayer.Next
            Loop
            cmbLayer.Text = "<SELECT ONE>"

            ' The field list stays disabled until a layer is chosen.
            cmbField.Enabled = False
            cmbField.Items.Clear()

            pLayer = Nothing
            pFLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    Private Sub cmbLayer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLayer.SelectedIndexChanged

        Try
            Dim pLayer As ILayer = Nothing
            Dim pFLayer As IFeatureLayer = Nothing
            Dim pEnumLayer As IEnumLayer = Nothing
            Dim pFeatCls As IFeatureClass = Nothing
            Dim pFields As IFields
            Dim i As Integer
            Dim intNumFds As Integer

            Dim pUID As UID = New UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"

            ' The layer list holds names only, so the chosen layer is found again by walking the
            ' same filtered set of layers.
            pEnumLayer = mMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next

            'Load summary combobox.
            Do While (Not pLayer Is Nothing)
                If TypeOf pLayer Is FeatureLayer Then
                    ' Every layer with the chosen name is processed, and because the field list is
                    ' cleared for each match, the fields of the last matching layer win.
                    If pLayer.Name = cmbLayer.Text Then

                        cmbField.Enabled = True
                        cmbField.Items.Clear()

                        pFLayer = pLayer
                        pFeatCls = pFLayer.FeatureClass
                        ' A matching layer with no feature class makes this line throw, and the
                        ' exception is logged with the field list already cleared and enabled.
                        pFields = pFeatCls.Fields
                        intNumFds = pFields.FieldCount

                        For i = 0 To intNumFds - 1
                            ' Object-ID and geometry fields are skipped, so only ordinary
                            ' attribute fields can be chosen as the summary field.
                            If (pFields.Field(i).Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID) And (pFields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry) Then
                                cmbField.Items.Add(pFields.Field(i).Name)
                            End If
                        Next i

                    End If
                End If
                pLayer = pEnumLayer.Next
            Loop
            ' Each new layer choice resets the field choice, so OK refuses until a field of the
            ' new layer is picked.
            cmbField.Text = "<SELECT ONE>"

            pLayer = Nothing
            pFLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    '=========================================================================
    '   Procedure:    ActMap
    '
    '   Description:  Set current active Map document.
    '=========================================================================
    Friend WriteOnly Property ActMap() As IMap

        Set(ByVal Value As IMap)

            ' Must be set before the form is first shown.
            mMap = Value

        End Set

    End Property
    '=========================================================================
    '   Procedure:    OwnLayName
    '
    '   Description:  Return ownership layer name.
    '=========================================================================
    Friend ReadOnly Property OwnLayName() As String

        Get

            ' Returns the layer name, which is meaningful only when Cancelled is False.
            OwnLayName = cmbLayer.Text

        End Get

    End Property
    '=========================================================================
    '   Procedure:    SumField
    '
    '   Description:  Return summary field name.
    '=========================================================================
    Friend ReadOnly Property SumField() As String

        Get

            ' Returns the field name chosen from the selected layer's non-OID, non-geometry
            ' fields.
            SumField = cmbField.Text

        End Get

    End Property
    '=========================================================================
    '   Procedure:    OutPath
    '
    '   Description:  Return output polygon feature class path and name.
    '=========================================================================
    Friend ReadOnly Property OutPath() As String

        Get

            ' Returns the folder and name joined in cmdBrowse_Click.
            OutPath = txtPath.Text

        End Get

    End Property
    '=========================================================================
    '   Procedure:    AddGeoPr
    '
    '   Description:  Return add geoprocessor messages to report option.
    '=========================================================================
    Friend ReadOnly Property AddGeoPr() As Boolean

        Get

            ' True unless the user clears the box, since Load checks it.
            AddGeoPr = chkGeoPr.Checked

        End Get

    End Property
    Friend ReadOnly Property AddToMap() As Boolean

        Get
            ' Load does not touch this box, so its state comes from the form's designer settings
            ' or an earlier showing.
            AddToMap = chkAddToMap.Checked

        End Get

    End Property

End Class
