' Stand-in of the host program's built-in commands: each prints its own name and argument.
Namespace Foxtable.Syscmd

    Public Module Project

        Public Sub Initialize()
            Say("Project.Initialize")
        End Sub

        Public Sub QuickExport()
            Say("Project.QuickExport")
        End Sub

        Public Sub SwitchUser()
            Say("Project.SwitchUser")
        End Sub

        Public Sub Users()
            Say("Project.Users")
        End Sub

        ''' <summary>Ends the host.</summary>
        Public Sub [Exit]()
            Say("Project.Exit")
            Application.Exit()
        End Sub

    End Module

    Public Module Filter

        Public Sub ShowSameValues()
            Say("Filter.ShowSameValues")
        End Sub

        Public Sub HideSameValues()
            Say("Filter.HideSameValues")
        End Sub

        Public Sub StartsWith()
            Say("Filter.StartsWith")
        End Sub

        Public Sub NotStartsWith()
            Say("Filter.NotStartsWith")
        End Sub

        Public Sub NotLike()
            Say("Filter.NotLike")
        End Sub

        Public Sub Contains()
            Say("Filter.Contains")
        End Sub

        Public Sub [Like]()
            Say("Filter.Like")
        End Sub

        Public Sub UnFilter()
            Say("Filter.UnFilter")
        End Sub

        Public Sub EndsWith()
            Say("Filter.EndsWith")
        End Sub

        Public Sub NotEndsWith()
            Say("Filter.NotEndsWith")
        End Sub

        Public Sub Between()
            Say("Filter.Between")
        End Sub

        Public Sub NotBetween()
            Say("Filter.NotBetween")
        End Sub

        Public Sub Equal(ByVal value As Boolean)
            Say("Filter.Equal", value)
        End Sub

        Public Sub Unequal(ByVal value As Boolean)
            Say("Filter.Unequal", value)
        End Sub

        Public Sub LessThan(ByVal value As Boolean)
            Say("Filter.LessThan", value)
        End Sub

        Public Sub NotLessThan(ByVal value As Boolean)
            Say("Filter.NotLessThan", value)
        End Sub

        Public Sub MoreThan(ByVal value As Boolean)
            Say("Filter.MoreThan", value)
        End Sub

        Public Sub NotMoreThan(ByVal value As Boolean)
            Say("Filter.NotMoreThan", value)
        End Sub

        Public Sub NotContains()
            Say("Filter.NotContains")
        End Sub

        Public Sub Values()
            Say("Filter.Values")
        End Sub

        Public Sub FilterBoolean(ByVal value As Boolean)
            Say("Filter.FilterBoolean", value)
        End Sub

        Public Sub Null()
            Say("Filter.Null")
        End Sub

        Public Sub NotNull()
            Say("Filter.NotNull")
        End Sub

        Public Sub Advanced()
            Say("Filter.Advanced")
        End Sub

        Public Sub FilterByMonth(ByVal value As Integer)
            Say("Filter.FilterByMonth", value)
        End Sub

        Public Sub FilterByQuarter(ByVal value As Integer)
            Say("Filter.FilterByQuarter", value)
        End Sub

        Public Sub SameYear()
            Say("Filter.SameYear")
        End Sub

        Public Sub SameQuarter()
            Say("Filter.SameQuarter")
        End Sub

        Public Sub SameMonth()
            Say("Filter.SameMonth")
        End Sub

        Public Sub SameWeek()
            Say("Filter.SameWeek")
        End Sub

        Public Sub SameDay()
            Say("Filter.SameDay")
        End Sub

        Public Sub SameHour()
            Say("Filter.SameHour")
        End Sub

        Public Sub SameMinute()
            Say("Filter.SameMinute")
        End Sub

    End Module

    Public Module Sort

        Public Sub UnSort()
            Say("Sort.UnSort")
        End Sub

        Public Sub Ascending()
            Say("Sort.Ascending")
        End Sub

        Public Sub Descending()
            Say("Sort.Descending")
        End Sub

    End Module

    Public Module Edit

        Public Sub Cut()
            Say("Edit.Cut")
        End Sub

        Public Sub Copy()
            Say("Edit.Copy")
        End Sub

        Public Sub Paste()
            Say("Edit.Paste")
        End Sub

    End Module

    Public Module Column

        Public Sub Hide()
            Say("Column.Hide")
        End Sub

        Public Sub UnHide()
            Say("Column.UnHide")
        End Sub

        Public Sub Freeze()
            Say("Column.Freeze")
        End Sub

        Public Sub UnFreeze()
            Say("Column.UnFreeze")
        End Sub

        Public Sub Lock()
            Say("Column.Lock")
        End Sub

        Public Sub UnLock()
            Say("Column.UnLock")
        End Sub

    End Module

    Public Module Table

        Public Sub QuickMerge()
            Say("Table.QuickMerge")
        End Sub

    End Module

    Friend Module Commands

        ''' <summary>
        ''' Each command in this stub only prints a line such as Syscmd.Filter.Equal(True) and
        ''' changes nothing. The host program's commands instead carry out the filter, sort, edit,
        ''' column or project action. Here only Project.Exit also ends the application.
        ''' </summary>
        Friend Sub Say(ByVal command As String, ByVal ParamArray args() As Object)
            Console.WriteLine("Syscmd." & command & "(" & String.Join(", ", args) & ")")
        End Sub

    End Module

End Namespace
