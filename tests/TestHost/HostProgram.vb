Imports System.Reflection

''' <summary>
''' Test host: sets the PDF module's unlock flag (which only tests may set), then starts the program
''' through its own entry point with this process's Name=Value arguments, as the parent starts it.
''' Arguments of its own, which the program passes over:
'''   TestLog=file    every message box (caption and text) and every "log" step is appended to it;
'''   TestSteps=a|b   steps run one at a time once [Sub Startup] Completed=1 is in the results file.
'''   TestStepsAt=Path~Text   the steps start instead once the value at Path contains Text, so they can
'''                   act while the start still runs (LabelProgress.Text~Rebuilding).
'''     A path starts at a field of the newest form ("Form" is the form itself) or at a global of
'''     the program's modules (GLB_PaperObject), then follows properties and fields (.A.B), and
'''     Item(...) or Find(...)-like members with one text argument (Layers.FindName(WALLS_1)).
'''     click Path            PerformClick on a button or tool strip item
'''     set Path=Value        sets a property or field (Text, SelectedIndex, Checked ...)
'''     log Path              appends "Path=value"
'''     answer Yes            the answer for the next message box (default: its first button)
'''     file FilePath         types FilePath into the open file dialog and opens it
'''     call Path arg ...     calls a method (a form's or a module's, public or not) with text arguments
'''     key Path Keys         raises the control's key down and key up for the key (Keys names)
'''     wheel Path Delta      raises the control's mouse wheel at its centre
'''     snap Path File        saves a picture of the control to File (PNG)
'''     drag Path X1 Y1 X2 Y2 Ms [Key]   a real drag by xdotool over the control or tool strip item: the
'''                           left button goes down at pixel X1,Y1 (Key held, an xdotool key name), the
'''                           pointer moves to X2,Y2 in ten steps over Ms milliseconds (pausing 200 ms
'''                           after the press and before the release when it moves) and the button
'''                           comes up; the program's loops on the button and key state see it. At one
'''                           point it is a click held Ms milliseconds.
'''     wait Ms               lets the program run Ms milliseconds (a user's pause before the next click)
'''     close                 closes the newest form
''' A step that opens a modal form lets the next steps act on that form while it is open.
''' </summary>
Public Module HostProgram

    Private PRV_Log As String = ""
    Private PRV_Results As String = ""
    Private PRV_StepsAt As String = ""
    Private PRV_Steps As New Queue(Of String)
    Private PRV_Answers As New Queue(Of String)
    Private PRV_FormsAtStep As New Stack(Of Integer)
    Private PRV_Started As Boolean = False
    Private WithEvents PRV_Timer As New Timer With {.Interval = 150}

    <STAThread>
    Public Sub Main(ByVal args() As String)
        DebenuPDFLibrary64AX1811.PDFLibrary.UnlockedForTests = True
        For Each arg As String In args
            Dim pos As Integer = arg.IndexOf("="c)
            If pos < 0 Then Continue For
            Dim value As String = arg.Substring(pos + 1)
            Select Case arg.Substring(0, pos).ToLowerInvariant
                Case "testlog" : PRV_Log = value
                Case "teststeps" : Array.ForEach(value.Split("|"c), Sub(s) PRV_Steps.Enqueue(s.Trim))
                Case "appresultsfilepath" : PRV_Results = value
                Case "teststepsat" : PRV_StepsAt = value
            End Select
        Next
        PRV_Timer.Start()
        GetType(RenneVan.FrmMain).Assembly.EntryPoint.Invoke(Nothing, New Object() {args})
    End Sub

    Private Sub Log(ByVal text As String)
        If PRV_Log > "" Then File.AppendAllText(PRV_Log, text & Environment.NewLine)
    End Sub

    Private Function NewestForm() As Form
        Return Application.OpenForms(Application.OpenForms.Count - 1)
    End Function

    Private Sub PRV_Timer_Tick(sender As Object, e As EventArgs) Handles PRV_Timer.Tick
        If Application.OpenForms.Count = 0 Then Exit Sub
        Dim top As Form = NewestForm()
        If top.GetType.Name = "MessageBoxForm" Then
            If top.Tag IsNot Nothing Then Exit Sub
            top.Tag = "answered"
            Log("MSGBOX|" & top.Text & "|" & CStr(top.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(top)).Replace(vbCrLf, " ").Replace(vbLf, " "))
            Dim buttons() As Button = top.GetType.GetField("buttons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(top)
            Dim answer As String = If(PRV_Answers.Count > 0, PRV_Answers.Dequeue, "")
            Dim chosen As Button = Array.Find(buttons, Function(b) b IsNot Nothing AndAlso b.Text.Replace("&", "") = answer)
            If chosen Is Nothing Then chosen = buttons(0)
            chosen.PerformClick()
            Exit Sub
        End If
        If PRV_Steps.Count = 0 Then Exit Sub
        If Not PRV_Started Then
            If PRV_StepsAt > "" Then
                PRV_Started = Convert.ToString(Resolve(top, PRV_StepsAt.Split("~"c)(0))).Contains(PRV_StepsAt.Split("~"c)(1))
            Else
                PRV_Started = File.Exists(PRV_Results) AndAlso New RenneVan.IniFile(PRV_Results).GetInteger("Sub Startup", "Completed", 0) = 1
            End If
            If Not PRV_Started Then Exit Sub
        End If
        'While a step is still running, only a form that it opened lets the next step go.
        If PRV_FormsAtStep.Count > 0 AndAlso Application.OpenForms.Count <= PRV_FormsAtStep.Peek Then Exit Sub
        Dim a_step As String = PRV_Steps.Dequeue
        PRV_FormsAtStep.Push(Application.OpenForms.Count)
        'The step runs from the message queue, not in this tick: Mono's timer does not tick again while
        'its own tick runs, so a modal form or message box that the step opens would never be answered.
        top.BeginInvoke(New MethodInvoker(Sub()
                                              Try
                                                  RunStep(a_step, top)
                                              Catch ex As Exception
                                                  Log("STEPERROR|" & a_step & "|" & If(ex.InnerException, ex).ToString)
                                              End Try
                                              PRV_FormsAtStep.Pop()
                                          End Sub))
    End Sub

    Private Sub RunStep(ByVal a_step As String, ByVal top As Form)
        Dim verb As String = a_step.Split(" "c)(0).ToLowerInvariant
        Dim rest As String = a_step.Substring(verb.Length).Trim
        Dim words() As String = rest.Split(" "c)
        Select Case verb
            Case "click"
                Dim target As Object = Resolve(top, rest)
                If TypeOf target Is ToolStripItem Then CType(target, ToolStripItem).PerformClick() Else CType(target, Button).PerformClick()
            Case "set"
                Dim path As String = rest.Substring(0, rest.IndexOf("="c))
                Dim owner As Object = Resolve(top, path.Substring(0, Math.Max(0, path.LastIndexOf("."c))))
                Dim member As MemberInfo = FindMember(owner, path.Substring(path.LastIndexOf("."c) + 1))
                Dim value As String = rest.Substring(rest.IndexOf("="c) + 1)
                If TypeOf member Is PropertyInfo Then
                    CType(member, PropertyInfo).SetValue(owner, ToType(value, CType(member, PropertyInfo).PropertyType))
                Else
                    CType(member, FieldInfo).SetValue(owner, ToType(value, CType(member, FieldInfo).FieldType))
                End If
            Case "log"
                Log(rest & "=" & Convert.ToString(Resolve(top, rest), Globalization.CultureInfo.InvariantCulture))
            Case "answer"
                PRV_Answers.Enqueue(rest)
            Case "file"
                Dim dialog As FileDialog = CType(top.GetType.GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(top), FileDialog)
                CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog), ComboBox).Text = rest
                CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog), Button).PerformClick()
            Case "call"
                Dim owner As Object = Nothing
                Dim method As MethodInfo = Nothing
                If words(0).Contains(".") Then
                    owner = Resolve(top, words(0).Substring(0, words(0).LastIndexOf("."c)))
                    method = owner.GetType.GetMethod(words(0).Substring(words(0).LastIndexOf("."c) + 1), AllMembers Or BindingFlags.Instance)
                Else
                    method = top.GetType.GetMethod(words(0), AllMembers Or BindingFlags.Instance)
                    owner = top
                    If method Is Nothing Then method = ModuleType("Module1").GetMethod(words(0), AllMembers Or BindingFlags.Static)
                End If
                Dim params() As ParameterInfo = method.GetParameters
                Dim values(params.Length - 1) As Object
                For i As Integer = 0 To params.Length - 1
                    Dim param_type As Type = If(params(i).ParameterType.IsByRef, params(i).ParameterType.GetElementType, params(i).ParameterType)
                    values(i) = If(i + 1 < words.Length, ToType(words(i + 1), param_type), If(params(i).HasDefaultValue, params(i).DefaultValue, Nothing))
                Next
                Log(rest & " returned " & Convert.ToString(method.Invoke(If(method.IsStatic, Nothing, owner), values), Globalization.CultureInfo.InvariantCulture))
            Case "key"
                Dim control As Control = CType(Resolve(top, words(0)), Control)
                Dim key_args As New KeyEventArgs(CType([Enum].Parse(GetType(Keys), words(1)), Keys))
                GetType(Control).GetMethod("OnKeyDown", AllMembers Or BindingFlags.Instance).Invoke(control, New Object() {key_args})
                GetType(Control).GetMethod("OnKeyUp", AllMembers Or BindingFlags.Instance).Invoke(control, New Object() {key_args})
            Case "wheel"
                Dim control As Control = CType(Resolve(top, words(0)), Control)
                Dim wheel_args As New MouseEventArgs(MouseButtons.None, 0, control.Width \ 2, control.Height \ 2, CInt(words(1)))
                GetType(Control).GetMethod("OnMouseWheel", AllMembers Or BindingFlags.Instance).Invoke(control, New Object() {wheel_args})
            Case "snap"
                Dim control As Control = CType(Resolve(top, words(0)), Control)
                Using picture As New Drawing.Bitmap(control.Width, control.Height)
                    control.DrawToBitmap(picture, New Drawing.Rectangle(0, 0, control.Width, control.Height))
                    picture.Save(words(1), Drawing.Imaging.ImageFormat.Png)
                End Using
            Case "drag"
                Dim target As Object = Resolve(top, words(0))
                Dim origin As Drawing.Point
                If TypeOf target Is ToolStripItem Then
                    origin = CType(target, ToolStripItem).Owner.PointToScreen(CType(target, ToolStripItem).Bounds.Location)
                Else
                    origin = CType(target, Control).PointToScreen(Drawing.Point.Empty)
                End If
                Dim x1 As Integer = origin.X + CInt(words(1)), y1 As Integer = origin.Y + CInt(words(2))
                Dim x2 As Integer = origin.X + CInt(words(3)), y2 As Integer = origin.Y + CInt(words(4))
                Dim held As String = If(words.Length > 6, words(6), "")
                'A drag pauses after the press and before the release, so the program takes both ends.
                Dim pause As String = If(x1 = x2 AndAlso y1 = y2, "", "sleep 0.2 ")
                Dim script As New Text.StringBuilder(String.Format("mousemove --sync {0} {1} sleep 0.2 ", x1, y1))
                If held > "" Then script.Append("keydown " & held & " ")
                script.Append("mousedown 1 " & pause)
                For i As Integer = 1 To 10
                    script.AppendFormat(Globalization.CultureInfo.InvariantCulture, "sleep {0} mousemove {1} {2} ", CInt(words(5)) / 10000,
                                        x1 + (x2 - x1) * i \ 10, y1 + (y2 - y1) * i \ 10)
                Next
                script.Append(pause & "mouseup 1" & If(held > "", " keyup " & held, ""))
                'The step pumps messages until xdotool ends, so the program handles the drag within it.
                Using xdotool As Process = Process.Start(New ProcessStartInfo("xdotool", script.ToString) With {.UseShellExecute = False})
                    Do Until xdotool.HasExited
                        Application.DoEvents()
                    Loop
                End Using
            Case "wait"
                Dim watch As Stopwatch = Stopwatch.StartNew
                Do While watch.ElapsedMilliseconds < CInt(rest)
                    Application.DoEvents()
                Loop
            Case "close"
                top.Close()
        End Select
    End Sub

    Private Const AllMembers As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic

    Private Function ModuleType(ByVal name As String) As Type
        Return GetType(RenneVan.FrmMain).Assembly.GetType("RenneVan." & name)
    End Function

    Private Function ToType(ByVal value As String, ByVal target As Type) As Object
        If target.IsEnum Then Return [Enum].Parse(target, value)
        Return Convert.ChangeType(value, target, Globalization.CultureInfo.InvariantCulture)
    End Function

    'A property or field of the object by name (a form's controls are fields; WithEvents ones are properties).
    Private Function FindMember(ByVal owner As Object, ByVal name As String) As MemberInfo
        Dim owner_type As Type = If(TypeOf owner Is Type, CType(owner, Type), owner.GetType)
        Dim flags As BindingFlags = AllMembers Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase
        Return If(CType(owner_type.GetProperty(name, flags, Nothing, Nothing, Type.EmptyTypes, Nothing), MemberInfo), owner_type.GetField(name, flags))
    End Function

    'The object at the path: from the form, or from a global of the program's modules.
    Private Function Resolve(ByVal top As Form, ByVal path As String) As Object
        Dim current As Object = top
        If path = "" Then Return current
        Dim parts() As String = path.Split("."c)
        Dim first As Integer = 0
        If parts(0) = "Form" Then
            first = 1
        ElseIf FindMember(top, parts(0)) Is Nothing Then
            current = ModuleType("Declare_Module")
        End If
        For i As Integer = first To parts.Length - 1
            Dim part As String = parts(i)
            If part.EndsWith(")") Then
                Dim name As String = part.Substring(0, part.IndexOf("("c))
                Dim argument As String = part.Substring(part.IndexOf("("c) + 1).TrimEnd(")"c)
                Dim method As MethodInfo = Array.Find(current.GetType.GetMethods, Function(m) m.Name = name AndAlso m.GetParameters.Length = 1)
                current = method.Invoke(current, New Object() {ToType(argument, method.GetParameters(0).ParameterType)})
            Else
                Dim member As MemberInfo = FindMember(current, part)
                Dim instance As Object = If(TypeOf current Is Type, Nothing, current)
                current = If(TypeOf member Is PropertyInfo, CType(member, PropertyInfo).GetValue(instance), CType(member, FieldInfo).GetValue(instance))
            End If
        Next
        Return current
    End Function

End Module
