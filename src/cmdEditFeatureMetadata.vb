Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Toolbar command that writes one set of metadata values onto every feature in the editor's
''' selection, inside a single edit operation.
''' </summary>
Public NotInheritable Class cmdEditFeatureMetadata
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    'class to create commands to edit feature-level metadata in FIMT layers.

    Private m_application As IApplication
    Private mEditor As IEditor

    'class constructor
    Public Sub New()
        MyBase.New()

        MyBase.m_caption = "FIMT Feature Metadata"
        MyBase.m_message = "Edit feature-level metadata for the selected FIMT feature."
        MyBase.m_toolTip = "FIMT Feature Metadata"
        MyBase.m_name = "FIMTUtilitiesNET_cmdEditFeatureMetadata"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    'add-in must have valid ArcMap application, potentially with an active editor session to begin with
    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' Without a hook the command keeps the base enabled state and never gets an editor, so
        ' OnClick relies on OnCreate having run with a hook.
        If hook Is Nothing Then Exit Sub
        m_application = hook
        ' Only the first command created sets the shared application; later ones leave it
        ' unchanged.
        If g_App Is Nothing Then
            g_App = m_application
        End If

        mEditor = GetEditor()

        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    'this button is enabled only if:
    '1. There are selected features in the active map, and
    '2. The 'FIMTWorkspace' forward hack is defined, and
    '3. The selected features are within the 'FIMTWorkspace'
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Enabled = MyBase.Enabled

                'Try to see if there are selected features
                If GetFocusMap(My.ArcMap.ThisApplication).SelectionCount > 0 Then
                    ' The shared flags are refreshed here as a side effect; cmdEditIncident only
                    ' reads them, so its state follows the last refresh.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    Enabled = g_HasFimtWorkSpace
                Else
                    Enabled = False
                End If
                If Enabled Then 'we have features
                    g_IsEditing = EditInProgress(m_application)
                    Enabled = g_IsEditing
                End If
            Catch
                ' Any failure, such as no focus map, disables the button instead of raising.
                Enabled = False
            End Try
        End Get
    End Property

    'when this button is clicked, create and save/update the feature-level metadata table in the IncidentWorkspace
    Public Overrides Sub OnClick()
        Dim bGdbDefaults As Boolean
        Dim i As Short
        Dim Res As Short
        Dim bInOperation As Boolean = False

        Try
            Dim incInfo As IIncidentInfo = GetIncidentInfo()

            'start something
            Dim pEnumFeature As IEnumFeature = mEditor.EditSelection
            pEnumFeature.Reset()
            Dim pFeature As IFeature = pEnumFeature.Next

            Dim pFeatMetadata As New clsFIMTMetadataNET
            pFeatMetadata.IncidentWorkspace = GetFIMTWorkspace()

            ' One feature pre-fills the form from its own stored metadata; several use the
            ' incident defaults, since no single feature's values apply to all.
            If mEditor.SelectionCount = 1 Then 'get the relevant info from the feature
                pFeatMetadata.GetFeatureMetaData(pFeature)
            Else ' use the current incident info or fill in defaults
                pFeatMetadata.CaptureDate = Today
                ' Hours and minutes with no separator, e.g. 14:05 gives "1405".
                pFeatMetadata.CaptureTime = Now.ToString("HHmm")
                pFeatMetadata.Agency = incInfo.IncidentAgency
                pFeatMetadata.Contact = incInfo.IncidentContact
                pFeatMetadata.Phone = incInfo.IncidentPhone
                pFeatMetadata.Email = incInfo.IncidentEmail
                pFeatMetadata.Comments = incInfo.IncidentComments
            End If

            pFeatMetadata.GetUserMetadata()
            If pFeatMetadata.Cancelled Then 'user cancelled
                Exit Sub
            End If

            If mEditor.SelectionCount > 1 Then
                ' MsgBox returns 1 for OK; a single feature skips the prompt by setting 1
                ' directly.
                Res = MsgBox("Metadata settings will be" & vbCrLf & "applied to all selected features!", vbOKCancel, "FIMT Warning")
            Else
                Res = 1
            End If
            If Res = 1 Then

                bGdbDefaults = True

                ' One operation, so the whole batch undoes as a single step.
                mEditor.StartOperation()
                bInOperation = True

                ' The enumerator was already advanced for the first feature, so it must restart
                ' before the save loop.
                pEnumFeature.Reset()
                For i = 0 To mEditor.SelectionCount - 1
                    pFeature = pEnumFeature.Next

                    'always has some metadata
                    pFeatMetadata.SaveMetadata(pFeature)
                    pFeature.Store()
                Next i

                mEditor.StopOperation("Edit Feature Metadata")
                bInOperation = False
            End If

            bGdbDefaults = False

        Catch error_res As Exception
            If bInOperation Then
                mEditor.AbortOperation()
            End If
            LogError(error_res.ToString)
        End Try
    End Sub

End Class
