' Stand-in for the host: plays Excel and the VSTO loader, and no more. It creates the Excel
' stand-in's Application with one workbook, runs ThisAddIn's startup as VSTO would, creates the
' ribbon and raises its Load, and shows the ribbon's visible controls next to the active
' workbook's sheets as an editable grid.

Namespace Host
    Public Class HostProgram
        Inherits Form

        Private ReadOnly _excel As Excel.Application
        Private ReadOnly _ribbon As BulkQuotesXLPackage2010.BulkQuotesXLPackageRibbon
        Private ReadOnly _bar As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        Private ReadOnly _sheets As New TabControl With {.Dock = DockStyle.Bottom, .Height = 24}
        Private ReadOnly _grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
        Private _filling As Boolean

        ''' <summary>Loads the add-in as the VSTO runtime does: startup first, then the ribbon and its Load.</summary>
        Public Shared Function LoadAddIn(ByVal excelApp As Excel.Application) As BulkQuotesXLPackage2010.BulkQuotesXLPackageRibbon
            Dim addIn As New BulkQuotesXLPackage2010.ThisAddIn With {.HostApplication = excelApp}
            addIn.OnStartup()
            Dim ribbon As New BulkQuotesXLPackage2010.BulkQuotesXLPackageRibbon()
            ribbon.OnLoad()
            Return ribbon
        End Function

        Public Sub New()
            _excel = New Excel.Application()
            _excel.Workbooks.Add()
            _ribbon = LoadAddIn(_excel)
            Width = 1000 : Height = 650
            Controls.Add(_grid) : Controls.Add(_sheets) : Controls.Add(_bar)
            For Each tab As RibbonTab In _ribbon.Tabs
                For Each group As RibbonGroup In tab.Groups
                    _bar.Items.Add(New ToolStripLabel(group.Label) With {.Font = New Drawing.Font(Font, Drawing.FontStyle.Bold)})
                    For Each control In group.Items
                        Dim item = ToolItem(control)
                        If item IsNot Nothing Then _bar.Items.Add(item)
                    Next
                Next
            Next
            AddHandler _sheets.SelectedIndexChanged, Sub() ShowSheet()
            AddHandler _grid.CellValueChanged, AddressOf CellEdited
            ShowWorkbook()
        End Sub

        ' A visible button becomes a tool button, a menu a drop-down button; both raise the real Click.
        Private Function ToolItem(ByVal control As Object) As ToolStripItem
            ' Only buttons and menus are shown, so other ribbon controls such as toggle buttons,
            ' check boxes or drop-downs are left out, unlike Excel's ribbon, which shows them.
            If Not control.Visible Then Return Nothing
            If TypeOf control Is RibbonButton Then
                Dim button As RibbonButton = control
                Return New ToolStripButton(button.Label, Nothing, Sub()
                                                                     button.PerformClick()
                                                                     ShowWorkbook()
                                                                 End Sub)
            ElseIf TypeOf control Is RibbonMenu Then
                Dim menu As New ToolStripDropDownButton(CStr(control.Label))
                For Each child In control.Items
                    Dim item = ToolItem(child)
                    If item IsNot Nothing Then menu.DropDownItems.Add(item)
                Next
                Return menu
            End If
            Return Nothing
        End Function

        Private Sub ShowWorkbook()
            Dim book = _excel.ActiveWorkbook
            Text = book.Name & " - Excel (host stand-in) - BulkQuotesXL"
            Dim active As String = book.ActiveSheet.Name
            _sheets.TabPages.Clear()
            For Each sheet As Excel.Worksheet In book.Worksheets
                _sheets.TabPages.Add(sheet.Name, sheet.Name)
            Next
            _sheets.SelectedIndex = _sheets.TabPages.IndexOfKey(active)
            ShowSheet()
        End Sub

        Private Function CurrentSheet() As Excel.Worksheet
            If _sheets.SelectedTab Is Nothing Then Return Nothing
            Return _excel.ActiveWorkbook.Worksheets(_sheets.SelectedTab.Name)
        End Function

        Private Sub ShowSheet()
            Dim sheet = CurrentSheet()
            If sheet Is Nothing Then Exit Sub
            sheet.Activate()
            Dim used = sheet.UsedRange
            Dim rows = Math.Max(40, used.Row + used.Rows.Count + 5)
            Dim cols = Math.Max(15, used.Column + used.Columns.Count + 2)
            _filling = True
            _grid.Columns.Clear()
            For c = 1 To cols
                _grid.Columns.Add("C" & c, ColumnName(c))
            Next
            _grid.Rows.Add(rows)
            For r = 1 To rows
                _grid.Rows(r - 1).HeaderCell.Value = r.ToString()
                For c = 1 To cols
                    _grid.Rows(r - 1).Cells(c - 1).Value = sheet.Cells(r, c).Value
                Next
            Next
            _grid.RowHeadersWidth = 60
            _filling = False
        End Sub

        Private Sub CellEdited(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If _filling OrElse e.RowIndex < 0 Then Exit Sub
            ' The grid hands back typed text as a string and it is stored as text, unlike Excel,
            ' which turns an entry such as 12 into a number.
            CurrentSheet().Cells(e.RowIndex + 1, e.ColumnIndex + 1).Value = _grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        End Sub

        Private Shared Function ColumnName(ByVal column As Integer) As String
            Dim name = ""
            Do While column > 0
                name = Chr(65 + (column - 1) Mod 26) & name
                column = (column - 1) \ 26
            Loop
            Return name
        End Function

        <STAThread()> _
        Public Shared Sub Main()
            Application.EnableVisualStyles()
            Application.Run(New HostProgram())
        End Sub
    End Class
End Namespace
