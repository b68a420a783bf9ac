' Stand-in of the host program's global API: the tables, forms, users, ribbon and project settings
' that the parts reach through GlobalProperties. The start (host/) fills it.
Namespace Foxtable

    Public Enum UserTypeEnum
        User
    End Enum

    Public Class UserInfo
        Public Name As String
        Public Group As String
        Public Type As UserTypeEnum
    End Class

    Public Module GlobalProperties
        Public Tables As New NamedList(Of Table)
        Public DataTables As New NamedList(Of DataTable)
        Public Forms As New WinForm.FormCollection
        Public Users As New List(Of UserInfo)
        Public User As UserInfo
        Public RibbonTabs As New NamedList(Of RibbonMenu.Tab)
        Public CurrentTable As Table
        Public ProjectPath As String
        ''' <summary>The grid on the host's main window; it shows the main table.</summary>
        Public Grid As DataGridView
        Private _MainTable As Table

        Public Property MainTable As Table
            Get
                Return _MainTable
            End Get
            Set(value As Table)
                _MainTable = value
                CurrentTable = value
                If Grid IsNot Nothing Then Grid.DataSource = value.DataTable.DataTable
            End Set
        End Property

        Public ReadOnly Property ComputerId As String
            Get
                Return Environment.MachineName
            End Get
        End Property

        Public Class FileSys
            Public Shared Sub CopyFile(ByVal source As String, ByVal target As String, ByVal overwrite As Boolean)
                IO.File.Copy(source, target, overwrite)
            End Sub
        End Class

        ''' <summary>Settings kept in Project.config in the project folder, a key and a value a line.</summary>
        Public Class ProjectConfig
            Private Shared ReadOnly Property FileName As String
                Get
                    Return ProjectPath & "Project.config"
                End Get
            End Property

            Private Shared Function Read() As Dictionary(Of String, String)
                Dim values As New Dictionary(Of String, String)
                If IO.File.Exists(FileName) Then
                    For Each line As String In IO.File.ReadAllLines(FileName)
                        Dim pair() As String = line.Split(New Char() {vbTab}, 2)
                        values(pair(0)) = pair(1)
                    Next
                End If
                Return values
            End Function

            Public Shared Function GetConfigValue(ByVal key As String, ByVal defaultValue As String) As String
                Dim values = Read()
                Return If(values.ContainsKey(key), values(key), defaultValue)
            End Function

            Public Shared Sub SaveConfigValue(ByVal key As String, ByVal value As String)
                Dim values = Read()
                values(key) = value
                IO.File.WriteAllLines(FileName, values.Select(Function(p) p.Key & vbTab & p.Value))
            End Sub
        End Class

        ''' <summary>The project's handlers and functions: public methods of the parts' UserCode modules.</summary>
        Public Class Functions
            Public Shared Modules As New List(Of Type)

            Public Shared Function Find(ByVal name As String) As Reflection.MethodInfo
                For Each m As Type In Modules
                    Dim method = m.GetMethod(name)
                    If method IsNot Nothing Then Return method
                Next
                Return Nothing
            End Function

            Public Shared Function Execute(ByVal name As String) As Object
                Return Find(name).Invoke(Nothing, Nothing)
            End Function
        End Class
    End Module

    ''' <summary>A list whose items can also be looked up by their Name.</summary>
    Public Class NamedList(Of T)
        Inherits List(Of T)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As T
            Get
                Return Find(Function(x) CObj(x).Name = name)
            End Get
        End Property
    End Class

End Namespace
