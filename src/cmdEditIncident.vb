' Starts an edit session on the FIMT incident workspace once three checks pass: the workspace
' allows writing, it is editable, and the active data frame holds a layer named after the current
' incident. OnCreate must run first, because it stores the application and the editor that OnClick
' uses. Enabled does no lookups of its own. It reads the shared globals g_HasFimtWorkSpace and
' g_IsEditing, which the Enabled getters of the other commands refresh. Option Compare Text makes
' the layer-name comparison in OnClick case-insensitive.
Option Compare Text
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase

Public NotInheritable Class cmdEditIncident
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    Private m_application As IApplication
    Private mEditor As IEditor

    'class constructor
    Public Sub New()
        MyBase.New()

        MyBase.m_caption = "Edit Incident"
        MyBase.m_message = "Start editing the current FIMT Fire incident"
        MyBase.m_toolTip = "Edit Incident"
        MyBase.m_name = "FIMTUtilitiesNET_cmdEditIncident"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    'executed when the add-in is loaded
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub
        m_application = hook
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

    'this button is enabled provided that: 
    '1. we have a defined 'FIMTWorkspace' forward hack, and
    '2. we are not currently editing
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Enabled = MyBase.Enabled
                ' The base value is False when OnCreate was given a hook that is not an ArcMap
                ' application, so the globals are never consulted in that case.
                If Enabled Then ' we have a GDB
                    Enabled = g_HasFimtWorkSpace
                End If
                If Enabled Then ' Check if an edit session is not already active
                    ' The button is offered only when no edit session is running, because OnClick
                    ' would try to start a second one.
                    Enabled = Not g_IsEditing
                End If
            Catch
                Enabled = False
            End Try
        End Get
    End Property

    'when this button is clicked, edit the FIMT incident
    Public Overrides Sub OnClick()
        Try

            Dim pLayer As ILayer = Nothing

            Dim CLSID As UID = New UIDClass
            Dim bReadWrite As Boolean = True
            Dim bEditable As Boolean = True
            Dim bInDataFrame As Boolean = False
            If HasFimtWorkspace() Then 'Check if we have a GDB
                '1 Check if we have write permisions
                Dim pWorkspace As IWorkspace = GetFIMTWorkspace()
                Dim pWs As IWorkspaceProperties = pWorkspace
                ' When property 2 is supported, its value is negated into bReadWrite. If it is
                ' unsupported, the default of True stays, so the check passes.
                Dim pBoolProp As IWorkspaceProperty = pWs.Property(esriWorkspacePropertyGroupType.esriWorkspacePropertyGroup, 2)
                If pBoolProp.IsSupported Then
                    bReadWrite = CBool(Not pBoolProp.PropertyValue)
                End If
                ' Property 1 is read as-is into bEditable. It also defaults to True when the
                ' workspace does not support it.
                pBoolProp = pWs.Property(esriWorkspacePropertyGroupType.esriWorkspacePropertyGroup, 1)
                If pBoolProp.IsSupported Then
                    bEditable = CBool(pBoolProp.PropertyValue)
                End If
                '2 check if the GDB is in the active DataFrame
                Dim CurrentIncidentInfo As IIncidentInfo = GetIncidentInfo()
                ' This builds the layer name to look for from three fields, joined by "::". For
                ' example, name Ridge, unit AB-CDE and number 12 give "Ridge::AB-CDE::12".
                Dim IncidentName As String = CurrentIncidentInfo.IncidentName & "::" & CurrentIncidentInfo.IncidentUnitId & "::" & CurrentIncidentInfo.IncidentNumber
                Dim pDoc As IMxDocument
                Dim pMap As IMap
                pDoc = m_application.Document
                pMap = pDoc.FocusMap
                Dim pEnumLayer As IEnumLayer
                CLSID.Value = "{EDAD6644-1810-11D1-86AE-0000F8751720}"
                ' The True argument makes the enumeration recurse into group layers, and the UID
                ' set above filters which layers are returned.
                pEnumLayer = pMap.Layers(CLSID, True)
                pEnumLayer.Reset()
                pLayer = pEnumLayer.Next
                ' The loop keeps going after a match. Any single layer with the incident name sets
                ' bInDataFrame, and nothing ever resets it.
                Do While (Not pLayer Is Nothing)
                    If pLayer.Name = IncidentName Then
                        bInDataFrame = True
                    Else
                    End If
                    pLayer = pEnumLayer.Next
                Loop
                '3 Act based on this    
                If bReadWrite Then
                    If bEditable Then
                        If bInDataFrame Then
                            ' Editing starts only when all three flags hold. Each failed check
                            ' produces its own message instead of an edit session.
                            mEditor.StartEditing(pWorkspace)
                        Else
                            MsgBox("The current Incident Workspace is not in the Active Data Frame." & vbCrLf & "Either Activate the correct Data Frame or Open the Incident" & vbCrLf & "Workspace in the Active Data Frame before switching to it.", vbInformation, "Edit Incident")
                        End If
                    Else
                        MsgBox("The current incident workspace is not editable." & vbCrLf & "Check to see if you have read/write perimissions and try again.", vbInformation, "Edit Incident")
                    End If
                Else
                    MsgBox("The current incident workspace is read-only." & vbCrLf & "Check your permissions and try again", vbInformation, "Edit Incident")
                End If
            End If
            pLayer = Nothing
        Catch error_res As Exception
            ' Errors are only logged, so a failure leaves no edit session and shows the user
            ' nothing.
            LogError(error_res.ToString)
        End Try
    End Sub

End Class
