' Stand-in for the host's object library: ESRI.ArcGIS.esriSystem (sets, UIDs, property sets,
' progressors, names, zip archives), written from the add-in's callers.
Imports System.Collections.Generic

Namespace ESRI.ArcGIS.esriSystem

    Public Interface IClone
        Function Clone() As IClone
        Function IsEqual(ByVal other As IClone) As Boolean
    End Interface

    Public Interface ISet
        Sub Add(ByVal unk As Object)
        ReadOnly Property Count() As Integer
        Function Find(ByVal unk As Object) As Boolean
        Function [Next]() As Object
        Sub Reset()
    End Interface

    ''' <summary>A set of objects, in the order added, with a cursor for Next.</summary>
    Public Class [Set]
        Implements ISet

        Private ReadOnly m_items As New List(Of Object)
        Private m_pos As Integer = 0

        Public Sub Add(ByVal unk As Object) Implements ISet.Add
            m_items.Add(unk)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ISet.Count
            Get
                Return m_items.Count
            End Get
        End Property

        Public Function Find(ByVal unk As Object) As Boolean Implements ISet.Find
            For Each o As Object In m_items
                If Object.Equals(o, unk) Then Return True
            Next
            Return False
        End Function

        Public Function [Next]() As Object Implements ISet.Next
            If m_pos >= m_items.Count Then Return Nothing
            m_pos += 1
            Return m_items(m_pos - 1)
        End Function

        Public Sub Reset() Implements ISet.Reset
            m_pos = 0
        End Sub
    End Class

    Public Class SetClass
        Inherits [Set]
    End Class

    Public Interface IUID
        Property Value() As Object
    End Interface

    ''' <summary>A UID; UIDClass inherits it so both may be assigned to a UID variable.</summary>
    Public Class UID
        Implements IUID

        Private m_value As Object

        Public Property Value() As Object Implements IUID.Value
            Get
                Return m_value
            End Get
            Set(ByVal value As Object)
                m_value = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return CStr(m_value)
        End Function
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    Public Interface IPropertySet
        Sub SetProperty(ByVal name As String, ByVal value As Object)
        Function GetProperty(ByVal name As String) As Object
        ReadOnly Property Count() As Integer
        Function IsEqual(ByVal PropertySet As IPropertySet) As Boolean
    End Interface

    Public Interface IPropertySet2
        Inherits IPropertySet
    End Interface

    ''' <summary>Named values, names compared without regard to case.</summary>
    Public Class PropertySet
        Implements IPropertySet2

        Private ReadOnly m_props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub SetProperty(ByVal name As String, ByVal value As Object) Implements IPropertySet.SetProperty
            m_props(name) = value
        End Sub

        Public Function GetProperty(ByVal name As String) As Object Implements IPropertySet.GetProperty
            Dim value As Object = Nothing
            If m_props.TryGetValue(name, value) Then Return value
            Return Nothing
        End Function

        Public ReadOnly Property Count() As Integer Implements IPropertySet.Count
            Get
                Return m_props.Count
            End Get
        End Property

        Public Function IsEqual(ByVal PropertySet As IPropertySet) As Boolean Implements IPropertySet.IsEqual
            Dim other As PropertySet = TryCast(PropertySet, PropertySet)
            If other Is Nothing OrElse other.Count <> Count Then Return False
            For Each kv As KeyValuePair(Of String, Object) In m_props
                If Not other.m_props.ContainsKey(kv.Key) Then Return False
                Dim a As Object = kv.Value, b As Object = other.m_props(kv.Key)
                If TypeOf a Is String AndAlso TypeOf b Is String Then
                    If Not String.Equals(CStr(a), CStr(b), StringComparison.OrdinalIgnoreCase) Then Return False
                ElseIf Not Object.Equals(a, b) Then
                    Return False
                End If
            Next
            Return True
        End Function
    End Class

    Public Class PropertySetClass
        Inherits PropertySet
    End Class

    Public Interface IXmlPropertySet
        Sub SetPropertyX(ByVal name As String, ByVal value As Object, ByVal propType As esriXmlPropertyType, _
                         ByVal action As esriXmlSetPropertyAction, ByVal bAcceptLanguage As Boolean)
    End Interface

    ''' <summary>Metadata: an XML document whose elements are set by slash-separated paths.</summary>
    Public Class XmlPropertySet
        Implements IPropertySet2, IXmlPropertySet

        Private m_doc As New System.Xml.XmlDocument()

        Public Sub New()
            m_doc.AppendChild(m_doc.CreateElement("metadata"))
        End Sub

        Public Function GetXml() As String
            Return m_doc.OuterXml
        End Function

        Public Sub SetXml(ByVal xml As String)
            Dim doc As New System.Xml.XmlDocument()
            doc.LoadXml(xml)
            m_doc = doc
        End Sub

        Private Function FindNode(ByVal name As String, ByVal create As Boolean) As System.Xml.XmlElement
            Dim node As System.Xml.XmlElement = m_doc.DocumentElement
            For Each part As String In name.Trim("/"c).Split("/"c)
                Dim child As System.Xml.XmlElement = TryCast(node.SelectSingleNode(part), System.Xml.XmlElement)
                If child Is Nothing Then
                    If Not create Then Return Nothing
                    child = m_doc.CreateElement(part)
                    node.AppendChild(child)
                End If
                node = child
            Next
            Return node
        End Function

        ''' <summary>
        ''' Only the action is read in this stub: propType and bAcceptLanguage are ignored, and
        ''' esriXSPAAddDuplicate overwrites the text of the first element already on the path rather
        ''' than adding a second element, as ArcObjects does for that action.
        ''' </summary>
        Public Sub SetPropertyX(ByVal name As String, ByVal value As Object, ByVal propType As esriXmlPropertyType, _
                                ByVal action As esriXmlSetPropertyAction, ByVal bAcceptLanguage As Boolean) Implements IXmlPropertySet.SetPropertyX
            Dim existing As System.Xml.XmlElement = FindNode(name, False)
            Select Case action
                Case esriXmlSetPropertyAction.esriXSPAAddIfNotExists
                    If existing IsNot Nothing Then Exit Sub
                Case esriXmlSetPropertyAction.esriXSPAReplaceIfExists
                    If existing Is Nothing Then Exit Sub
            End Select
            FindNode(name, True).InnerText = If(value Is Nothing, "", CStr(value))
        End Sub

        Public Sub SetProperty(ByVal name As String, ByVal value As Object) Implements IPropertySet.SetProperty
            FindNode(name, True).InnerText = If(value Is Nothing, "", CStr(value))
        End Sub

        Public Function GetProperty(ByVal name As String) As Object Implements IPropertySet.GetProperty
            Dim node As System.Xml.XmlElement = FindNode(name, False)
            If node Is Nothing Then Return Nothing
            Return node.InnerText
        End Function

        Public ReadOnly Property Count() As Integer Implements IPropertySet.Count
            Get
                Return m_doc.DocumentElement.ChildNodes.Count
            End Get
        End Property

        Public Function IsEqual(ByVal PropertySet As IPropertySet) As Boolean Implements IPropertySet.IsEqual
            Dim other As XmlPropertySet = TryCast(PropertySet, XmlPropertySet)
            Return other IsNot Nothing AndAlso other.GetXml() = GetXml()
        End Function
    End Class

    Public Interface IAnimationProgressor
        Property Animation() As Integer
        Property Message() As String
        Sub Show()
        Sub Hide()
        Sub Play(Optional ByVal startFrame As Integer = 0, Optional ByVal endFrame As Integer = -1, Optional ByVal repeat As Integer = -1)
        Sub [Stop]()
    End Interface

    Public Interface IStepProgressor
        Property MinRange() As Integer
        Property MaxRange() As Integer
        Property Position() As Integer
        Property StepValue() As Integer
        Property Message() As String
        Sub [Step]()
        Sub Show()
        Sub Hide()
    End Interface

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
        ReadOnly Property ProgressAnimation() As IAnimationProgressor
        ReadOnly Property ProgressBar() As IStepProgressor
        Sub PlayProgressAnimation(ByVal playAnim As Boolean)
        Sub HideProgressAnimation()
    End Interface

    Public Interface ITrackCancel
        Function [Continue]() As Boolean
        Sub Cancel()
        Sub Reset()
    End Interface

    Public Class CancelTracker
        Implements ITrackCancel

        Private m_cancelled As Boolean

        ''' <summary>
        ''' In this stub, Continue only reads the flag that Cancel sets. In ArcObjects, a tracker
        ''' tied to a progress dialog also returns false after the user cancels in that dialog.
        ''' </summary>
        Public Function [Continue]() As Boolean Implements ITrackCancel.Continue
            Return Not m_cancelled
        End Function

        Public Sub Cancel() Implements ITrackCancel.Cancel
            m_cancelled = True
        End Sub

        Public Sub Reset() Implements ITrackCancel.Reset
            m_cancelled = False
        End Sub
    End Class

    Public Interface IProgressDialog2
        Property CancelEnabled() As Boolean
        Property Description() As String
        Property Title() As String
        Property Animation() As esriProgressAnimationTypes
        Sub ShowDialog()
        Sub HideDialog()
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IProgressDialog2
    End Interface

    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory

        ''' <summary>
        ''' The window handle is ignored in this stub, and the returned object never opens a window,
        ''' whereas the ArcObjects factory creates a progress dialog that appears on screen.
        ''' </summary>
        Public Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IProgressDialog2 Implements IProgressDialogFactory.Create
            Return New ProgressDialog(trackCancel)
        End Function
    End Class

    ''' <summary>The progress dialog the factory makes: keeps its settings and its step position.</summary>
    Public Class ProgressDialog
        Implements IProgressDialog2, IStepProgressor

        Private ReadOnly m_trackCancel As ITrackCancel
        Private m_visible As Boolean

        Public Sub New(ByVal trackCancel As ITrackCancel)
            m_trackCancel = trackCancel
        End Sub

        Public ReadOnly Property TrackCancel() As ITrackCancel
            Get
                Return m_trackCancel
            End Get
        End Property

        Public ReadOnly Property Visible() As Boolean
            Get
                Return m_visible
            End Get
        End Property

        Public Property CancelEnabled() As Boolean Implements IProgressDialog2.CancelEnabled
        Public Property Description() As String = "" Implements IProgressDialog2.Description
        Public Property Title() As String = "" Implements IProgressDialog2.Title
        Public Property Animation() As esriProgressAnimationTypes Implements IProgressDialog2.Animation
        Public Property MinRange() As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange() As Integer = 100 Implements IStepProgressor.MaxRange
        Public Property Position() As Integer Implements IStepProgressor.Position
        Public Property StepValue() As Integer = 1 Implements IStepProgressor.StepValue
        Public Property Message() As String = "" Implements IStepProgressor.Message

        Public Sub [Step]() Implements IStepProgressor.Step
            Position = Math.Min(MaxRange, Position + StepValue)
        End Sub

        ''' <summary>
        ''' Show and ShowDialog only set the Visible flag in this stub, while ArcObjects displays
        ''' the dialog. Nothing here calls Cancel on the tracker, so only the caller can stop a loop
        ''' that polls it.
        ''' </summary>
        Public Sub ShowDialog() Implements IProgressDialog2.ShowDialog, IStepProgressor.Show
            m_visible = True
        End Sub

        Public Sub HideDialog() Implements IProgressDialog2.HideDialog, IStepProgressor.Hide
            m_visible = False
        End Sub
    End Class

    Public Interface IName
        Function Open() As Object
    End Interface

    Public Interface IExtension
    End Interface

    Public Interface IZipArchive
        Sub CreateArchive(ByVal archiveName As String)
        Sub AddFile(ByVal fileName As String)
        Sub CloseArchive()
    End Interface

    ''' <summary>A zip file written with SharpZipLib; each added file is stored under its own name.</summary>
    Public Class ZipArchive
        Implements IZipArchive

        Private m_zip As ICSharpCode.SharpZipLib.Zip.ZipFile

        Public Sub CreateArchive(ByVal archiveName As String) Implements IZipArchive.CreateArchive
            m_zip = ICSharpCode.SharpZipLib.Zip.ZipFile.Create(archiveName)
            m_zip.BeginUpdate()
        End Sub

        Public Sub AddFile(ByVal fileName As String) Implements IZipArchive.AddFile
            m_zip.Add(fileName, System.IO.Path.GetFileName(fileName))
        End Sub

        Public Sub CloseArchive() Implements IZipArchive.CloseArchive
            If m_zip Is Nothing Then Exit Sub
            m_zip.CommitUpdate()
            m_zip.Close()
            m_zip = Nothing
        End Sub
    End Class

    Public Interface IArray
    End Interface

    Public Interface IVariantArray
    End Interface

    Public Enum esriExtensionState
        esriESEnabled = 0
        esriESDisabled = 1
        esriESUnavailable = 2
    End Enum

    Public Enum esriProgressAnimationTypes
        esriProgressSpiral = 0
        esriDownloadFile = 1
        esriProgressGlobe = 2
    End Enum

    Public Enum esriUnits
        esriUnknownUnits = 0
        esriInches = 1
        esriPoints = 2
        esriFeet = 3
        esriYards = 4
        esriMiles = 5
        esriNauticalMiles = 6
        esriMillimeters = 7
        esriCentimeters = 8
        esriMeters = 9
        esriKilometers = 10
        esriDecimalDegrees = 11
        esriDecimeters = 12
    End Enum

    Public Enum esriXmlSetPropertyAction
        esriXSPAAddOrReplace = 0
        esriXSPAAddIfNotExists = 1
        esriXSPAAddDuplicate = 2
        esriXSPAReplaceIfExists = 3
    End Enum

    Public Enum esriXmlPropertyType
        esriXPTDefault = 0
        esriXPTLink = 1
        esriXPTText = 2
    End Enum

    Public Enum esriJobStatus
        esriJobNew = 0
        esriJobSubmitted = 1
        esriJobWaiting = 2
        esriJobExecuting = 3
        esriJobSucceeded = 4
        esriJobFailed = 5
        esriJobTimedOut = 6
        esriJobCancelling = 7
        esriJobCancelled = 8
    End Enum

    Public Interface IClassifyGEN
        Sub Classify(ByVal doubleArrayValues As Object, ByVal longArrayFrequencies As Object, ByRef numClasses As Integer)
        ReadOnly Property ClassBreaks() As Object
    End Interface

    ''' <summary>
    ''' Jenks natural breaks over the values weighted by their frequencies. ClassBreaks holds the
    ''' lowest value followed by the upper bound of each class.
    ''' </summary>
    Public Class NaturalBreaksClass
        Implements IClassifyGEN

        Private m_breaks As Double()

        Public Sub Classify(ByVal doubleArrayValues As Object, ByVal longArrayFrequencies As Object, ByRef numClasses As Integer) Implements IClassifyGEN.Classify
            Dim values As New List(Of Double)
            For i As Integer = 0 To UBound(doubleArrayValues)
                Dim n As Long = If(longArrayFrequencies Is Nothing, 1, CLng(longArrayFrequencies(i)))
                For j As Long = 1 To n
                    values.Add(CDbl(doubleArrayValues(i)))
                Next
            Next
            values.Sort()
            Dim distinct As Integer = values.Distinct().Count()
            If numClasses > distinct Then numClasses = distinct
            Dim k As Integer = numClasses
            Dim m As Integer = values.Count
            If k < 1 OrElse m = 0 Then
                m_breaks = New Double() {}
                Exit Sub
            End If
            ' lower(l, c) is the first value (1-based) of the last class when the first l values
            ' form c classes; cost(l, c) the smallest sum of squared deviations for that.
            Dim lower(m, k) As Integer
            Dim cost(m, k) As Double
            For c As Integer = 1 To k
                lower(1, c) = 1
                For l As Integer = 2 To m
                    cost(l, c) = Double.MaxValue
                Next
            Next
            For l As Integer = 2 To m
                Dim s1 As Double = 0, s2 As Double = 0, w As Double = 0
                For first As Integer = l To 1 Step -1
                    Dim v As Double = values(first - 1)
                    s1 += v
                    s2 += v * v
                    w += 1
                    Dim variance As Double = s2 - s1 * s1 / w
                    If first > 1 Then
                        For c As Integer = 2 To k
                            If cost(l, c) >= variance + cost(first - 1, c - 1) Then
                                lower(l, c) = first
                                cost(l, c) = variance + cost(first - 1, c - 1)
                            End If
                        Next
                    End If
                Next
                lower(l, 1) = 1
                cost(l, 1) = s2 - s1 * s1 / w
            Next
            Dim breaks(k) As Double
            breaks(0) = values(0)
            breaks(k) = values(m - 1)
            Dim last As Integer = m
            For c As Integer = k To 2 Step -1
                Dim first As Integer = lower(last, c)
                breaks(c - 1) = values(first - 2)
                last = first - 1
            Next
            m_breaks = breaks
        End Sub

        Public ReadOnly Property ClassBreaks() As Object Implements IClassifyGEN.ClassBreaks
            Get
                Return m_breaks
            End Get
        End Property
    End Class

End Namespace
