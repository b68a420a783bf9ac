' Stand-in of the host program's ribbon, read from Project.xml: tabs, their groups, and the
' buttons, menu buttons and separators in them.
Namespace Foxtable.RibbonMenu

    Public Class RibbonItem
        Public Name As String
        Public Visible As Boolean = True
        Public Enabled As Boolean = True
        Public ReadOnly Items As New NamedList(Of RibbonItem)

        ''' <summary>An item of Project.xml's ribbon, with the items inside it.</summary>
        Public Shared Function Read(ByVal node As Xml.Linq.XElement) As RibbonItem
            Dim item As RibbonItem
            Select Case node.Name.LocalName
                Case "Tab" : item = New Tab
                Case "Group" : item = New Group
                Case "MenuButton" : item = New MenuButton With {.Text = node.@Text}
                Case "Separator" : item = New Separator
                Case Else : item = New Button With {.Text = node.@Text}
            End Select
            item.Name = node.@Name
            For Each child In node.Elements()
                item.Items.Add(Read(child))
            Next
            Return item
        End Function
    End Class

    Public Class Tab
        Inherits RibbonItem

        Public ReadOnly Property Groups As NamedList(Of RibbonItem)
            Get
                Return Items
            End Get
        End Property
    End Class

    Public Class Group
        Inherits RibbonItem
    End Class

    Public Class Button
        Inherits RibbonItem
        Public Text As String
    End Class

    Public Class MenuButton
        Inherits Button
    End Class

    Public Class Separator
        Inherits RibbonItem
    End Class

End Namespace
