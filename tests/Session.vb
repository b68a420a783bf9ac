' Test helper: a host session in its own copy of project/, driven by the host's commands. Message
' boxes are answered by a WinForms timer, which records their texts.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Session
    Public ReadOnly Folder As String
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Output As New IO.StringWriter
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private WithEvents Answerer As New Timer With {.Interval = 50, .Enabled = True}
    Private Shared Active As Session

    Public Sub New(Optional ByVal folder As String = Nothing)
        If folder Is Nothing Then
            folder = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
            Dim project = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../project")) & "/"
            For Each file In IO.Directory.GetFiles(project, "*", IO.SearchOption.AllDirectories)
                Dim target = IO.Path.Combine(folder, file.Substring(project.Length))
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(target))
                IO.File.Copy(file, target)
            Next
        End If
        Me.Folder = folder
        If Active IsNot Nothing Then Active.Answerer.Dispose()
        Active = Me
        Environment.CurrentDirectory = folder
        Console.SetOut(Output)
        Host.Start()
    End Sub

    ''' <summary>Runs the command lines and returns what they printed.</summary>
    Public Function Run(ByVal ParamArray lines() As String) As String
        Dim start = Output.GetStringBuilder().Length
        For Each line In lines
            Host.Run(line)
        Next
        Return Output.ToString().Substring(start)
    End Function

    ''' <summary>The file that the next save dialog is given; without one it is cancelled.</summary>
    Public SaveAs As String

    ''' <summary>The answers to the next message boxes; any other is answered OK.</summary>
    Public Sub Answer(ByVal ParamArray results() As DialogResult)
        Array.ForEach(results, AddressOf Answers.Enqueue)
    End Sub

    ''' <summary>Adds customers through the ribbon's 添加客户 form.</summary>
    Public Sub AddCustomers(ByVal ParamArray ids() As String)
        For Each id In ids
            Run("Click_b8a78cfd", "value 添加客户 TextBox1 " & id, "Click_a343672b 添加客户")
        Next
    End Sub

    ''' <summary>Adds a contract for customer row N through the 添加合同 form.</summary>
    Public Sub AddContract(ByVal customerRow As Integer, ByVal id As String, ByVal total As Integer)
        Run("row 客户信息 " & customerRow, "Click_3bea2163 购买设备", "set 合同信息 合同编号 " & id, "set 合同信息 总金额 " & total, "Click_d00756ff 添加合同")
    End Sub

    ''' <summary>Types a row into a table, each cell as "COLUMN VALUE".</summary>
    Public Sub AddRow(ByVal table As String, ByVal ParamArray cells() As String)
        Run("add " & table)
        For Each cell In cells
            Run("set " & table & " " & cell)
        Next
    End Sub

    ''' <summary>The cells of a table's visible rows, a line a row, as the host shows them.</summary>
    Public Function Rows(ByVal table As String) As String()
        Return Run("show " & table).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Skip(1).ToArray()
    End Function

    Private Sub Answerer_Tick(sender As Object, e As EventArgs) Handles Answerer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
            Dim text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Messages.Add(If(text Is Nothing, dialog.Text, text.GetValue(dialog)))
            If text Is Nothing AndAlso SaveAs IsNot Nothing Then
                ' A file dialog: the file name is typed in and Save is clicked.
                Dim controls = dialog.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control).Append(c)).ToList()
                controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox)).Text = SaveAs
                controls.OfType(Of Button).First(Function(b) b.Text.Contains("Save")).PerformClick()
                SaveAs = Nothing
            Else
                dialog.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), If(text Is Nothing, DialogResult.Cancel, DialogResult.OK))
            End If
        Next
    End Sub
End Class
