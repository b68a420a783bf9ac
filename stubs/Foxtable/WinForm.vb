' Stand-in of the host program's forms: plain objects without windows, whose controls exist as
' soon as the code asks for them; the host prints when a form opens or closes.
Namespace Foxtable.WinForm

    Public Class FormCollection
        Inherits Dictionary(Of String, Form)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Form
            Get
                If Not ContainsKey(name) Then Add(name, New Form With {.Name = name})
                Return MyBase.Item(name)
            End Get
        End Property
    End Class

    Public Class Form
        Public Name As String
        Public Opened As Boolean
        Public FocusedControl As Control
        Public ReadOnly AllControls As New Dictionary(Of String, Control)(StringComparer.OrdinalIgnoreCase)

        Public Sub Open(Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0)
            Opened = True
            Console.WriteLine("opened " & Name)
        End Sub

        Public Sub Close()
            Opened = False
            Console.WriteLine("closed " & Name)
        End Sub

        ''' <summary>The control of that name, its type taken from the name; the case of the letters does not count.</summary>
        Public Function Controls(ByVal name As String) As Object
            If Not AllControls.ContainsKey(name) Then
                Dim control As Control
                If name.StartsWith("CheckedComboBox", StringComparison.OrdinalIgnoreCase) Then
                    control = New CheckedComboBox
                ElseIf name.StartsWith("ComboBox", StringComparison.OrdinalIgnoreCase) Then
                    control = New ComboBox
                ElseIf name.StartsWith("CheckBox", StringComparison.OrdinalIgnoreCase) Then
                    control = New CheckBox
                ElseIf name.StartsWith("TreeView", StringComparison.OrdinalIgnoreCase) Then
                    control = New TreeView
                Else
                    control = New TextBox
                End If
                control.Name = name
                control.Form = Me
                AllControls.Add(name, control)
            End If
            Return AllControls(name)
        End Function
    End Class

    Public Class Control
        Public Name As String
        Public Form As Form
        Public Value As Object

        ''' <summary>The control takes the focus.</summary>
        Public Sub [Select]()
            Form.FocusedControl = Me
        End Sub

        Public ReadOnly Property Focused As Boolean
            Get
                Return Form.FocusedControl Is Me
            End Get
        End Property
    End Class

    Public Class TextBox
        Inherits Control
    End Class

    Public Class ComboBox
        Inherits Control
        Public ComboList As String
    End Class

    Public Class CheckedComboBox
        Inherits ComboBox
    End Class

    Public Class CheckBox
        Inherits Control

        Public ReadOnly Property Checked As Boolean
            Get
                Return CBool(If(Value, False))
            End Get
        End Property
    End Class

    Public Class TreeNode
        Public Name As String
        Public Text As String
        Public Checked As Boolean
        Public ParentNode As TreeNode
        Public ReadOnly Nodes As TreeNodeCollection

        Public Sub New(ByVal name As String, ByVal parent As TreeNode)
            Me.Name = name
            Text = name
            ParentNode = parent
            Nodes = New TreeNodeCollection(Me)
        End Sub

        Public ReadOnly Property Level As Integer
            Get
                Return If(ParentNode Is Nothing, 0, ParentNode.Level + 1)
            End Get
        End Property

        ''' <summary>
        ''' Expand has an empty body in this stub, so calling it changes nothing, whereas the host's
        ''' tree node shows its child nodes when expanded.
        ''' </summary>
        Public Sub Expand()
        End Sub
    End Class

    Public Class TreeNodeCollection
        Inherits NamedList(Of TreeNode)
        Private ReadOnly Owner As TreeNode

        Public Sub New(ByVal owner As TreeNode)
            Me.Owner = owner
        End Sub

        Public Overloads Function Contains(ByVal name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function

        Public Overloads Function Add(ByVal name As String) As TreeNode
            Dim node As New TreeNode(name, Owner)
            Add(node)
            Return node
        End Function
    End Class

    Public Class TreeView
        Inherits Control
        Public ReadOnly Nodes As New TreeNodeCollection(Nothing)
        Public SelectedNode As TreeNode

        ''' <summary>A node per distinct value of the first column, under it a node per value of the second.</summary>
        Public Sub BuildTree(ByVal table As String, ByVal columns As String)
            Dim names() As String = columns.Split("|"c)
            Nodes.Clear()
            For Each row In DataTables(table).DataRows
                If row.IsNull(names(0)) Then Continue For
                Dim top = If(Nodes(CStr(row(names(0)))), Nodes.Add(CStr(row(names(0)))))
                If Not row.IsNull(names(1)) AndAlso Not top.Nodes.Contains(CStr(row(names(1)))) Then top.Nodes.Add(CStr(row(names(1))))
            Next
        End Sub

        ''' <summary>Every node, each followed by the nodes under it.</summary>
        Public ReadOnly Property AllNodes As List(Of TreeNode)
            Get
                Dim all As New List(Of TreeNode)
                Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                                For Each n In nodes
                                                                    all.Add(n)
                                                                    walk(n.Nodes)
                                                                Next
                                                            End Sub
                walk(Nodes)
                Return all
            End Get
        End Property

        ''' <summary>
        ''' Also empty here, unlike the host's tree view, which expands every node.
        ''' </summary>
        Public Sub ExpandAll()
        End Sub
    End Class

End Namespace

Namespace Foxtable

    Public Class FormEventArgs
        Public Form As WinForm.Form
    End Class

    Public Class ControlEventArgs
        Inherits FormEventArgs
        Public Sender As Object
    End Class

    Public Class TreeViewEventArgs
        Inherits ControlEventArgs
        Public Node As WinForm.TreeNode
    End Class

    Public Class TreeNodeEditEventArgs
        Public Node As WinForm.TreeNode
        Public NewText As String
        Public Cancel As Boolean
    End Class

    Public Class RibbonButtonEventArgs
    End Class

    Public Class ContextCommandEventArgs
    End Class

    Public Class RibbonMenuButtonEventArgs
        Public MenuButton As RibbonMenu.MenuButton
    End Class

    Public Class BeforeConnectOuterDataSourceEventArgs
        Public Name As String
        Public ProjectPath As String
        Public ConnectionString As String
    End Class

End Namespace
