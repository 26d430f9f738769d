
''' <summary>
''' Plays the person in front of the host: a fresh Excel stand-in as the add-in's application, and
''' message boxes and dialogs answered while an action runs.
''' </summary>
Public NotInheritable Class Ui
    ''' <summary>The library's My.Settings.</summary>
    Friend Shared ReadOnly Property Settings As BulkQuotesXLLibrary.My.MySettings
        Get
            Return BulkQuotesXLLibrary.My.MySettings.Default
        End Get
    End Property

    Public Shared Function NewExcel() As Excel.Application
        Dim app As New Excel.Application()
        app.Workbooks.Add()
        MyExcelProperties.MyExcel = app
        Return app
    End Function

    ''' <summary>
    ''' Runs the action on this thread. Each message box that opens meanwhile is answered with the
    ''' reply and its text is kept, in order; any other modal form is handed to onDialog.
    ''' </summary>
    Public Shared Function Run(action As Action, Optional reply As DialogResult = DialogResult.OK,
                               Optional onDialog As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Using timer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Not form.Modal OrElse seen.Contains(form) Then Continue For
                        If form.GetType().Name = "MessageBoxForm" Then
                            seen.Add(form)
                            texts.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
                            form.DialogResult = reply
                        ElseIf onDialog IsNot Nothing Then
                            seen.Add(form)
                            onDialog(form)
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>Calls a private member, as the tests reach the steps behind the licence check.</summary>
    Public Shared Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Dim type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Dim method = type.GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static).
            First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
        Return method.Invoke(If(TypeOf target Is Type, Nothing, target), args)
    End Function
End Class
