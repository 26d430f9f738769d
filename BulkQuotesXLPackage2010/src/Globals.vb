''' <summary>
''' The add-in's globals, as the VSTO runtime supplies them: the factory the ribbon is built from.
''' </summary>
Public NotInheritable Class Globals
    Public Shared ReadOnly Property Factory As New Microsoft.Office.Tools.Excel.ApplicationFactory
End Class
