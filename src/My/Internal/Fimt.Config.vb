Option Strict On
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Namespace My
    ''' <summary>
    ''' The add-in's part ids, as Config.esriaddinx declares them; AddIn.FromID finds each part by
    ''' its id.
    ''' </summary>
    Friend NotInheritable Class ThisAddIn
        Friend NotInheritable Class IDs
            Friend Shared ReadOnly Property FimtExtension() As String
                Get
                    Return "Fimt_FimtExtension"
                End Get
            End Property

            Friend Shared ReadOnly Property UpdatePerimeterExtension() As String
                Get
                    Return "Fimt_UpdatePerimeterExtension"
                End Get
            End Property
        End Class
    End Class

    ''' <summary>
    ''' The host application and its document, from the hook the host handed to
    ''' Internal.AddInStartupObject when it loaded the add-in.
    ''' </summary>
    Friend NotInheritable Class ArcMap
        Friend Shared ReadOnly Property Application() As IApplication
            Get
                Return Internal.AddInStartupObject.GetHook(Of IApplication)()
            End Get
        End Property

        Friend Shared ReadOnly Property ThisApplication() As IMxApplication
            Get
                Return Internal.AddInStartupObject.GetHook(Of IMxApplication)()
            End Get
        End Property

        Friend Shared ReadOnly Property Document() As IMxDocument
            Get
                If Application Is Nothing Then Return Nothing
                Return TryCast(Application.Document, IMxDocument)
            End Get
        End Property
    End Class
End Namespace
