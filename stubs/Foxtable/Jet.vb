' Stand-in of the Jet (Access) provider, a Windows DLL: the data file named after "Data Source="
' is a DataSet XML file with its schema, and each table in it has the auto-number _Identify.
Namespace Foxtable

    Public Module Jet

        ''' <summary>The file that a connection string names after "Data Source=".</summary>
        Public Function FileOf(ByVal connectionString As String) As String
            Return Text.RegularExpressions.Regex.Match(connectionString, "Data Source=([^;]*)").Groups(1).Value
        End Function

        Public Function Open(ByVal fileName As String) As System.Data.DataSet
            Dim data As New System.Data.DataSet
            data.ReadXml(fileName, System.Data.XmlReadMode.ReadSchema)
            For Each t As System.Data.DataTable In data.Tables
                Dim id = t.Columns("_Identify")
                id.AutoIncrementSeed = t.Select().Select(Function(r) CInt(r(id))).DefaultIfEmpty(0).Max() + 1
            Next
            Return data
        End Function

        ''' <summary>Writes these rows, and no other change, into the data file.</summary>
        Public Sub Store(ByVal fileName As String, ByVal rows As IEnumerable(Of System.Data.DataRow))
            Dim data = Open(fileName)
            For Each r In rows.ToList()
                Dim stored = data.Tables(r.Table.TableName).Rows.Find(r("_Identify", If(r.RowState = System.Data.DataRowState.Deleted, System.Data.DataRowVersion.Original, System.Data.DataRowVersion.Current)))
                If r.RowState = System.Data.DataRowState.Deleted Then
                    If stored IsNot Nothing Then stored.Delete()
                ElseIf stored Is Nothing Then
                    data.Tables(r.Table.TableName).Rows.Add(r.ItemArray)
                Else
                    stored.ItemArray = r.ItemArray
                End If
                r.AcceptChanges()
            Next
            data.WriteXml(fileName, System.Data.XmlWriteMode.WriteSchema)
        End Sub

    End Module

End Namespace
