' Stand-in of the host program's tables: DataTable and DataRow hold the data, Table and Row are a
' view of them (filter, current row, checked rows, subtotal rows), Col describes a column.
Namespace Foxtable

    Public Enum DateTimeFormatEnum
        [Date]
        DateTime
    End Enum

    Public Enum AggregateEnum
        Sum
    End Enum

    Public Class DataRow
        Public ReadOnly Source As System.Data.DataRow

        Friend Sub New(ByVal source As System.Data.DataRow)
            Me.Source = source
        End Sub

        ''' <summary>A null cell reads Nothing; writing Nothing or "" leaves the cell null.</summary>
        Default Public Property Item(ByVal name As String) As Object
            Get
                Return If(Source.IsNull(name), Nothing, Source(name))
            End Get
            Set(ByVal value As Object)
                Source(name) = If(value Is Nothing OrElse "".Equals(value), DBNull.Value, value)
            End Set
        End Property

        Public Function IsNull(ByVal column As Object) As Boolean
            Return If(TypeOf column Is String, Source.IsNull(CStr(column)), Source.IsNull(CInt(column)))
        End Function
    End Class

    Public Class Row
        Inherits DataRow

        Public ReadOnly IsGroup As Boolean

        Friend Sub New(ByVal source As System.Data.DataRow, ByVal isGroup As Boolean)
            MyBase.New(source)
            Me.IsGroup = isGroup
        End Sub

        ''' <summary>Stores this row in the data file, and no other unsaved change.</summary>
        Public Sub Save()
            Jet.Store(DataTables(Source.Table.TableName).FileName, {Source})
        End Sub

        ''' <summary>Undoes the row's unsaved edits; an unsaved new row goes away.</summary>
        Public Sub Reject()
            Source.RejectChanges()
        End Sub

        Public Sub Delete()
            Source.Delete()
        End Sub
    End Class

    Public Class DataTable
        Public ReadOnly DataTable As System.Data.DataTable
        Friend ReadOnly FileName As String

        Public Sub New(ByVal table As System.Data.DataTable, ByVal fileName As String)
            DataTable = table
            Me.FileName = fileName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return DataTable.TableName
            End Get
        End Property

        Public ReadOnly Property DataRows As List(Of DataRow)
            Get
                Return Me.Select("")
            End Get
        End Property

        Public Function Find(ByVal filter As String) As DataRow
            Return Me.Select(filter).FirstOrDefault()
        End Function

        Public Function [Select](ByVal filter As String) As List(Of DataRow)
            Return DataTable.Select(filter).Select(Function(r) New DataRow(r)).ToList()
        End Function

        ''' <summary>The column's distinct values joined by "|".</summary>
        Public Function GetComboListString(ByVal column As String) As String
            Return String.Join("|", GetUniqueValues("", column))
        End Function

        Public Function GetUniqueValues(ByVal filter As String, ByVal column As String) As List(Of String)
            Return DataTable.Select(filter).Where(Function(r) Not r.IsNull(column)).
                Select(Function(r) CStr(r(column))).Distinct().ToList()
        End Function

        Public Sub Save()
            Jet.Store(FileName, DataTable.Rows.Cast(Of System.Data.DataRow).Where(Function(r) r.RowState <> System.Data.DataRowState.Unchanged))
        End Sub

        Public Sub RejectChanges()
            DataTable.RejectChanges()
        End Sub

        ''' <summary>Reads the table again from the data file; unsaved edits are gone.</summary>
        Public Sub Load(Optional ByVal all As Boolean = True)
            DataTable.Clear()
            DataTable.Merge(Jet.Open(FileName).Tables(Name))
            DataTable.AcceptChanges()
        End Sub
    End Class

    Public Class DataCol
        Friend Column As System.Data.DataColumn

        ''' <summary>A date column shows a date only, unless its schema marks it DateTime.</summary>
        Public ReadOnly Property DateTimeFormat As DateTimeFormatEnum
            Get
                Return If("DateTime".Equals(Column.ExtendedProperties("DateTimeFormat")), DateTimeFormatEnum.DateTime, DateTimeFormatEnum.Date)
            End Get
        End Property
    End Class

    Public Class Col
        Public DataCol As New DataCol
        Public Visible As Boolean = True
        Public AllowEdit As Boolean = True

        Public ReadOnly Property Name As String
            Get
                Return DataCol.Column.ColumnName
            End Get
        End Property

        Public ReadOnly Property IsDate As Boolean
            Get
                Return DataCol.Column.DataType Is GetType(Date)
            End Get
        End Property

        Public ReadOnly Property IsBoolean As Boolean
            Get
                Return DataCol.Column.DataType Is GetType(Boolean)
            End Get
        End Property

        Public ReadOnly Property IsString As Boolean
            Get
                Return DataCol.Column.DataType Is GetType(String)
            End Get
        End Property

        Public ReadOnly Property IsNumeric As Boolean
            Get
                Return Not (IsDate OrElse IsBoolean OrElse IsString)
            End Get
        End Property

        ''' <summary>A cell's text as the grid shows it.</summary>
        Public Function Text(ByVal value As Object) As String
            If IsDate AndAlso value IsNot Nothing Then
                Return Format(value, If(DataCol.DateTimeFormat = DateTimeFormatEnum.Date, "yyyy-MM-dd", "yyyy-MM-dd HH:mm"))
            End If
            Return CStr(value)
        End Function
    End Class

    Public Class SubtotalGroup
        Public GroupOn As String
        Public Aggregate As AggregateEnum
        Public Caption As String
    End Class

    Public Class Table
        Public ReadOnly Name As String
        Public ReadOnly DataTable As DataTable
        Public ReadOnly Cols As New List(Of Col)
        Public ReadOnly SubtotalGroups As New List(Of SubtotalGroup)
        Public ReadOnly IsRelation As Boolean = False
        Public Position As Integer = -1
        Public ColSel As Integer
        Public Visible As Boolean = True
        Public AllowEdit As Boolean = True
        Public GroupAboveData As Boolean
        Public TreeVisible As Boolean
        Private _Filter As String
        Private Hidden As New HashSet(Of System.Data.DataRow)
        Private Checked As New HashSet(Of System.Data.DataRow)
        Private Grouped As List(Of System.Data.DataRow)

        Public Sub New(ByVal name As String, ByVal table As DataTable)
            Me.Name = name
            DataTable = table
            For Each c As System.Data.DataColumn In table.DataTable.Columns
                If c.ColumnName <> "_Identify" Then Cols.Add(New Col With {.DataCol = New DataCol With {.Column = c}})
            Next
            Apply("")
        End Sub

        ''' <summary>The rows the view shows: those the filter kept, and every row added since.</summary>
        Public ReadOnly Property VisibleRows As List(Of System.Data.DataRow)
            Get
                Return DataTable.DataTable.Select().Where(Function(r) Not Hidden.Contains(r)).ToList()
            End Get
        End Property

        ''' <summary>Setting a filter applies it and moves the current row to the first visible row.</summary>
        Public Property Filter As String
            Get
                Return _Filter
            End Get
            Set(ByVal value As String)
                _Filter = value
                Apply(value)
            End Set
        End Property

        ''' <summary>False shows all rows.</summary>
        Public WriteOnly Property ApplyFilter As Boolean
            Set(ByVal value As Boolean)
                Apply(If(value, _Filter, ""))
            End Set
        End Property

        Private Sub Apply(ByVal filter As String)
            Dim kept = DataTable.DataTable.Select(filter)
            Hidden = New HashSet(Of System.Data.DataRow)(DataTable.DataTable.Select().Except(kept))
            Grouped = Nothing
            Position = If(kept.Length > 0, 0, -1)
        End Sub

        ''' <summary>The row at Position; when rows went away below it, the last row, as in a grid.</summary>
        Public ReadOnly Property Current As Row
            Get
                Dim rows = VisibleRows
                Position = Math.Min(Position, rows.Count - 1)
                Return If(Position >= 0 AndAlso Position < rows.Count, New Row(rows(Position), False), Nothing)
            End Get
        End Property

        ''' <summary>The current cell's text.</summary>
        Public ReadOnly Property Text As String
            Get
                Return Cols(ColSel).Text(Current(Cols(ColSel).Name))
            End Get
        End Property

        Public ReadOnly Property Grid As DataGridView
            Get
                Return GlobalProperties.Grid
            End Get
        End Property

        ''' <summary>Adds a row to the data table and makes it current.</summary>
        Public Function AddNew() As Row
            Dim r = DataTable.DataTable.NewRow()
            DataTable.DataTable.Rows.Add(r)
            Position = VisibleRows.IndexOf(r)
            Return Current
        End Function

        Public Sub Check(ByVal index As Integer)
            Checked.Add(VisibleRows(index))
        End Sub

        Public Function GetCheckedRows() As List(Of Row)
            Return VisibleRows.Where(Function(r) Checked.Contains(r)).Select(Function(r) New Row(r, False)).ToList()
        End Function

        Public Function Compute(ByVal expression As String, ByVal filter As String) As Object
            Return DataTable.DataTable.Compute(expression, filter)
        End Function

        ''' <summary>Rows counted with the group rows, or without.</summary>
        Public ReadOnly Property Rows As RowCollection
            Get
                Return New RowCollection(Me)
            End Get
        End Property

        Public Class RowCollection
            Private ReadOnly Table As Table

            Friend Sub New(ByVal table As Table)
                Me.Table = table
            End Sub

            Private Function List(ByVal withGroups As Boolean) As List(Of System.Data.DataRow)
                ' Deleted rows leave the grouped view as they leave the plain one.
                Return If(withGroups AndAlso Table.Grouped IsNot Nothing, Table.Grouped.Where(Function(r) (r.RowState And (System.Data.DataRowState.Deleted Or System.Data.DataRowState.Detached)) = 0).ToList(), Table.VisibleRows)
            End Function

            Public Function Count(Optional ByVal withGroups As Boolean = False) As Integer
                Return List(withGroups).Count
            End Function

            Default Public ReadOnly Property Item(ByVal index As Integer, Optional ByVal withGroups As Boolean = False) As Row
                Get
                    Dim r = List(withGroups)(index)
                    Return New Row(r, r.Table IsNot Table.DataTable.DataTable)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Adds a group row per value of the first group's column, with the sums of the number
        ''' columns and the caption in the group's cell; above its rows or below them.
        ''' </summary>
        Public Sub Subtotal(Optional ByVal clear As Boolean = False)
            ' This stub uses only the first subtotal group and sums every number column, whatever
            ' its Aggregate says. The host program's subtotal honours each group and its
            ' aggregate.
            Dim g = SubtotalGroups(0)
            Dim groupTable = DataTable.DataTable.Clone()
            Dim rows = VisibleRows
            Grouped = New List(Of System.Data.DataRow)
            For Each value In rows.Select(Function(r) r(g.GroupOn)).Distinct().ToList()
                Dim members = rows.Where(Function(r) Equals(r(g.GroupOn), value)).ToList()
                Dim groupRow = groupTable.Rows.Add()
                For Each c In Cols.Where(Function(x) x.IsNumeric)
                    groupRow(c.Name) = members.Sum(Function(r) If(r.IsNull(c.Name), 0, CDbl(r(c.Name))))
                Next
                groupRow(g.GroupOn) = String.Format(g.Caption, value)
                If GroupAboveData Then Grouped.Add(groupRow)
                Grouped.AddRange(members)
                If Not GroupAboveData Then Grouped.Add(groupRow)
            Next
        End Sub

        ''' <summary>
        ''' Empty in this stub. The host program's table stops repainting its grid until
        ''' ResumeRedraw.
        ''' </summary>
        Public Sub StopRedraw()
        End Sub

        ''' <summary>
        ''' Empty in this stub. The host program repaints the grid again here.
        ''' </summary>
        Public Sub ResumeRedraw()
        End Sub

        ''' <summary>
        ''' Empty in this stub, so nothing scrolls. The host program scrolls its grid to bring that
        ''' cell into view.
        ''' </summary>
        Public Sub ShowCell(ByVal row As Integer, ByVal col As Integer)
        End Sub
    End Class

    ''' <summary>Makes a table with a row per year and month of a date column and the sums of the total columns.</summary>
    Public Class GroupTableBuilder
        Public ReadOnly Groups As New Defs
        Public ReadOnly Totals As New Defs
        Private ReadOnly Name As String
        Private ReadOnly Source As DataTable

        Public Class Defs
            Inherits List(Of String)

            ''' <summary>
            ''' The period is ignored, so Build here always groups by year and month of the first
            ''' group column. The host program groups by the period given.
            ''' </summary>
            Public Sub AddDef(ByVal column As String, Optional ByVal period As String = "")
                Add(column)
            End Sub
        End Class

        Public Sub New(ByVal name As String, ByVal source As DataTable)
            Me.Name = name
            Me.Source = source
        End Sub

        Public Sub Build()
            Dim result As New System.Data.DataTable(Name)
            result.Columns.Add("年", GetType(Integer))
            result.Columns.Add("月", GetType(Integer))
            For Each t In Totals
                result.Columns.Add(t, GetType(Double))
            Next
            Dim dated = Source.DataTable.Select().Where(Function(r) Not r.IsNull(Groups(0)))
            For Each period In dated.GroupBy(Function(r) CDate(r(Groups(0))).ToString("yyyy-MM")).OrderBy(Function(m) m.Key)
                Dim row = result.Rows.Add(CInt(period.Key.Substring(0, 4)), CInt(period.Key.Substring(5)))
                For Each t In Totals
                    row(t) = period.Sum(Function(r) If(r.IsNull(t), 0, CDbl(r(t))))
                Next
            Next
            Tables.RemoveAll(Function(x) x.Name = Name)
            Tables.Add(New Table(Name, New DataTable(result, Nothing)))
        End Sub
    End Class

End Namespace
