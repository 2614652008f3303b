' Registers the colour and black-and-white FIMT Fire Mapping style files from the application's
' resource folder with the ArcGIS style gallery, adding only the ones not already listed; any
' exception is logged, not raised.
Option Compare Text

Imports ESRI.ArcGIS.Display
Module modActivateStyles

    Friend Sub EnsureFimtStyles()

        Try
            Dim oGallery As ESRI.ArcGIS.Display.IStyleGallery
            Dim oGalleryType As System.Type
            Dim oGalleryObj As Object
            Dim oGalleryStorage As ESRI.ArcGIS.Display.IStyleGalleryStorage
            Dim bColorFound As Boolean
            Dim bMonoFound As Boolean
            Dim sColorStyleName As String
            Dim sMonoStyleName As String
            Dim i As Short

            ' The gallery type comes from a COM object made by ProgID, and a fresh instance of
            ' that type is then created.
            oGalleryType = CreateObject("esriFramework.StyleGallery").GetType()
            oGalleryObj = Activator.CreateInstance(oGalleryType)
            oGallery = CType(oGalleryObj, IStyleGallery)
            oGalleryStorage = CType(oGallery, IStyleGalleryStorage)

            sColorStyleName = My.Application.Info.DirectoryPath & gsResourceFolder & "Styles\FIMT Fire Mapping.style"
            sMonoStyleName = My.Application.Info.DirectoryPath & gsResourceFolder & "Styles\FIMT Fire Mapping BW.style"

            ' Option Compare Text makes these path matches case-insensitive, so a file registered
            ' with different letter case still counts as present.
            For i = 0 To oGalleryStorage.FileCount - 1
                If oGalleryStorage.File(i) = sColorStyleName Then
                    bColorFound = True
                End If
                If oGalleryStorage.File(i) = sMonoStyleName Then
                    bMonoFound = True
                End If
            Next

            ' AddFile runs only for style files the loop did not find.
            If Not bColorFound Then
                oGalleryStorage.AddFile(sColorStyleName)
            End If

            If Not bMonoFound Then
                oGalleryStorage.AddFile(sMonoStyleName)
            End If
            oGallery = Nothing
            oGalleryStorage = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

End Module
