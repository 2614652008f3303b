' ArcMap command whose checked state controls whether edited features are passed to
' UpdateFireNameNumber as they are created or changed. OnCreate subscribes to the editor's events
' through the WithEvents field and turns auto-updating on. OnClick opens frmUpdateFireName seeded
' with that state and keeps the dialog's AutoUpdate value unless the user cancels. The two editor
' handlers act on each edited IFeature only while the flag is set.
Option Explicit On


Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor


<ClassInterface(ClassInterfaceType.None)> _
Public NotInheritable Class cmdUpdateFireName
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

  Private m_application As IApplication
  Private mpEditor As ESRI.ArcGIS.Editor.IEditor
  ''' <summary>
  ''' Declared WithEvents so the handlers below receive OnChangeFeature and OnCreateFeature once
  ''' OnCreate assigns it; mpEditor refers to the same object through IEditor.
  ''' </summary>
  WithEvents mEditor As Editor
  Private mbDoAutoUpdates As Boolean

  Public Sub New()
    MyBase.m_caption = "Update Fire Names and Numbers"  'localizable text
    MyBase.m_message = "Store the current 'Incident Number' and 'Incident Name' in FIMT features."  'localizable text
    MyBase.m_toolTip = "Update Fire Names and Numbers"  'localizable text
    MyBase.m_name = "FIMTUtilitiesNET_cmdUpdateFireName"  'unique id, plug-in cannot be a part of a toolbar if it is blank
    Try
    Catch ex As System.Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    If Not hook Is Nothing Then
      m_application = hook
      ' g_App is set only by the first command created with a hook; later commands keep the
      ' existing value.
      If g_App Is Nothing Then g_App = m_application

      mEditor = GetEditor()
      mpEditor = mEditor
      mbDoAutoUpdates = True

      If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
        m_enabled = True
      Else
        m_enabled = False
      End If
    End If
  End Sub

  Public Overrides ReadOnly Property Enabled As Boolean
    Get
      Try

        If Not MyBase.Enabled Then Return False

        ' This getter reads g_HasFimtWorkSpace as last stored and does not refresh it.
        If Not g_HasFimtWorkSpace Then Return False

        If Not g_IsEditing Then Return False

        Return True
      Catch ex As Exception
        Return False
      End Try

    End Get
  End Property

  Public Overrides ReadOnly Property Checked As Boolean
    Get

      ' Returning the auto-update flag makes the command show as checked while automatic updates
      ' are on.
      Return mbDoAutoUpdates
    End Get
  End Property

  Public Overrides Sub OnClick()

    Try
      Dim frmUpdateFireName As New frmUpdateFireName With {.App = m_application}

      With frmUpdateFireName
        If mbDoAutoUpdates Then
          .ChkAutoUpdate.CheckState = CheckState.Checked
        Else
          .ChkAutoUpdate.CheckState = CheckState.Unchecked
        End If
        .ShowDialog()
        ' On cancel the flag keeps its previous value; the form is disposed on both paths.
        If .Cancel Then
          .Dispose()
          Exit Sub
        End If
        mbDoAutoUpdates = .AutoUpdate
        .Dispose()
      End With

    Catch ex As Exception
      LogError(ex.ToString)

    End Try

  End Sub

  ''' <summary>
  ''' The handler runs on every change event whether or not the command is enabled, so
  ''' mbDoAutoUpdates alone decides if the feature is updated; non-feature objects are ignored.
  ''' </summary>
  Private Sub mEditor_OnChangeFeature(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject) Handles mEditor.OnChangeFeature


    Try
      Dim pFeature As IFeature
      If TypeOf obj Is IFeature Then
        pFeature = CType(obj, IFeature)


      Else
        Exit Sub
      End If
      If mbDoAutoUpdates Then
        UpdateFireNameNumber(m_application, pFeature)
      End If


    Catch ex As Exception
      LogError(ex.ToString)

    End Try

  End Sub
  Private Sub mEditor_OnCreateFeature(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject) Handles mEditor.OnCreateFeature

    Try
      Dim pFeature As IFeature
      If TypeOf obj Is IFeature Then
        pFeature = CType(obj, IFeature)

        If mbDoAutoUpdates Then
          UpdateFireNameNumber(m_application, pFeature)
        End If

      Else
        Exit Sub
      End If

    Catch ex As Exception
      LogError(ex.ToString)

    End Try
  End Sub

End Class
