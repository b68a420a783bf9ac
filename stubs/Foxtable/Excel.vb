' Stand-in of Excel's COM automation (no COM here): a workbook is opened from its file, and a
' sheet's print preview prints the workbook's path.
Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public ReadOnly Workbooks As New Workbooks
        Public Visible As Boolean

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        ''' <summary>Fails on a missing file, as Excel would.</summary>
        Public Function Open(ByVal fileName As String) As Workbook
            If Not IO.File.Exists(fileName) Then Throw New IO.FileNotFoundException("Excel cannot open " & fileName, fileName)
            Return New Workbook With {.FullName = fileName}
        End Function
    End Class

    Public Class Workbook
        Public FullName As String

        Public ReadOnly Property Worksheets(ByVal index As Integer) As Worksheet
            Get
                Return New Worksheet With {.Parent = Me}
            End Get
        End Property
    End Class

    Public Class Worksheet
        Public Parent As Workbook

        Public Sub PrintPreview()
            Console.WriteLine("print preview: " & Parent.FullName)
        End Sub
    End Class

End Namespace

' Stand-in of the host's report builder: the report is the template.
Namespace Foxtable.XLS

    Public Class Book
        Private ReadOnly Template As String

        Public Sub New(ByVal template As String)
            Me.Template = template
        End Sub

        Public Sub Build()
        End Sub

        ''' <summary>Writes the report file at path, making its folder.</summary>
        Public Sub Save(ByVal path As String)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
            IO.File.Copy(Template, path, True)
        End Sub
    End Class

End Namespace
