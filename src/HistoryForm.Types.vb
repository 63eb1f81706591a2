Partial Public Class HistoryForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Being a structure, assigning it copies the fields, but the copy shares the RecentLines
    ''' and Names arrays.
    ''' </summary>
    Private Structure DownloadOptions
        Public ParseStep As Integer
        Public RecentLines As String()
        Public IsOpeningHistory As Boolean
        Public IsSaveRunning As Boolean
        Public SourceUri As Uri
        Public Names As String()
        Public OutputFileName As String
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
