Namespace MinoLix.Web
    ''' <summary>The site's profile, named as the profile's inherits type in Web.config.</summary>
    Public Class ProfileCommon
        Inherits System.Web.Profile.ProfileBase

        ''' <summary>
        ''' ProfileBase holds this under the name CartID, which is the Name the profile provider
        ''' saves it as. ClearWebsiteProfileProperties sets this and SubmissionID to 0 before the
        ''' caller saves.
        ''' </summary>
        Public Property CartID As Integer
            Get
                Return CInt(GetPropertyValue("CartID"))
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue("CartID", value)
            End Set
        End Property

        Public Property SubmissionID As Integer
            Get
                Return CInt(GetPropertyValue("SubmissionID"))
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue("SubmissionID", value)
            End Set
        End Property
    End Class
End Namespace
