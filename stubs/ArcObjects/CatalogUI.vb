' Stand-in for the host's object library: ESRI.ArcGIS.CatalogUI (the catalog browse/save dialog,
' its filters, the coordinate-system dialog, the document's datasets), written from the add-in's
' callers. The host's catalog and coordinate-system dialogs are plain WinForms dialogs: a path or a
' factory code typed into a text box.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.CatalogUI

    Public Interface IGxDialog
        Property AllowMultiSelect() As Boolean
        Property ButtonCaption() As String
        Property Title() As String
        Property RememberLocation() As Boolean
        Property ObjectFilter() As IGxObjectFilter
        Property Name() As String
        ReadOnly Property FinalLocation() As IGxObject
        Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As IEnumGxObject) As Boolean
        Function DoModalSave(ByVal parentWindow As Integer) As Boolean
    End Interface

    Public Class GxDialog
        Implements IGxDialog, IGxObjectFilterCollection

        Private ReadOnly m_filters As New List(Of IGxObjectFilter)
        Private m_finalLocation As IGxObject

        Public Property AllowMultiSelect() As Boolean Implements IGxDialog.AllowMultiSelect
        Public Property ButtonCaption() As String = "" Implements IGxDialog.ButtonCaption
        Public Property Title() As String = "" Implements IGxDialog.Title
        Public Property RememberLocation() As Boolean Implements IGxDialog.RememberLocation
        Public Property Name() As String = "" Implements IGxDialog.Name

        Public Property ObjectFilter() As IGxObjectFilter Implements IGxDialog.ObjectFilter
            Get
                If m_filters.Count = 0 Then Return Nothing
                Return m_filters(0)
            End Get
            Set(ByVal value As IGxObjectFilter)
                m_filters.Remove(value)
                m_filters.Insert(0, value)
            End Set
        End Property

        Public ReadOnly Property Filters() As IList(Of IGxObjectFilter)
            Get
                Return m_filters.AsReadOnly()
            End Get
        End Property

        Public Sub AddFilter(ByVal filter As IGxObjectFilter, ByVal defaultFilter As Boolean) Implements IGxObjectFilterCollection.AddFilter
            If defaultFilter Then
                ObjectFilter = filter
            Else
                m_filters.Add(filter)
            End If
        End Sub

        Public ReadOnly Property FinalLocation() As IGxObject Implements IGxDialog.FinalLocation
            Get
                Return m_finalLocation
            End Get
        End Property

        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            ' Unlike the ArcObjects catalog dialog, which browses a tree, honours AllowMultiSelect
            ' and ObjectFilter and hands back typed catalog items, this stub asks for one typed
            ' path, ignores the filters, multi-select and parentWindow, and always returns exactly
            ' one plain GxFile, which implements neither IGxLayer nor IGxMapPageLayout.
            Dim path As String = PlainDialog.Ask(Title, "Path:", "", ButtonCaption, True)
            If path Is Nothing Then Return False
            Dim items As New EnumGxObject()
            items.Add(New GxFile(path))
            selection = items
            Return True
        End Function

        Public Function DoModalSave(ByVal parentWindow As Integer) As Boolean Implements IGxDialog.DoModalSave
            ' Here too the filters and parentWindow play no part: the typed path is split at its
            ' last separator, so "C:\data\out.shp" gives FinalLocation "C:\data" and Name
            ' "out.shp", and a bare "out" gives an empty location and Name "out".
            Dim path As String = PlainDialog.Ask(Title, "Path:", "", ButtonCaption)
            If path Is Nothing Then Return False
            Dim cut As Integer = path.TrimEnd("\"c, "/"c).LastIndexOfAny({"\"c, "/"c})
            m_finalLocation = New GxFile(If(cut < 0, "", path.Substring(0, cut)))
            Name = path.Substring(cut + 1)
            Return True
        End Function
    End Class

    Public Class GxDialogClass
        Inherits GxDialog
    End Class

    ''' <summary>Shows folders, geodatabases and files.</summary>
    Public Class GxFilterBasicTypes
        Implements IGxObjectFilter

        Public ReadOnly Property Name() As String Implements IGxObjectFilter.Name
            Get
                Return "BasicTypes"
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IGxObjectFilter.Description
            Get
                Return "Basic Types"
            End Get
        End Property
    End Class

    Public Class GxFilterBasicTypesClass
        Inherits GxFilterBasicTypes
    End Class

    ''' <summary>Shows personal geodatabases (.mdb).</summary>
    Public Class GxFilterPersonalGeodatabases
        Implements IGxObjectFilter

        Public ReadOnly Property Name() As String Implements IGxObjectFilter.Name
            Get
                Return "PersonalGeodatabases"
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IGxObjectFilter.Description
            Get
                Return "Personal Geodatabases"
            End Get
        End Property
    End Class

    ''' <summary>Shows feature classes (in geodatabases and shapefiles).</summary>
    Public Class GxFilterFeatureClasses
        Implements IGxObjectFilter

        Public ReadOnly Property Name() As String Implements IGxObjectFilter.Name
            Get
                Return "FeatureClasses"
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IGxObjectFilter.Description
            Get
                Return "Feature classes"
            End Get
        End Property
    End Class

    Public Interface ISpatialReferenceDialog2
        Function DoModalEdit(ByVal spatialReference As ISpatialReference, ByVal showXYPrecision As Boolean, _
                             ByVal showZPrecision As Boolean, ByVal showMPrecision As Boolean, _
                             ByVal showXYTolerance As Boolean, ByVal showZMTolerance As Boolean, _
                             ByVal hWnd As Integer) As ISpatialReference
    End Interface

    Public Class SpatialReferenceDialog
        Implements ISpatialReferenceDialog2

        Public Function DoModalEdit(ByVal spatialReference As ISpatialReference, ByVal showXYPrecision As Boolean, _
                                    ByVal showZPrecision As Boolean, ByVal showMPrecision As Boolean, _
                                    ByVal showXYTolerance As Boolean, ByVal showZMTolerance As Boolean, _
                                    ByVal hWnd As Integer) As ISpatialReference Implements ISpatialReferenceDialog2.DoModalEdit
            ' ArcObjects shows the full spatial reference properties dialog; this stub only asks
            ' for a factory code, ignores every show flag and hWnd, and builds a new system from
            ' that code, so none of the passed reference's other settings come back.
            Dim current As String = If(spatialReference Is Nothing OrElse spatialReference.FactoryCode <= 0, "", CStr(spatialReference.FactoryCode))
            Dim code As String = PlainDialog.Ask("Spatial Reference Properties", "Factory code:", current, "OK")
            If code Is Nothing Then Return Nothing
            Dim factory As ISpatialReferenceFactory2 = New SpatialReferenceEnvironmentClass()
            Try
                Return factory.CreateProjectedCoordinateSystem(CInt(code))
            Catch ex As ArgumentException
                Return factory.CreateGeographicCoordinateSystem(CInt(code))
            End Try
        End Function
    End Class

    ''' <summary>A modal form with one text box (txtValue), OK (cmdOK) and Cancel (cmdCancel).</summary>
    Friend NotInheritable Class PlainDialog

        ''' <summary>
        ''' The text entered, or Nothing when cancelled. With mustExist, OK on a path that is not there
        ''' says so in a message box and the form stays open.
        ''' </summary>
        Public Shared Function Ask(ByVal title As String, ByVal prompt As String, ByVal value As String, ByVal okCaption As String, Optional ByVal mustExist As Boolean = False) As String
            Using form As New System.Windows.Forms.Form()
                form.Text = title
                form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
                form.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
                form.ClientSize = New System.Drawing.Size(420, 90)
                Dim label As New System.Windows.Forms.Label With {.Text = prompt, .Location = New System.Drawing.Point(10, 12), .AutoSize = True}
                Dim box As New System.Windows.Forms.TextBox With {.Name = "txtValue", .Text = value, .Location = New System.Drawing.Point(100, 10), .Width = 310}
                Dim ok As New System.Windows.Forms.Button With {.Name = "cmdOK", .Text = If(String.IsNullOrEmpty(okCaption), "OK", okCaption), .Location = New System.Drawing.Point(250, 50), .DialogResult = System.Windows.Forms.DialogResult.OK}
                Dim cancel As New System.Windows.Forms.Button With {.Name = "cmdCancel", .Text = "Cancel", .Location = New System.Drawing.Point(335, 50), .DialogResult = System.Windows.Forms.DialogResult.Cancel}
                form.Controls.AddRange({label, box, ok, cancel})
                form.AcceptButton = ok
                form.CancelButton = cancel
                ' The value shown is selected, so that typing replaces it.
                AddHandler form.Shown, Sub() box.SelectAll()
                AddHandler form.FormClosing,
                    Sub(sender, e)
                        Dim path As String = box.Text.Trim()
                        If Not mustExist OrElse form.DialogResult <> System.Windows.Forms.DialogResult.OK OrElse Exists(path) Then Exit Sub
                        System.Windows.Forms.MessageBox.Show(form, path & " does not exist.", title)
                        e.Cancel = True
                    End Sub
                If form.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return Nothing
                Return box.Text.Trim()
            End Using
        End Function

        ''' <summary>A file or folder that is there, or an item of a geodatabase (.mdb, .gdb) that is.</summary>
        Private Shared Function Exists(ByVal path As String) As Boolean
            If IO.File.Exists(path) OrElse IO.Directory.Exists(path) Then Return True
            Dim container As String = IO.Path.GetDirectoryName(path)
            Return Not String.IsNullOrEmpty(container) AndAlso {".mdb", ".gdb"}.Contains(IO.Path.GetExtension(container).ToLowerInvariant()) AndAlso Exists(container)
        End Function
    End Class

    Public Interface IDocumentDatasets
        ReadOnly Property Datasets() As IEnumDataset
    End Interface

End Namespace
