''' <summary>
''' Shows the rows of a two-dimensional ticker array in a grid, lets the user pick some of them, and
''' starts a download or macro run on only those rows. The array is set through MasValues before the
''' form is shown. The Shown handler restores the form's size and position and fills the grid, and
''' FormClosing saves them back. The array's first row is not displayed, and the first displayed row
''' is highlighted and kept from being the current cell. Either run button copies the selected rows
''' into a new zero-based array, once the copy passes ModificationMas, and hands it to a modal
''' DownloadForm.
''' </summary>
Public Class SelectiveDownloadForm
    ''' <summary>
    ''' Holds a two-dimensional array whose first row is skipped; FillDataGrid and GetMasRun both
    ''' index it with that layout.
    ''' </summary>
    Public Property MasValues

    Public Sub New()
        InitializeComponent()
        ' Paired with the RemoveHandler in the Disposed handler, so the shared event stops calling
        ' into this form once it is disposed.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub SelectiveDownloadForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Call SaveFormSettings()
    End Sub

    Private Sub SelectiveDownloadForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call LoadFormSettings()
    End Sub
    ''' <summary>
    ''' Runs on Shown, so the grid is built from whatever MasValues holds at that moment; an
    ''' exception in any step skips the remaining steps without a message.
    ''' </summary>
    Private Sub LoadFormSettings()
        Try
            With My.Settings
                Me.Location = .SelectiveDownloadFormPostion
                Me.Size = .SelectiveDownloadFormSize

                Call FillDataGrid()
                Call SettingEnabledButton()
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SaveFormSettings()

        With My.Settings
            .SelectiveDownloadFormSize = Me.Size
            .SelectiveDownloadFormPostion = Me.Location
            .Save()
        End With

    End Sub

    Private Sub SettingEnabledButton()

        Dim isEnabled As Boolean = False
        If DataGridTicker.SelectedRows.Count > 0 Then isEnabled = True

        ButtonRun.Enabled = isEnabled
        ButtonRunOnlyMacros.Enabled = isEnabled
    End Sub
    ''' <summary>
    ''' Array column j goes to grid column j - 1, so with a first column index of 1 the grid is
    ''' filled from column 0; the second and third array columns are written as dd.MM.yyyy dates.
    ''' </summary>
    Private Sub FillDataGrid()

        Try
            With Me.DataGridTicker
                .Rows.Clear()
                For i As Integer = LBound(MasValues) + 1 To UBound(MasValues)
                    .Rows.Add()
                    For j As Integer = LBound(MasValues, 2) To UBound(MasValues, 2)

                        If LBound(MasValues, 2) + 1 <= j And j <= LBound(MasValues, 2) + 2 Then
                            .Item(j - 1, .RowCount - 1).Value = Format(MasValues(i, j), "dd.MM.yyyy")
                        Else
                            .Item(j - 1, .RowCount - 1).Value = MasValues(i, j)
                        End If

                    Next j
                Next i
                ' The first grid row comes from the array row right after the skipped one; it is
                ' highlighted, and the cell click handler keeps the cursor off it.
                .Rows(0).DefaultCellStyle.BackColor = Color.GreenYellow
                If .RowCount > 1 Then
                    .CurrentCell = .Rows(1).Cells(0)
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, BulkQuotesXLManager.TitleProject)
        End Try

    End Sub

    Private Sub DataGridTicker_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridTicker.CellClick
        With DataGridTicker
            ' Clicking the highlighted first row, or a column header (row index -1), moves the
            ' current cell to the second row when there is one.
            If .RowCount > 1 AndAlso e.RowIndex < 1 Then
                .CurrentCell = .Rows(1).Cells(0)
            End If
        End With
    End Sub
    Private Sub ShowSelectedRowCount()

        With DataGridTicker
            ' The total subtracts one so the highlighted first row is not counted.
            LabelSelected.Text = ml_string(171, "") & .SelectedRows.Count.ToString() & ml_string(170, "") & (.RowCount - 1).ToString()
        End With
        Call SettingEnabledButton()

    End Sub

    Private Sub DataGridTicker_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridTicker.SelectionChanged
        Call ShowSelectedRowCount()
    End Sub

    Private Sub ButtonRun_Click(sender As Object, e As EventArgs) Handles ButtonRun.Click
        Call OpenFormDownload(velranoEnums.ProcessExecute.ExecuteDownloadAndRunMacro)
    End Sub

    Private Sub ButtonRunOnlyMacros_Click(sender As Object, e As EventArgs) Handles ButtonRunOnlyMacros.Click
        Call OpenFormDownload(velranoEnums.ProcessExecute.ExecuteRunMacro)
    End Sub

    Private Sub OpenFormDownload(ByVal typeRun As velranoEnums.ProcessExecute)
        Dim masRun(,) As Object = Me.GetMasRun()

        If masRun Is Nothing Then
            MsgBox(BulkQuotesXLManager.TextErrorSelectiveDownload, MsgBoxStyle.Critical, "")
        Else
            With New DownloadForm
                .MasRun = masRun
                .MethodProcessExecute = typeRun
                .DecimalPlaceFormat = My.Settings.BulkQuotesDecimalPlaces
                .typeViewOptions = CType(My.Settings.ComboBoxViewOptions, velranoEnums.TypeViewOptions)
                .ShowDialog()
                ' ShowDialog blocks until the download form closes, so it is disposed only after
                ' its work ends.
                .Dispose()
            End With
        End If

    End Sub
    ''' <summary>
    ''' Returns Nothing if ModificationMas rejects the copy or any step throws, and OpenFormDownload
    ''' then shows an error message.
    ''' </summary>
    Private Function GetMasRun()
        Dim masRun

        Try
            ' ModificationMas works on a copy of the array, so changes to its slots do not reach
            ' MasValues or the grid.
            Dim masVal As Object(,) = MasValues.Clone()
            If cSheetExcelBulkQuotes.ModificationMas(masVal) Then
                With DataGridTicker
                    Dim countSelectRow As Integer = .SelectedRows.Count
                    Dim res(countSelectRow - 1, UBound(MasValues, 2) - LBound(MasValues, 2)) As Object
                    Dim k As Integer = 0
                    For row As Integer = 0 To .SelectedRows.Count - 1
                        Dim ind As Integer = .SelectedRows(row).Index
                        ' Grid row ind maps to array row ind + 2, matching FillDataGrid for an
                        ' array that starts at index 1: grid row 0 is array row 2, and grid row 3
                        ' is array row 5.
                        Dim i As Integer = ind + 2
                        For j As Integer = LBound(masVal, 2) To UBound(masVal, 2)
                            ' Result rows are numbered from 0 in SelectedRows order, and result
                            ' columns are shifted down by one so they also start at 0.
                            res(k, j - 1) = masVal(i, j)
                        Next j
                        k += 1
                    Next row
                    masRun = res
                End With
            End If
        Catch ex As Exception

        End Try
        Return masRun

    End Function


    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(45, "")
        Me.ButtonRun.Text = ml_string(56, "")
        Me.ButtonRunOnlyMacros.Text = ml_string(57, "")
        Me.Column1.HeaderText = ml_string(46, "")
        Column10.HeaderText = ml_string(54, "")
        Column11.HeaderText = ml_string(55, "")
        Column2.HeaderText = ml_string(47, "")
        Column3.HeaderText = ml_string(48, "")
        Column4.HeaderText = ml_string(49, "")
        Column5.HeaderText = ml_string(50, "")
        Column6.HeaderText = ml_string(51, "")
        Column7.HeaderText = ml_string(52, "")
        Column8.HeaderText = ml_string(53, "")
        Column9.HeaderText = ml_string(9, "")
        LabelSelected.Text = ml_string(58, "")
    End Sub

    Private Sub SelectiveDownloadForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
