' Stand-in for the host's object library: namespace ESRI.ArcGIS.GeoDatabaseDistributed.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.GeoDatabaseDistributed

    Public Interface IGdbXmlExport
        Sub ExportWorkspace(ByVal Workspace As IWorkspace, ByVal OutputFile As String, ByVal Binary As Boolean, ByVal Compressed As Boolean, ByVal RetrieveMetadata As Boolean)
    End Interface

    Public Class GdbExporterClass
        Implements IGdbXmlExport

        ' Writes the workspace's DataSet XML; Compressed puts it into a zip archive.
        Public Sub ExportWorkspace(ByVal Workspace As IWorkspace, ByVal OutputFile As String, ByVal Binary As Boolean, ByVal Compressed As Boolean, ByVal RetrieveMetadata As Boolean) Implements IGdbXmlExport.ExportWorkspace
            ' Binary and RetrieveMetadata are ignored here, whereas the host's exporter writes
            ' binary geometry or metadata as they ask.
            Dim ws As ESRI.ArcGIS.Geodatabase.Workspace = DirectCast(Workspace, ESRI.ArcGIS.Geodatabase.Workspace)
            ws.Save()
            If Not Compressed Then
                System.IO.File.Copy(ws.DataFile, OutputFile, True)
                Return
            End If
            Using zip As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(System.IO.File.Create(OutputFile))
                zip.PutNextEntry(New ICSharpCode.SharpZipLib.Zip.ZipEntry(System.IO.Path.GetFileNameWithoutExtension(OutputFile) & ".xml"))
                Dim bytes() As Byte = System.IO.File.ReadAllBytes(ws.DataFile)
                zip.Write(bytes, 0, bytes.Length)
                zip.CloseEntry()
            End Using
        End Sub
    End Class

    Public Class GdbExporter
        Inherits GdbExporterClass
    End Class

End Namespace
