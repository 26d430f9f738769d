''' <summary>
''' Holds one Excel Application object in a shared field, so every caller reading MyExcel gets the
''' last instance assigned, and Nothing before any assignment.
''' </summary>
Public Class MyExcelProperties
    Private Shared excelApplication As Microsoft.Office.Interop.Excel.Application
    Public Shared Property MyExcel() As Microsoft.Office.Interop.Excel.Application
        Get
            Return excelApplication
        End Get
        Set(ByVal value As Microsoft.Office.Interop.Excel.Application)
            excelApplication = value
        End Set
    End Property
End Class
