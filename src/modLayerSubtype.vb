' Reads subtype and coded-value-domain information for layers and fields. GetCodeForField and
' GetNameForField check that a field has a domain and then pass it to GetCodeForName or
' GetNameForCode, which scan a coded value domain entry by entry. Errors are logged and reported
' back as sentinel strings rather than thrown. Option Compare Text makes the name and code
' matching case-insensitive.
Option Compare Text

Module modLayerSubtype
    Public Function LayerHasSubtypes(ByRef FeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef DefaultCode As Integer) As Boolean

        Try

            ' DefaultCode is cleared first, so it stays 0 when the class has no subtypes, does not
            ' implement ISubtypes, or fails before the default is read.
            DefaultCode = 0

            Dim HasSubtypes As Boolean = False

            Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pSubtypes As ESRI.ArcGIS.Geodatabase.ISubtypes

            pFeatCls = FeatureLayer.FeatureClass

            If TypeOf pFeatCls Is ESRI.ArcGIS.Geodatabase.ISubtypes Then

                pSubtypes = pFeatCls

                HasSubtypes = pSubtypes.HasSubtype

                If HasSubtypes Then

                    DefaultCode = pSubtypes.DefaultSubtypeCode

                End If

            End If

            Return HasSubtypes

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return False

        End Try

    End Function

    Public Function GetCodeForField(ByRef pField As ESRI.ArcGIS.Geodatabase.IField, ByRef Name As String) As String

        Try

            ' Returns "NOTHING" when the field has no domain, "" when the domain is not coded or
            ' no name matches, and "ERROR" on an exception, so callers can tell these cases apart.
            Dim sCode As String = "NOTHING"

            If Not pField.Domain Is Nothing Then

                sCode = GetCodeForName(pField.Domain, Name)

            End If

            Return sCode

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return "ERROR"

        End Try

    End Function

    Public Function GetNameForField(ByRef pField As ESRI.ArcGIS.Geodatabase.IField, ByRef Code As String) As String

        Try

            ' Uses the same sentinels as GetCodeForField: "NOTHING" for no domain, "" for no
            ' match, and "ERROR" on failure.
            Dim sName As String = "NOTHING"

            If Not pField.Domain Is Nothing Then

                sName = GetNameForCode(pField.Domain, Code)

            End If

            Return sName

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return "ERROR"

        End Try

    End Function

    Public Function GetCodeForName(ByRef pDomain As ESRI.ArcGIS.Geodatabase.IDomain, ByRef Name As String) As String

        Try

            Dim i As Short
            Dim pCodedValueDomain As ESRI.ArcGIS.Geodatabase.ICodedValueDomain

            Dim sCode As String = ""

            If TypeOf pDomain Is ESRI.ArcGIS.Geodatabase.ICodedValueDomain Then

                pCodedValueDomain = pDomain

                ' The scan stops at the first matching name, so a duplicated name yields its
                ' earliest entry's code. For example, two entries named "Out" with codes 3 and 7
                ' return "3".
                For i = 0 To pCodedValueDomain.CodeCount - 1

                    If pCodedValueDomain.Name(i) = Name Then

                        sCode = CStr(pCodedValueDomain.Value(i))
                        Exit For

                    End If

                Next i

            End If

            Return sCode

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return "ERROR"

        End Try

    End Function

    Public Function GetNameForCode(ByRef pDomain As ESRI.ArcGIS.Geodatabase.IDomain, ByRef Code As String) As String

        Try

            Dim i As Short
            Dim pCodedValueDomain As ESRI.ArcGIS.Geodatabase.ICodedValueDomain

            Dim sName As String = ""

            If TypeOf pDomain Is ESRI.ArcGIS.Geodatabase.ICodedValueDomain Then

                pCodedValueDomain = pDomain

                For i = 0 To pCodedValueDomain.CodeCount - 1

                    If pCodedValueDomain.Value(i) = Code Then

                        sName = pCodedValueDomain.Name(i)
                        Exit For

                    End If

                Next i

            End If

            Return sName

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return "ERROR"

        End Try

    End Function
End Module
