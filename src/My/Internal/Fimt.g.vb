#Region "Imports statements"

Option Strict On
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Desktop.AddIns

#End Region

Namespace My.Internal
    <StartupObjectAttribute(), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Public Class AddInStartupObject
        Inherits AddInEntryPoint

#Region "Class Constructor"
        ''' <summary>
        ''' A class constructor for the add-in extension class.
        ''' </summary>
        ''' <remarks>
        ''' The code within a class constructor is the first code to be called when an add-in is loaded. 
        ''' Your add-in extension class must have a parameterless constructor to be able to be correctly instantiated.
        ''' </remarks>
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

#Region "Member Variables"
        ' A collection of add-in hooks that are provided by the application.
        Private m_addinHooks As List(Of Object)

        ' The single instance of the add-in extension class.
        Private Shared _sAddInHostManager As AddInStartupObject
#End Region

#Region "Overridden Class Methods"
        ''' <summary>
        ''' Called by the application when the extension is loaded. Performs the initialization of the extension class.
        ''' </summary>
        ''' <param name="hook">The application hook.</param>
        ''' <returns>Return true if the object should be kept alive.</returns>
        ''' <remarks>Overriden from AddInEntryPoint</remarks>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Protected Overrides Function Initialize(ByVal hook As Object) As Boolean
            Dim initialized As Boolean
            If _sAddInHostManager Is Nothing Then
                _sAddInHostManager = Me
                ' first extension instance is loaded.
                m_addinHooks = New List(Of Object)
                m_addinHooks.Add(hook)
                initialized = True
            Else
                If Not _sAddInHostManager.m_addinHooks.Contains(hook) Then
                    _sAddInHostManager.m_addinHooks.Add(hook)
                End If
                initialized = False
            End If
            Return initialized
        End Function

        ''' <summary>
        ''' Called by the application when an extension is being unloaded.
        ''' </summary>
        ''' <remarks>Overriden from AddInEntryPoint</remarks>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Protected Overrides Sub Shutdown()
            _sAddInHostManager = Nothing
            m_addinHooks = Nothing
        End Sub
#End Region

#Region "Public Class Methods"
        ''' <summary>
        ''' Return a reference to a specific instantiated type of the application hook contained in the add-in.
        ''' </summary>
        ''' <returns>The first instantiated hook of the specified type or null if not found.</returns>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Function GetHook(Of T As Class)() As T
            If _sAddInHostManager IsNot Nothing Then
                For Each obj As Object In _sAddInHostManager.m_addinHooks
                    If TypeOf obj Is T Then
                        Return DirectCast(obj, T)
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns a reference to the single instance of the AddInStartupObject add-in extension class.
        ''' </summary>
        Public Shared Function GetThis() As AddInStartupObject
            Return _sAddInHostManager
        End Function
#End Region

    End Class
End Namespace
