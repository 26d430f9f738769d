''' <summary>
''' The add-in's entry point, loaded by the host with the VSTO runtime. Its startup hands the host's
''' Excel Application to the library, which every command reads through MyExcelProperties.MyExcel.
''' </summary>
Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Friend ReadOnly Property Application() As Microsoft.Office.Interop.Excel.Application
        Get
            Return CType(HostApplication, Microsoft.Office.Interop.Excel.Application)
        End Get
    End Property

    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup
        MyExcel = Me.Application
    End Sub
End Class
