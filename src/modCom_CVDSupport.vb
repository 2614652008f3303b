Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase

Public Module modCom_CVDSupport
    'This function will return the Coded value as a display string based on the
    'match between input codedvalue param and the Coded value contained by the combobox
    Public Function GetComboString(ByVal nCodedValue As Integer, ByVal pCmboBox As System.Windows.Forms.ComboBox) As String
        ' Any miss returns an empty string: no match, a Nothing item, or an error. An item that is
        ' not a clsCVDItem fails the cast here and ends in the Catch.
        Try

        Dim nLoop As Integer
        Dim pCVDItem As clsCVDItem

        For nLoop = 0 To pCmboBox.Items.Count - 1
            pCVDItem = pCmboBox.Items(nLoop)

            If Not (pCVDItem Is Nothing) Then
                If (nCodedValue = pCVDItem.CodedValue) Then
                    GetComboString = pCVDItem.ToString

                    Exit Function
                End If
            End If
        Next nLoop

        GetComboString = ""
        Exit Function
        Catch ex As Exception
            GetComboString = ""
            Exit Function
        End Try
    End Function
    'This function will return the coded value for the text selected in the combobox
    Public Function GetCodedValue(ByVal pCmboBox As System.Windows.Forms.ComboBox) As Integer

        Dim pCVDItem As clsCVDItem

        Try
            ' SelectedIndex -1 means nothing is selected. That case and any error both return 0,
            ' which looks the same as a real code of 0.
            If (pCmboBox.SelectedIndex <> -1) Then
                pCVDItem = pCmboBox.SelectedItem

                GetCodedValue = pCVDItem.CodedValue
            Else
                GetCodedValue = 0
            End If
        Catch ex As Exception
            GetCodedValue = 0
            Exit Function
        End Try
    End Function
    'This function will Set the combox to the text value matching the coded value param
    Public Function SetCodedValue(ByVal CodedValue As Integer, ByVal pCmboBox As System.Windows.Forms.ComboBox) As Integer

        Dim nLoop As Integer
        Dim pCVDItem As clsCVDItem

        Try

            For nLoop = 0 To pCmboBox.Items.Count - 1
                pCVDItem = pCmboBox.Items(nLoop)

                If Not (pCVDItem Is Nothing) Then
                    If (CodedValue = pCVDItem.CodedValue) Then
                        pCmboBox.SelectedIndex = nLoop
                        SetCodedValue = CodedValue

                        Exit Function
                    End If
                End If
            Next nLoop

            ' With no match, the first item is selected and 0 is returned. On an empty list this
            ' line throws, and the Catch tries index 0 again before returning 0.
            pCmboBox.SelectedIndex = 0
            SetCodedValue = 0
            Exit Function

        Catch ex As Exception
            If pCmboBox IsNot Nothing Then
                Try
                    pCmboBox.SelectedIndex = 0
                Catch
                    Return 0
                End Try
            End If
            SetCodedValue = 0
            Exit Function
        End Try
    End Function


    'This function will load the input combobox with the Coded value items contained in the
    'existing CodedValueDomain.
    Public Function LoadComboWithCVDomain(ByVal pCmboBox As System.Windows.Forms.ComboBox, ByVal pDomain As ICodedValueDomain) As Integer

        Dim nLoop As Integer
        Dim pCVDItem As clsCVDItem
        Try
            ' Clearing first stops repeated loads from adding duplicate items.
            pCmboBox.Items.Clear()

            For nLoop = 0 To pDomain.CodeCount - 1
                ' CInt needs codes that convert to Integer. A code that cannot convert ends the
                ' loop, and the Catch clears the list and returns -1.
                pCVDItem = New clsCVDItem(CInt(pDomain.Value(nLoop)), pDomain.Name(nLoop))

                pCmboBox.Items.Add(pCVDItem)
            Next

            ' A domain with no codes leaves nothing to select. The return value is 0 on success
            ' and -1 when loading fails.
            If pCmboBox.Items.Count > 0 Then pCmboBox.SelectedIndex = 0

            Return 0
        Catch ex As Exception
            LogError(ex.ToString)
            If pCmboBox IsNot Nothing Then
                pCmboBox.Items.Clear()
            End If
            Return -1
        End Try
    End Function
    'This function will return the coded value domain of the given name from the workspace
    Public Function GetDomainFromWorkspace(ByVal pWorkspace As IWorkspace, ByVal sDomainName As String) As ICodedValueDomain
        Dim pWorkspaceDomains As IWorkspaceDomains = CType(pWorkspace, IWorkspaceDomains)
        GetDomainFromWorkspace = CType(pWorkspaceDomains.DomainByName(sDomainName), ICodedValueDomain)
    End Function
End Module
