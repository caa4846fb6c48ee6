Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class ThisAddIn
End Class
