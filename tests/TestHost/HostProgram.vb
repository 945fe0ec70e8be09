Imports System.Reflection

''' <summary>
''' Test host: sets the PDF module's unlock flag (which only tests may set), then starts the program
''' through its own entry point with this process's Name=Value arguments, as the parent starts it.
''' Arguments of its own, which the program passes over:
'''   TestLog=file    every message box (caption and text) and every "log" step is appended to it;
'''   TestSteps=a|b   steps run one at a time once [Sub Startup] Completed=1 is in the results file:
'''     click Name            PerformClick on a control or tool strip item of the newest form
'''     set Name.Prop=Value   sets a property (Text, SelectedIndex, Checked ...) by reflection
'''     log Name.Prop         appends "Name.Prop=value" ("Form.Text" reads the form itself)
'''     answer Yes            the answer for the next message box (default: its first button)
'''     file Path             types Path into the open file dialog and opens it
'''     call Name arg ...     calls a Module1 procedure or a form's method with text arguments
'''     close                 closes the newest form
''' A step that opens a modal form lets the next steps act on that form while it is open.
''' </summary>
Public Module HostProgram

    Private PRV_Log As String = ""
    Private PRV_Results As String = ""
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
            PRV_Started = File.Exists(PRV_Results) AndAlso New RenneVan.IniFile(PRV_Results).GetInteger("Sub Startup", "Completed", 0) = 1
            If Not PRV_Started Then Exit Sub
        End If
        'While a step is still running, only a form that it opened lets the next step go.
        If PRV_FormsAtStep.Count > 0 AndAlso Application.OpenForms.Count <= PRV_FormsAtStep.Peek Then Exit Sub
        Dim a_step As String = PRV_Steps.Dequeue
        PRV_FormsAtStep.Push(Application.OpenForms.Count)
        Try
            RunStep(a_step, top)
        Catch ex As Exception
            Log("STEPERROR|" & a_step & "|" & If(ex.InnerException, ex).ToString)
        End Try
        PRV_FormsAtStep.Pop()
    End Sub

    Private Sub RunStep(ByVal a_step As String, ByVal top As Form)
        Dim verb As String = a_step.Split(" "c)(0).ToLowerInvariant
        Dim rest As String = a_step.Substring(verb.Length).Trim
        Select Case verb
            Case "click"
                Dim target As Object = FindMember(top, rest)
                If TypeOf target Is ToolStripItem Then CType(target, ToolStripItem).PerformClick() Else CType(target, Button).PerformClick()
            Case "set"
                Dim name_prop() As String = rest.Substring(0, rest.IndexOf("="c)).Split("."c)
                Dim target As Object = If(name_prop(0) = "Form", top, FindMember(top, name_prop(0)))
                Dim prop As PropertyInfo = target.GetType.GetProperty(name_prop(1))
                prop.SetValue(target, Convert.ChangeType(rest.Substring(rest.IndexOf("="c) + 1), prop.PropertyType, Globalization.CultureInfo.InvariantCulture))
            Case "log"
                Dim name_prop() As String = rest.Split("."c)
                Dim target As Object = If(name_prop(0) = "Form", top, FindMember(top, name_prop(0)))
                Log(rest & "=" & CStr(target.GetType.GetProperty(name_prop(1)).GetValue(target)))
            Case "answer"
                PRV_Answers.Enqueue(rest)
            Case "file"
                Dim dialog As FileDialog = CType(top.GetType.GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(top), FileDialog)
                CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog), ComboBox).Text = rest
                CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog), Button).PerformClick()
            Case "call"
                Dim parts() As String = rest.Split(" "c)
                Dim method As MethodInfo = top.GetType.GetMethod(parts(0), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                Dim target As Object = top
                If method Is Nothing Then
                    method = GetType(RenneVan.FrmMain).Assembly.GetType("RenneVan.Module1").GetMethod(parts(0))
                    target = Nothing
                End If
                Dim values As New List(Of Object)
                Dim params() As ParameterInfo = method.GetParameters
                For i As Integer = 0 To params.Length - 1
                    Dim param_type As Type = If(params(i).ParameterType.IsByRef, params(i).ParameterType.GetElementType, params(i).ParameterType)
                    If i + 1 < parts.Length Then
                        values.Add(Convert.ChangeType(parts(i + 1), param_type, Globalization.CultureInfo.InvariantCulture))
                    Else
                        values.Add(If(params(i).HasDefaultValue, params(i).DefaultValue, Nothing))
                    End If
                Next
                method.Invoke(target, values.ToArray)
            Case "close"
                top.Close()
        End Select
    End Sub

    'A control or tool strip item of the form, by its field name.
    Private Function FindMember(ByVal owner As Form, ByVal name As String) As Object
        Dim field As FieldInfo = owner.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If field Is Nothing Then field = owner.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return field.GetValue(owner)
    End Function

End Module
