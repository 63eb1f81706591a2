''' <summary>
''' The form's link to the browser page. The form creates it at load and nothing else calls it
''' yet.
''' </summary>
Public Class HistoryStore

    Public Sub New(ByVal owner As HistoryForm)
    End Sub

End Class
