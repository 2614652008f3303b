' A dialog that sets an auto-update checkbox, can run the all-layers fire name and number update
' on demand, and closes through OK or Cancel. Both buttons only hide the form, so the caller reads
' Cancel and AutoUpdate afterwards, and App must be assigned before the update button is used.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataManagementTools

Friend Class frmUpdateFireName
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Held only to be passed to the update routine; nothing until the caller sets App.
    ''' </summary>
    Private mpApp As ESRI.ArcGIS.Framework.IApplication
    Private mbCancel As Boolean

    Friend WriteOnly Property App() As ESRI.ArcGIS.Framework.IApplication
        Set(ByVal Value As ESRI.ArcGIS.Framework.IApplication)
            mpApp = Value
        End Set
    End Property
    Friend ReadOnly Property Cancel() As Boolean
        Get
            ' False until Cancel is clicked, and reset by OK.
            Cancel = mbCancel
        End Get
    End Property
    ''' <summary>
    ''' Stored in the checkbox itself, so a caller can preset it before showing the form and read it
    ''' back after hiding.
    ''' </summary>
    Friend Property AutoUpdate() As Boolean
        Get
            If chkAutoUpdate.CheckState = System.Windows.Forms.CheckState.Checked Then
                AutoUpdate = True
            Else
                AutoUpdate = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                chkAutoUpdate.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkAutoUpdate.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End Set
    End Property

    Private Sub cmdUpdateFireNamesNumbers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateFireNamesNumbers.Click
        Dim nReturn As Short
        nReturn = modAutoUpdateUtil.UpdateFireNameNumberAllLayers(mpApp)
    End Sub

    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        mbCancel = False
        ' Hiding instead of closing keeps the checkbox state readable by the caller.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        mbCancel = True
        Me.Hide()
    End Sub
End Class
