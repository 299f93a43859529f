Imports Autodesk.AutoCAD.Interop.Common

''' <summary>
''' Runs a command the way a user does: the host opens the drawing and loads the plug-in, the picks
''' come on standard input, and each dialog, as it opens, is handled by the next step. A dialog that
''' its step leaves open, or that has no step left, is closed, which cancels it.
''' </summary>
Module Session
    Public Dir As String
    Public Output As String

    ''' <summary>A new folder with this ez.ini on the support path, and the plug-in loaded.</summary>
    Sub Load(Optional Ini As String = "")
        Dir = Path.Combine(Path.GetTempPath(), "eztest-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        ' The program joins its paths with "\", which stays part of the file name here.
        File.WriteAllText(Dir & "/acad\ez.ini", Ini.Replace("%DIR%", Dir))
        Environment.SetEnvironmentVariable("ACAD", Dir & "/none;" & Dir & "/acad")
        Host.NetLoad(GetType(ClassLibrary1.EzCommands).Assembly.Location)
    End Sub

    Function Run(Command As String, Drawing As String, Input As String, ParamArray Steps As Action(Of Form)()) As AcadDocument
        Dim file = Path.Combine(Dir, "drawing.txt")
        IO.File.WriteAllText(file, Drawing)
        Dim doc = Host.Open(file)
        Dim pending As New Queue(Of Action(Of Form))(Steps)
        Dim handled As New List(Of Form)
        Dim failure As Exception = Nothing
        Dim out = Console.Out
        Console.SetIn(New StringReader(Input))
        Dim printed As New StringWriter
        Console.SetOut(printed)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms
                        If handled.Contains(f) OrElse Not f.Visible Then Continue For
                        handled.Add(f)
                        ' Handled after this tick, so that a dialog the step opens gets its ticks.
                        Dim stepFor = If(pending.Count > 0 AndAlso failure Is Nothing, pending.Dequeue(), Nothing)
                        f.BeginInvoke(
                            Sub()
                                Try
                                    If stepFor IsNot Nothing Then stepFor(f)
                                    If f.DialogResult = DialogResult.None Then f.Close()
                                Catch ex As Exception
                                    failure = ex
                                    f.Close()
                                End Try
                            End Sub)
                        Exit For
                    Next
                End Sub
            timer.Start()
            Host.RunCommand(Command)
        End Using
        Console.SetOut(out)
        Output = printed.ToString()
        If failure IsNot Nothing Then Throw failure
        Assert.DoesNotContain("Exception", Output)
        Assert.Empty(pending)
        Return doc
    End Function

    Function Control(f As Form, Name As String) As Control
        Return f.Controls.Find(Name, True)(0)
    End Function

    Sub Click(f As Form, Name As String)
        CType(Control(f, Name), Button).PerformClick()
    End Sub

    Sub Check(f As Form, Name As String, Value As Boolean)
        CType(Control(f, Name), CheckBox).Checked = Value
    End Sub
End Module
