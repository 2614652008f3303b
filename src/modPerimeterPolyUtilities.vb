Option Compare Text
Option Explicit On

Module modPerimeterPolyUtilities
    ''' <summary>
    ''' Example: 1,000,000 sq ft gives "23 ac" and "9.29 ha", while 50,000 sq m gives "12.4 ac" and
    ''' "5 ha".
    ''' </summary>
    Public Function GetPolySizeString(ByVal dblArea As Double, ByVal sCU As String) As String

        Try


            ' Converts from sq ft to acres or from sq meters to hectares based on user preference selection

            Dim acres As String = "0"
            Dim hectares As String = "0"
            Dim answer As String = "0"

            ' The match ignores case, and any other unit leaves both values at "0".
            Select Case sCU

                Case "Foot"

                    acres = CStr(System.Math.Round((dblArea / 43560.17), 1))
                    hectares = CStr(System.Math.Round((dblArea / 107639.1), 2))


                Case "Meter"

                    acres = CStr(System.Math.Round((dblArea / 4046.873), 1))
                    hectares = CStr(System.Math.Round((dblArea / 10000), 2))

            End Select

            answer = acres & " ac" & vbNewLine & hectares & " ha"

            Return answer

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return "0 ER"

        End Try

    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first matching class in FIMTFireClass, not the coded
    ''' value stored in the domain.
    ''' </summary>
    Public Function GetFireClassCode(ByVal pWS As ESRI.ArcGIS.Geodatabase.IWorkspace, _
                                     ByVal sCountry As String, _
                                     ByVal dblArea As Double, _
                                     ByVal sCU As String) As String


        Try

            Dim dblSqUnits As Double
            Dim dblLowerBound As Double
            Dim dblUpperBound As Double
            Dim iFCCode As Short
            Dim iSwitch As Short
            Dim iCounter As Short
            Dim iArrayCounter As Short
            Dim sMultiple As String
            Dim sUnits As String
            Dim pDom As ESRI.ArcGIS.Geodatabase.IDomain
            Dim pCVDom As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
            Dim pWSDom As ESRI.ArcGIS.Geodatabase.IWorkspaceDomains
            Dim varArray As Object


            pWSDom = pWS
            pDom = pWSDom.DomainByName("FIMTFireClass")
            pCVDom = pDom

            'Get the Fire Size + Units ....

            If sCountry = "United States" Then
                sUnits = "acres"
            Else
                sUnits = "hectares"
            End If

            ' Rounding to one decimal happens before the range test, so 9.96 acres is compared as
            ' 10.0.
            Select Case sCU

                Case "Foot"

                    If sUnits = "acres" Then

                        dblSqUnits = System.Math.Round((dblArea / 43560.17), 1)

                    ElseIf sUnits = "hectares" Then

                        dblSqUnits = System.Math.Round((dblArea / 107639.1), 1)

                    End If

                Case "Meter"

                    If sUnits = "acres" Then

                        dblSqUnits = System.Math.Round((dblArea / 4046.873), 1)

                    ElseIf sUnits = "hectares" Then

                        dblSqUnits = System.Math.Round((dblArea / 10000), 1)

                    End If

            End Select

            'Parse the name of each coded value in the fire class domain by getting rid of the
            'plus signs and the greater than signs. Put a pipe between the lower and upper bound of the class
            'if there is an upper bound. .

            For iCounter = 0 To (pCVDom.CodeCount - 1)

                ' Example: "10 > 100 acres" becomes "10||100|acres", which gives a lower bound of
                ' 10 and an upper bound of 100.
                sMultiple = Replace(Replace(Replace(pCVDom.Name(iCounter), "+", ""), ">", ""), " ", "|")

                ' InStr compares without case here, and names that lack the unit word are skipped
                ' entirely.
                If InStr(sMultiple, sUnits) Then

                    'Classes will follow this format:
                    'Class 1|0.25 acres
                    '0.25|10 acres
                    'Class 2|10 acres
                    '10|100 acres
                    'Class 3|100 acres

                    varArray = Split(sMultiple, "|")

                    dblLowerBound = 0
                    dblUpperBound = 0
                    iSwitch = 0

                    'Things get a little klunky here. For the purposes of this exercise,
                    'we want to continue on to the next increment if the classes do
                    'not have an upper bound.  See example above.

                    'Start by separating the upperbound and lower bound values into 
                    'respective variables STARTING with the lower bound.  

                    For iArrayCounter = CShort(LBound(varArray)) To CShort(UBound(varArray))

                        ' A third number leaves iSwitch at 3, and that falls through to the Else
                        ' branch below.
                        If IsNumeric(varArray(iArrayCounter)) Then

                            'When the counter is at the sector of the array that contains
                            'a number, start populating the lower bound variable.

                            If iSwitch = 0 Then

                                dblLowerBound = CDbl(varArray(iArrayCounter))

                            End If

                            'Once we have populated the lower bound and popped out of 
                            'the if...then above, change the switch.

                            If iSwitch = 1 Then

                                dblUpperBound = CDbl(varArray(iArrayCounter))

                            End If

                            'Increment up the switch so that all numbers caught
                            'after the first number will populate the upper bound variable.

                            iSwitch = CShort(iSwitch + 1)

                        End If

                    Next iArrayCounter

                    'Now that all of the numbers are in place, see if the fire size actually falls within the
                    'class.  The trick here is to determine how to handle values when the upper and lower
                    'bound are equal.  An example would be a fire that was big enough to fall in Class 2
                    'in the example above.

                    'See if it's in the traditional range first (i.e. between values that are not equal)...

                    If iSwitch = 2 And _
                       dblSqUnits >= dblLowerBound And _
                       dblSqUnits <= dblUpperBound Then

                        iFCCode = CShort(iCounter + 1)
                        Exit For

                        'Now look to see if there's no upper bound and the KEY FIT is not the lower bound...

                    ElseIf iSwitch = 1 And _
                       sUnits = "acres" And _
                       dblSqUnits >= dblLowerBound Then

                        iFCCode = CShort(iCounter + 1)
                        Exit For

                        'Now look to see if there's no upper bound and the KEY FIT is not the lower bound...

                    ElseIf iSwitch = 1 And _
                           sUnits = "hectares" And _
                           dblSqUnits > dblLowerBound Then

                        iFCCode = CShort(iCounter + 1)
                        Exit For

                        'Now just assign it to Class 1 if the fire size is the same as the lower bound and no upper bound is specified...

                    Else : iFCCode = 1

                    End If

                End If

            Next iCounter

            pWSDom = Nothing
            pDom = Nothing
            pCVDom = Nothing

            Return CStr(iFCCode)

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return "0 ER"

        End Try

    End Function

    Public Sub StoreAttribute(ByRef Feat As ESRI.ArcGIS.Geodatabase.IFeature, ByRef FieldNum As Integer, ByRef Value As String)

        Try

            ' -1 is what FindField returns for a missing field, and the write is then skipped
            ' silently.
            If Not (FieldNum = -1) Then

                Feat.Value(FieldNum) = Value

            End If

        Catch ex As Exception

            LogError(ex.ToString)
        End Try


    End Sub

    'Read an attribute and return an empty string
    'if the value is Null

    Public Function ReadAttribute(ByVal Feat As ESRI.ArcGIS.Geodatabase.IFeature, _
                                  ByVal FieldNum As Integer) As String

        Try

            If Not (FieldNum = -1) Then

                ' IIf evaluates both branches, so the field value is read even when it is null.
                Return CStr(IIf(IsDBNull(Feat.Value(FieldNum)), String.Empty, Feat.Value(FieldNum)))

            Else

                Return String.Empty

            End If

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return String.Empty

        End Try

    End Function
End Module
