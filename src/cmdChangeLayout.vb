' An ArcMap button, enabled only in layout view when HasFimtWorkspace returns True, that lets the
' user pick a layout template. It loads the template's page layout, moves the document's maps into
' it and makes it the document's layout.
Option Compare Text
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI

Public NotInheritable Class cmdChangeLayout
    Inherits BaseCommand

    ''' <summary>
    ''' One dialog instance is created with the command and reused on every click.
    ''' </summary>
    Private _dialog As New frmChangeLayout

#Region "This command implements the 'button' behaviour of the BaseCommand"

    Public Overrides Sub OnCreate(hook As Object)
    End Sub


    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                ' Any exception while checking leaves the button disabled.
                Return MyBase.Enabled _
                AndAlso HasFimtWorkspace() _
                AndAlso IsLayoutView()
            Catch ex As Exception : Return False
            End Try
        End Get
    End Property

    Private Function IsLayoutView() As Boolean
        Dim doc As IMxDocument = My.ArcMap.Application.Document
        ' Compares object references: the layout is active only when the active view is the page
        ' layout itself.
        Return doc.ActiveView Is doc.PageLayout
    End Function

#End Region

    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    Public Overrides Sub OnClick()
        Try

            If _dialog.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso _dialog.SelectedTemplate IsNot Nothing Then
                UpdateLayout(_dialog.SelectedTemplate)
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub UpdateLayout(ByVal selectedTemplate As String)
        ' The template path is opened as a map document so its page layout can be read.
        Dim gxFromFile As IGxFile = New GxMap()
        gxFromFile.Path = selectedTemplate

        Dim pMapPageLayout As IGxMapPageLayout = gxFromFile

        Dim pTempLayout As IPageLayout = pMapPageLayout.PageLayout
        Dim pDoc As IMxDocument = My.ArcMap.Document

        ' The current maps are placed into the template layout before it replaces the document's
        ' layout.
        pTempLayout.ReplaceMaps(pDoc.Maps)

        pDoc.PageLayout = pTempLayout
    End Sub

End Class
