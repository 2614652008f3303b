' Two ArcMap commands work on the layers of the current incident: one opens a dialog for changing
' the incident layers' symbols, and the other builds stacked label expressions from fields the
' user checks. Both are enabled only inside ArcMap and only while HasFimtWorkspace reports true,
' and both record the hook in the shared g_App the first time any of them is created. The
' incident's layer dictionary, returned by GetIncidentInfo, is the source of every layer lookup.
' For labels, OnClick fills the dialog's layer combo and field list, and the dialog then raises
' UpdateFieldNames and LabelFeatures, whose handlers find the layer again by its name. Option
' Compare Text makes the string = and <> tests in this file case-insensitive, including the
' layer-name matches.
Option Compare Text

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.GeoDatabaseDistributed
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Editor
''' <summary>
''' Command that opens the incident symbols dialog over the layers in the current incident's layer
''' dictionary.
''' </summary>
Public NotInheritable Class cmdIncidentSymbols
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    ''' <summary>
    ''' The hook received in OnCreate, kept so OnClick can pass it on as an IMxApplication.
    ''' </summary>
    Private m_application As IApplication
    Private WithEvents frmSym As frmIncidentSymbols
    'A class constructor for creating a command object with a name, caption, message, and tooltip.
    Public Sub New()
        m_caption = "Incident Symbols"
        m_message = "Make global changes to symbols used for the current FIMT incident layers."
        m_toolTip = "Incident Symbols"
        m_name = "FIMTUtilitiesNET_" & "cmdIncidentSymbols"
        Try
            ' The bitmap name is built inside a Try so that a failure is only traced and the
            ' command is still constructed.
            Dim sName As String = Me.GetType.Name & ".bmp"

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Exit Sub
        End If

        ' The cast throws if the hook is not an IApplication; nothing here catches it.
        m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
        ' Only the first command created fills g_App, so every later command shares that same
        ' application reference.
        If g_App Is Nothing Then
            g_App = m_application
        End If
        ' Disable if it is not ArcMap.
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' The framework polls this often, so the workspace check runs again on each poll and its
    ''' result is also stored in the global g_HasFimtWorkSpace. Any exception disables the command
    ''' instead of reaching the framework.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim bResult As Boolean
            Try
                ' The base value is the m_enabled set in OnCreate, so outside ArcMap the workspace
                ' check is skipped.
                bResult = MyBase.Enabled
                If bResult Then
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bResult = g_HasFimtWorkSpace
                End If
                Return bResult
            Catch ex As Exception
                Return False
            End Try
        End Get

    End Property
    Public Overrides Sub OnClick()
        Try

            'look for a string path to GDB
            'if not, go to HIRicaneProps to set
            Dim pIIncidentInfo As IIncidentInfo = GetIncidentInfo()
            ' The FIMT styles are ensured before the form exists, so the dialog can rely on them
            ' when it opens.
            EnsureFimtStyles()
            frmSym = New frmIncidentSymbols
            ' The form gets the dictionary object itself, so it works on the same layer entries
            ' the incident info holds.
            frmSym.LayerDict = pIIncidentInfo.LayerDict
            frmSym.SetMxApp = CType(m_application, IMxApplication)
            ' The dialog is modal, so OnClick does not return until the user closes it.
            frmSym.ShowDialog()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
End Class

''' <summary>
''' Command that lets the user pick an incident layer and fields, then labels that layer with one
''' line per checked field.
''' </summary>
Public NotInheritable Class cmdMultiFieldLabel
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    Private m_application As IApplication
    ''' <summary>
    ''' WithEvents lets the LabelFeatures and UpdateFieldNames handlers below respond while the
    ''' dialog is open.
    ''' </summary>
    Private WithEvents frmMultFields As frmMultiFieldLabel
    'A class constructor for creating a command object with a name, caption, message, and tooltip.
    Public Sub New()
        m_caption = "Label Multiple Fields"
        m_message = "Create ""stacked"" labels from multiple attribute fields."
        m_toolTip = "Label Multiple Fields"
        m_name = "FIMTUtilitiesNET_" & "cmdMultiFieldLabel"
        Try
            Dim sName As String = Me.GetType.Name & ".bmp"

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Exit Sub
        End If

        m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
        If g_App Is Nothing Then
            g_App = m_application
        End If
        ' Disable if it is not ArcMap.
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
        Exit Sub
    End Sub
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim bResult As Boolean
            Try
                bResult = MyBase.Enabled
                If bResult Then
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bResult = g_HasFimtWorkSpace
                End If
                Return bResult
            Catch ex As Exception
                Return False
            End Try
        End Get

    End Property
    Public Overrides Sub OnClick()
        Try
            'used to fill in name fields to set the featurelayer etc
            Dim pFeatureLayer As IGeoFeatureLayer = Nothing

            'look for a string path to GDB
            'if not, go to HIRicaneProps to set
            Dim pIIncidentInfo As IIncidentInfo = GetIncidentInfo()

            ' Each value holds a layer's class names and its current and history layers.
            Dim dictRequestLayers As Dictionary(Of String, clsFIMTLayerInfo) = pIIncidentInfo.LayerDict

            'populate name fields
            frmMultFields = New frmMultiFieldLabel
            Dim bFoundLayer As Boolean = False
            Dim pFeatureClass As IFeatureClass
            ' With an empty dictionary the combo and field list stay empty, but the dialog is
            ' still shown.
            If dictRequestLayers.Count > 0 Then
                Dim col As ICollection = dictRequestLayers.Keys
                Dim iter As IEnumerator = col.GetEnumerator
                Dim nameKey As Object
                Dim clsFimt As clsFIMTLayerInfo
                ' The first pass lists current layers, so whenever any current layer qualifies,
                ' the first one becomes the default selection.
                While iter.MoveNext
                    'this kinda bites, but we go with the current layer first
                    'since current could be name_EDIT 
                    nameKey = iter.Current
                    clsFimt = dictRequestLayers(nameKey)
                    ' Annotation classes are skipped: any class name that contains ANNO anywhere
                    ' is left out of the combo.
                    If InStr(UCase(clsFimt.ClassName), "ANNO", CompareMethod.Text) = 0 Then
                        pFeatureLayer = clsFimt.CurrentLayer

                        If pFeatureLayer IsNot Nothing Then
                            pFeatureClass = pFeatureLayer.FeatureClass
                            ' Only simple feature classes are offered; other feature types cannot
                            ' take these labels.
                            If pFeatureClass.FeatureType = esriFeatureType.esriFTSimple Then
                                ' The first qualifying layer fills the field list and sets the
                                ' combo text; every later one is only appended to the combo.
                                If bFoundLayer Then
                                    'just populate the combo box
                                    frmMultFields.cmbLayers.Items.Add(pFeatureLayer.Name)
                                Else
                                    'get the first layer from the colelction to pre-populate the fields
                                    PopulateFields(pFeatureLayer)
                                    'just populate the combo box
                                    frmMultFields.cmbLayers.Items.Add(pFeatureLayer.Name)
                                    'next default the combo to this layer
                                    frmMultFields.cmbLayers.Text = pFeatureLayer.Name
                                    bFoundLayer = True

                                End If

                            End If

                        End If
                    End If

                End While

                ' The same enumerator is rewound so the history layers are appended after all
                ' current layers. bFoundLayer carries over, so a history layer becomes the default
                ' only when no current layer qualified.
                iter.Reset()

                While iter.MoveNext
                    nameKey = iter.Current
                    clsFimt = dictRequestLayers(nameKey)
                    ' The same ANNO exclusion is applied here, but to the history class name.
                    If InStr(UCase(clsFimt.HistoryClassName), "ANNO", CompareMethod.Text) = 0 Then
                        pFeatureLayer = clsFimt.CurrentHistLayer

                        If pFeatureLayer IsNot Nothing Then
                            pFeatureClass = pFeatureLayer.FeatureClass
                            If pFeatureClass.FeatureType = esriFeatureType.esriFTSimple Then
                                If bFoundLayer Then
                                    'just populate the combo box
                                    frmMultFields.cmbLayers.Items.Add(pFeatureLayer.Name)
                                Else
                                    'this is the critical step
                                    'get the first layer from the colelction to pre-populate the fields
                                    PopulateFields(pFeatureLayer)
                                    'just populate the combo box
                                    frmMultFields.cmbLayers.Items.Add(pFeatureLayer.Name)
                                    'next default the combo to name_HIST layer
                                    frmMultFields.cmbLayers.Text = pFeatureLayer.Name
                                    bFoundLayer = True

                                End If

                            End If

                        End If
                    End If

                End While

            End If

            ' The form's events are handled while the modal dialog is open; clearing the reference
            ' afterwards stops them from reaching a closed form.
            frmMultFields.ShowDialog()
            frmMultFields = Nothing
            pFeatureLayer = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Finds the layer named in the combo and replaces its first label class with a bold 11-point
    ''' Times New Roman symbol and an expression built from the checked fields, then turns labels
    ''' on.
    ''' </summary>
    Private Sub frmMultFields_LabelFeatures(ByRef sCurrentLayerName As String) Handles frmMultFields.LabelFeatures
        Try
            'used to fill in name fields to set the featurelayer etc
            Dim pFeatureLayer As IGeoFeatureLayer = Nothing
            ' It stays False unless a name match is found, so a loop that ends without a match
            ' falls through to the message below.
            Dim bFoundLayer As Boolean

            'look for a string path to GDB
            'if not, go to HIRicaneProps to set
            Dim pIIncidentInfo As IIncidentInfo = GetIncidentInfo()

            Dim dictRequestLayers As Dictionary(Of String, clsFIMTLayerInfo) = pIIncidentInfo.LayerDict

            'populate name fields
            pFeatureLayer = Nothing
            If dictRequestLayers.Count > 0 Then
                Dim col As ICollection = dictRequestLayers.Keys
                Dim iter As IEnumerator = col.GetEnumerator
                Dim nameKey As Object
                Dim clsFimt As clsFIMTLayerInfo
                While iter.MoveNext
                    nameKey = iter.Current
                    clsFimt = dictRequestLayers(nameKey)
                    If InStr(UCase(clsFimt.ClassName), "ANNO", CompareMethod.Text) = 0 Then
                        ' The layer is looked up in the focus map by class name and workspace
                        ' rather than taken from the dictionary entry.
                        pFeatureLayer = FindFIMTLayer(My.ArcMap.Document.FocusMap, clsFimt.ClassName, pIIncidentInfo.IncidentWorkspace)
                        ' The combo also lists the history layers, found under the history class.
                        If IsNothing(pFeatureLayer) OrElse pFeatureLayer.Name <> sCurrentLayerName Then pFeatureLayer = FindFIMTLayer(My.ArcMap.Document.FocusMap, clsFimt.HistoryClassName, pIIncidentInfo.IncidentWorkspace)
                        'not sure if ths is correct, just hedging
                        If IsNothing(pFeatureLayer) = False Then
                            ' The loop stops at the first entry whose current or history layer has
                            ' the combo's name.
                            If (pFeatureLayer.Name = sCurrentLayerName) Then
                                bFoundLayer = True
                                Exit While
                            End If
                        End If
                    End If
                End While
            End If

            ' Without a match the handler stops after a message, and the layer's labels stay
            ' unchanged.
            If bFoundLayer = False Or IsNothing(pFeatureLayer) = True Then
                MsgBox("did not find layer")
                Exit Sub
            End If

            'only one label class per layer
            Dim pLabelEngineLayerPropertiesColl As IAnnotateLayerPropertiesCollection = pFeatureLayer.AnnotationProperties
            Dim pAnnotateLayerProps As IAnnotateLayerProperties = Nothing
            ' Only item 0 is read, so any other label classes on the layer keep their settings.
            pLabelEngineLayerPropertiesColl.QueryItem(0, pAnnotateLayerProps, Nothing, Nothing)
            pAnnotateLayerProps.Class = "STAGING AREA"

            ' This implicit cast requires the first label class to be a label engine class;
            ' otherwise an exception is thrown and logged.
            Dim pLabelEngineLayerProperties As ILabelEngineLayerProperties = pAnnotateLayerProps
            ' A new symbol is built on each call, so earlier font choices do not carry over.
            Dim pTextSymbol As ITextSymbol = New TextSymbol

            'build a font description
            Dim pFont As stdole.IFontDisp = New stdole.StdFont
            With pFont
                .Name = "Times New Roman"
                .Size = 11
                .Bold = True
                .Italic = False
                .Underline = False
                .Strikethrough = False
            End With

            pTextSymbol.Font = pFont

            'need to set the properties first and then abandon each time through

            pLabelEngineLayerProperties.Symbol = pTextSymbol
            ' Despite its name, this flag only marks that the first checked field has been
            ' written. Later fields are joined with a vbcrlf line break, and the checkbox alone
            ' decides whether field names are shown.
            Dim bIncludeFieldNames As Boolean = False
            Dim sLabelExpression As String = ""
            Dim sFirstFieldName As String
            'set the label expression
            For i As Integer = 0 To frmMultFields.lstFieldNames.Items.Count - 1
                If frmMultFields.lstFieldNames.GetItemChecked(i) = True Then
                    If bIncludeFieldNames Then
                        ' The list shows aliases, so each one is mapped back to a real field name.
                        ' When that lookup fails, the list text is used instead, which covers
                        ' fields that were listed by their name.
                        sFirstFieldName = GetFieldName(pFeatureLayer, frmMultFields.lstFieldNames.Items(i))
                        If sFirstFieldName = "" Then sFirstFieldName = frmMultFields.lstFieldNames.Items(i)
                        If frmMultFields.chkIncludeFieldNames.CheckState <> CheckState.Unchecked Then
                            ' The alias in quotes becomes a literal caption in front of the
                            ' field's value.
                            sLabelExpression = sLabelExpression & " & vbcrlf & " & """" & frmMultFields.lstFieldNames.Items(i) & Chr(34) & " "c & "&" & Chr(34) & ": " & Chr(34) & " "c & "&" & "[" & sFirstFieldName & "]"
                        Else
                            sLabelExpression = sLabelExpression & " & vbcrlf & [" & sFirstFieldName & "]"
                        End If

                    Else
                        sFirstFieldName = GetFieldName(pFeatureLayer, frmMultFields.lstFieldNames.Items(i))
                        If sFirstFieldName = "" Then sFirstFieldName = frmMultFields.lstFieldNames.Items(i)
                        If frmMultFields.chkIncludeFieldNames.CheckState <> CheckState.Unchecked Then
                            sLabelExpression = Chr(34) & frmMultFields.lstFieldNames.Items(i) & Chr(34) & " "c & "&" & Chr(34) & ": " & Chr(34) & " "c & "&" & "[" & sFirstFieldName & "]"
                            bIncludeFieldNames = True
                        Else
                            sLabelExpression = "[" & sFirstFieldName & "]"
                            bIncludeFieldNames = True
                        End If

                    End If
                End If

            Next


            ' The string is assigned as it was built; this code does not check or parse it.
            pLabelEngineLayerProperties.Expression = sLabelExpression

            pFeatureLayer.DisplayAnnotation = True

            Dim pAv As IActiveView = My.ArcMap.Document.ActiveView
            Dim pDoc As IDocumentDirty = My.ArcMap.Document
            ' Marking the document dirty means the label change counts as an unsaved edit; the
            ' refresh then redraws the view with the new labels.
            pDoc.SetDirty()
            pAv.Refresh()
            pAv = Nothing
            pFeatureLayer = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Maps a displayed alias back to the field's real name. It returns an empty string when no
    ''' field has that alias or when any error occurs, which is logged.
    ''' </summary>
    Private Function GetFieldName(ByRef pFeatLayer As IFeatureLayer, ByRef sAlias As String) As String
        Try
            Dim iIndex As Integer
            Dim pField As IField
            Dim pFields As IFields = pFeatLayer.FeatureClass.Fields
            ' FindFieldByAliasName returns -1 when no field has that alias.
            iIndex = pFields.FindFieldByAliasName(sAlias)
            If iIndex <> -1 Then
                pField = pFields.Field(iIndex)
                Return pField.Name
            Else : Return ""
            End If
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Runs when the combo selection changes: it finds the layer with that name among the current
    ''' and history layers and refills the field list from it.
    ''' </summary>
    Private Sub frmMultFields_UpdateFieldNames(ByRef sCurrentLayerName As String) Handles frmMultFields.UpdateFieldNames
        Try
            'used to fill in name fields to set the featurelayer etc
            Dim pFeatureLayer As IGeoFeatureLayer = Nothing

            'look for a string path to GDB
            'if not, go to HIRicaneProps to set
            Dim pIIncidentInfo As IIncidentInfo = GetIncidentInfo()

            Dim dictRequestLayers As Dictionary(Of String, clsFIMTLayerInfo) = pIIncidentInfo.LayerDict

            'populate name fields
            pFeatureLayer = Nothing
            If dictRequestLayers.Count > 0 Then
                Dim col As ICollection = dictRequestLayers.Keys
                Dim iter As IEnumerator = col.GetEnumerator
                Dim nameKey As Object
                Dim clsFimt As clsFIMTLayerInfo
                While iter.MoveNext
                    nameKey = iter.Current
                    clsFimt = dictRequestLayers(nameKey)
                    ' For each entry the current layer is checked before the history layer, and
                    ' the scan stops at the first name match.
                    pFeatureLayer = clsFimt.CurrentLayer

                    If IsNothing(pFeatureLayer) = False Then
                        If (pFeatureLayer.Name = sCurrentLayerName) Then
                            Exit While
                        End If
                    End If
                    pFeatureLayer = clsFimt.CurrentHistLayer
                    If IsNothing(pFeatureLayer) = False Then
                        If (pFeatureLayer.Name = sCurrentLayerName) Then
                            Exit While
                        End If

                    End If

                End While
            End If
            'hack to make sure precedes fill in field names
            frmMultFields.cmbLayers.Text = sCurrentLayerName

            ' If no layer object is left after the scan, the field list keeps its previous
            ' contents.
            If IsNothing(pFeatureLayer) = False Then
                PopulateFields(pFeatureLayer)


            End If
            pFeatureLayer = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Refills the field list with the layer's double, single, integer, small integer, string and
    ''' date fields. Geometry, object ID and other field types are not listed.
    ''' </summary>
    Private Sub PopulateFields(ByRef pFeatLayer As IFeatureLayer)
        Try
            Dim pField As IField
            ' The list is cleared first so fields from the previously chosen layer do not remain.
            frmMultFields.lstFieldNames.Items.Clear()
            For i As Int16 = 0 To pFeatLayer.FeatureClass.Fields.FieldCount - 1
                pField = pFeatLayer.FeatureClass.Fields.Field(i)
                If pField.Type = esriFieldType.esriFieldTypeDouble _
        Or pField.Type = esriFieldType.esriFieldTypeSingle _
        Or pField.Type = esriFieldType.esriFieldTypeInteger _
        Or pField.Type = esriFieldType.esriFieldTypeSmallInteger _
        Or pField.Type = esriFieldType.esriFieldTypeString _
        Or pField.Type = esriFieldType.esriFieldTypeDate Then
                    ' A field is shown by its alias when it has one and by its name otherwise;
                    ' GetFieldName and its fallback undo this when the expression is built.
                    If pField.AliasName = "" Then
                        frmMultFields.lstFieldNames.Items.Add(pField.Name)

                    Else
                        frmMultFields.lstFieldNames.Items.Add(pField.AliasName)

                    End If
                End If


            Next
            frmMultFields.lstFieldNames.Refresh()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try


    End Sub



End Class
