Namespace Global.CommunityScripts

    ''' <summary>
    ''' One entry of a news or script feed.
    ''' </summary>
    Public Class Post
        Public Property Title As String = ""
        Public Property Body As String = ""
        Public Property Url As String = ""
        Public Property [Date] As DateTime
    End Class

    ''' <summary>
    ''' A feed entry from the script gallery: a post that also carries the script, its author,
    ''' where it was found and the attachment that holds the download address.
    ''' </summary>
    Public Class msPost
        Inherits Post

        Public Property Script As String
        Public Property AuthorName As String = ""
        Public Property Provider As SearchProvider
        Public Property Attachment As CommunityServer.WebServices.Common.Attachment
    End Class

    ''' <summary>
    ''' Where a post was found.
    ''' </summary>
    Public Enum SearchProvider
        Gallery
    End Enum

    ''' <summary>
    ''' Errors of the community client are not shown; they are handed to whoever listens here.
    ''' </summary>
    Public Class ErrorLog
        Public Shared Event LogError(ByVal errortext As String)

        Friend Shared Sub WriteError(ByVal errortext As String)
            RaiseEvent LogError(errortext)
        End Sub
    End Class

End Namespace

Namespace Global.CommunityServer.WebServices.Common

    ''' <summary>
    ''' The file attached to a gallery post; Endpoint is the address it is downloaded from.
    ''' </summary>
    Public Class Attachment
        Public Property Endpoint As String = ""
    End Class

End Namespace
