Public Module AppGlobal
    ''' <summary>Resets the site's profile properties; the caller saves.</summary>
    Public Sub ClearWebsiteProfileProperties(ByVal profile As ProfileCommon)
        profile.CartID = 0
        profile.SubmissionID = 0
    End Sub
End Module
