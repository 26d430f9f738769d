Public Class AutoRunMacroForm

    Private ListDescriptions As List(Of String) = New List(Of String)
    Private ListIndex As List(Of Integer) = New List(Of Integer)

    Public Property FormLocationValue As Point

    Public Property AutorumMacro As String

    Public Sub New()
        InitializeComponent()
        ' LanguageChanged is a shared event, so it keeps a reference to this form. Form_Disposed
        ' removes the handler again; without that, a language change after closing would still
        ' call ml_UpdateControls on the disposed form.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
    ''' <summary>
    ''' Set position and size, load the lists and the existing commands
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadFormValues()
        Me.Location = FormLocationValue

        ' Set last size
        Me.Size = My.Settings.AutoRunFormSize
        With My.Settings
            ' Populate the ListBox with groups of functions 
            BulkQuotesXLManager.LoadListBox(ListBoxCategory, BulkQuotesXLManager.ReturnAllGroips, .ListBoxCategory)
            ' Setting SelectedIndex on an empty ListBox throws ArgumentOutOfRangeException. The
            ' functions list is only filled once a category is selected.
            If ListBoxFunctions.Items.Count > 0 Then
                ' Select the first function 
                ListBoxFunctions.SelectedIndex = .SelectedIndexFunction
            End If
            ' Update the view
            RichTextBoxDescription.Update()
            ' Load the existing commands 
            LoadListExistingCommands()
            ' controls enable status 
            ButtonStatus()
        End With
    End Sub
    ''' <summary>
    ''' Load and configure a ListBox with all macro function to execute at the workbook opening 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadListExistingCommands()
        Try
            ' Command String of one macro function 
            Dim MacroFunction As String = Nothing
            ' Load the existing commands 
            If AutorumMacro.Length > 0 Then
                For Each selectedMacroCommand As String In AutorumMacro.Split(";"c)
                    ' Convert the code name of the macro function into the name of the function
                    MacroFunction = FunctionName(selectedMacroCommand)
                    ' Add the command to the ListBox 
                    If MacroFunction IsNot Nothing Then
                        ListBoxMacroFunctions.Items.Add(MacroFunction)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Save the last control size
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AutoRunMacroForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Save the menu size 
        With My.Settings
            ' The size is stored on every close, whether or not the list was saved, and is
            ' restored by LoadFormValues.
            .AutoRunFormSize = Me.Size
        End With
    End Sub
    ''' <summary>
    ''' Load the form values when the form is shown
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AutoRunMacroForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        With My.Settings
            ' The form values load on Shown rather than Load, so the saved location and size are
            ' applied after the form first appears.
            LoadFormValues()
        End With
    End Sub
    ''' <summary>
    ''' Update the view of control of LoadListBoxFunctions
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadListBoxFunctions(sender As Object, e As EventArgs) Handles ListBoxCategory.SelectedIndexChanged
        ' The category's list position is passed as a TypeFunctions value, so the category order
        ' must match the enum values. -1 means no function is preselected.
        Me.LoadListFunctions(ListBoxCategory.SelectedIndex, -1, ListBoxCategory.Text)
    End Sub
    ''' <summary>
    ''' Load the functions of a group into the functions ListBox
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadListFunctions(ByRef FunctionsType As velranoEnums.TypeFunctions, ByVal FunctionIndex As Integer, ByVal GroupName As String)
        BulkQuotesXLManager.LoadListFunction(ListDescriptions, ListIndex, ListBoxFunctions, RichTextBoxDescription, FunctionsType, FunctionIndex, GroupName, Nothing)
    End Sub

    Private Sub ListBoxFunctions_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxFunctions.DoubleClick
        AddSelectedFunction()
    End Sub
    ''' <summary>
    ''' Double click
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddSelectedFunction()
        Dim SelectedValue As String = ListBoxFunctions.SelectedItem
        ' The same function can be added more than once; with no function selected nothing is added.
        If SelectedValue IsNot Nothing Then ListBoxMacroFunctions.Items.Add(SelectedValue)
        ButtonStatus()
    End Sub
    ''' <summary>
    ''' Enable/Disable the left and left all button
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ButtonStatus()
        Dim EnableRightAndLeftButton As Boolean
        ' Only the remove buttons depend on the list having items; the add buttons stay enabled.
        EnableRightAndLeftButton = Me.ListBoxMacroFunctions.Items.Count <> 0
        Me.ButtonLeft.Enabled = EnableRightAndLeftButton
        Me.ButtonLeftAll.Enabled = EnableRightAndLeftButton
    End Sub
    ''' <summary>
    ''' Remove one item from the listBoxMacroFunction
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveValue()
        Dim ElementRemoved As String
        ' Check what is selected
        With ListBoxMacroFunctions
            If .SelectedIndex > -1 Then
                ElementRemoved = .Items(.SelectedIndex).ToString()
                ' Remove by value deletes the first equal entry. With duplicates this leaves the
                ' same contents as removing the selected one.
                .Items.Remove(ElementRemoved)
            End If
        End With
        ButtonStatus()
    End Sub

    Private Sub ButtonLeft_Click(sender As Object, e As EventArgs) Handles ButtonLeft.Click
        RemoveValue()
    End Sub

    Private Sub ButtonRight_Click(sender As Object, e As EventArgs) Handles ButtonRight.Click
        AddSelectedFunction()
    End Sub

    Private Sub ListBoxMacroFunctions_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxMacroFunctions.DoubleClick
        RemoveValue()
    End Sub
    ''' <summary>
    ''' RemoveALL listBoxMacroFunctionsElement
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ButtonLeftAll_Click(sender As Object, e As EventArgs) Handles ButtonLeftAll.Click
        With Me.ListBoxMacroFunctions
            .Items.Clear()
        End With
        ButtonStatus()
    End Sub
    ''' <summary>
    ''' Show the description of the selected function
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ListBoxFunctions_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ListBoxFunctions.SelectedIndexChanged
        If ListBoxFunctions.SelectedIndex > -1 Then
            ' ListDescriptions is indexed by the list box position, so it must hold one description
            ' per item in the same order.
            RichTextBoxDescription.Text = ListDescriptions(Me.ListBoxFunctions.SelectedIndex)
            ButtonStatus()
        End If
    End Sub
    ''' <summary>
    ''' Copy all element of listBoxFunction in listBoxMacroFunction
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ButtonRightAll_Click(sender As Object, e As EventArgs) Handles ButtonRightAll.Click
        Dim ListFunction As String
        With Me.ListBoxFunctions
            For Each ListFunction In .Items
                Me.ListBoxMacroFunctions.Items.Add(ListFunction)
            Next
        End With
        ButtonStatus()
    End Sub

    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        ' AutorumMacro only changes here. Closing the form any other way keeps the value it was
        ' opened with.
        AutorumMacro = ReturnMacroString()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Make the macro command string 
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ReturnMacroString() As String
        Dim ReturnString As String = Nothing
        Try
            Dim MacroString As String = String.Empty
            Dim TotalAutoRunMacro As Integer = 0
            Dim MacroFunctionCode As String = Nothing

            ' Write the macro function name
            With Me.ListBoxMacroFunctions
                ' Items with no matching code are dropped from the saved string. Each code is
                ' followed by ";", for example "A;B;", and the last one is trimmed below to give
                ' "A;B".
                For Each MacroFunction As String In .Items
                    MacroFunctionCode = GetFunctionCodeName(MacroFunction)
                    If MacroFunctionCode IsNot Nothing Then
                        MacroString = MacroString & MacroFunctionCode & ";"
                    End If
                Next
            End With
            ' Remove the semicolon 
            TotalAutoRunMacro = MacroString.Length
            If TotalAutoRunMacro > 0 Then
                MacroString = Mid(MacroString, 1, TotalAutoRunMacro - 1)
            End If
            ReturnString = MacroString
        Catch ex As Exception
        End Try
        Return ReturnString
    End Function
    ''' <summary>
    ''' Return the code name of a macro function
    ''' </summary>
    ''' <param name="FunctionNameSource"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFunctionCodeName(ByRef FunctionNameSource As Object) As String
        Dim ReturnString As String = Nothing
        Try
            Dim i As Integer = 0
            ' ArrayFunctions and ArrayFunctionsCodeName are read as parallel arrays: the name at
            ' index i belongs to the code at index i. The comparison ignores case, and the first
            ' match wins.
            For Each FunctionName As String In BulkQuotesXLManager.ArrayFunctions
                If StrComp(FunctionNameSource, FunctionName, vbTextCompare) = 0 Then
                    ReturnString = BulkQuotesXLManager.ArrayFunctionsCodeName(i)
                    Exit For
                End If
                i = i + 1
            Next
        Catch ex As Exception
        End Try
        Return ReturnString
    End Function
    ''' <summary>
    ''' Return the function name from the function code name
    ''' </summary>
    ''' <param name="FunctionNameSource"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FunctionName(ByRef FunctionNameSource As Object) As String
        Dim ReturnString As String = Nothing
        Try
            Dim i As Integer = 0
            ' This is the reverse of GetFunctionCodeName and relies on the same index pairing
            ' between the two arrays.
            For Each FunctionNameCode As String In BulkQuotesXLManager.ArrayFunctionsCodeName
                If StrComp(FunctionNameSource, FunctionNameCode, vbTextCompare) = 0 Then
                    ReturnString = BulkQuotesXLManager.ArrayFunctions(i)
                    Exit For
                End If
                i = i + 1
            Next
        Catch ex As Exception
        End Try
        Return ReturnString
    End Function
    ''' <summary>
    ''' Update the control on the form
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub ml_UpdateControls()
        ButtonSave.Text = MyML.Manager(6, "Q180")
        LabelCategory.Text = MyML.Manager(2, "Q161")
        LabelDescription.Text = MyML.Manager(4, "Q164")
        LabelFunction.Text = MyML.Manager(3, "Q163")
        RichTextBoxDescription.Text = MyML.Manager(5, "Q165")
    End Sub
    Private Sub Form_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

End Class
