' Test helper: a host session in its own copy of project/, driven by the host's commands. Message
' boxes are answered by a WinForms timer, which records their texts.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Session
    Public ReadOnly Folder As String
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Output As New IO.StringWriter
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private WithEvents Answerer As New Timer With {.Interval = 50, .Enabled = True}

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

    ''' <summary>The answers to the next message boxes; any other is answered OK.</summary>
    Public Sub Answer(ByVal ParamArray results() As DialogResult)
        Array.ForEach(results, AddressOf Answers.Enqueue)
    End Sub

    ''' <summary>The cells of a table's visible rows, a line a row, as the host shows them.</summary>
    Public Function Rows(ByVal table As String) As String()
        Return Run("show " & table).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Skip(1).ToArray()
    End Function

    Private Sub Answerer_Tick(sender As Object, e As EventArgs) Handles Answerer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
            Dim text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Messages.Add(If(text Is Nothing, dialog.Text, text.GetValue(dialog)))
            dialog.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
        Next
    End Sub
End Class
