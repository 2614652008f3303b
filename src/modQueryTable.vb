' Opens a named table in a feature workspace and returns a cursor over the rows that match a where
' clause, limited to the listed fields. Any failure is logged and returned as Nothing.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

Module modQueryTable
    Public Function QueryTable(ByRef pFWKS As IFeatureWorkspace, _
                               ByRef sTableName As String, _
                               ByRef sWhere As String, _
                               ByRef sFlds As String) As ICursor

        Try

            Dim pCursor As ICursor
            Dim pQueryFilter As IQueryFilter
            Dim pTable As ITable = pFWKS.OpenTable(sTableName)
            Dim pWS As IWorkspace = pFWKS

            If pTable Is Nothing Then

                ' Err.Raise inside the Try lands in the Catch below, so the caller receives
                ' Nothing rather than this error.
                Err.Raise(10000, "QueryTable", "Unable to find table (" & sTableName & ") in workspace: " & pWS.PathName)

            End If

            pQueryFilter = New QueryFilterClass
            pQueryFilter.WhereClause = sWhere
            pQueryFilter.SubFields = sFlds

            pCursor = Nothing
            ' True requests a recycling cursor. Each fetched row reuses one object, so callers
            ' must copy the values they need before fetching the next row.
            pCursor = pTable.Search(pQueryFilter, True)

            pTable = Nothing
            pQueryFilter = Nothing

            If pCursor Is Nothing Then

                Err.Raise(10000, "QueryTable", "Unable to create Cursor. WhereClause: " & sWhere)

            End If

            QueryTable = pCursor
            Return QueryTable

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function
End Module
