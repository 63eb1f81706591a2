Partial Public Class HistoryForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Being a structure, assigning it copies the fields, but the copy shares the Tags and Names
    ''' arrays.
    ''' </summary>
    Private Structure DownloadOptions
        Public Priority As Integer
        Public Tags As String()
        Public IsEnabled As Boolean
        Public IsHidden As Boolean
        Public SourceUri As Uri
        Public Names As String()
        Public Title As String
        Public IsRequired As Boolean
        Public IsLocked As Boolean
    End Structure

    ''' <summary>
    ''' A copied record still shares its Keys and Values arrays.
    ''' </summary>
    Private Structure OrderRecord
        Public OrderDate As DateTime
        Public Total As Integer
        Public Keys As String()
        Public Values As String()
    End Structure

End Class
