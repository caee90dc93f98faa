Namespace AutoprovLibs.Sandbox.WelbevioProvisioing
    ''' <summary>
    ''' Parses the query string of the current request. Parse errors are collected in Exceptions,
    ''' never thrown.
    ''' </summary>
    Public Class QueryString
        ''' <summary>
        ''' The numbers are shown in the handler's error text as "Error [n]" beside the enum name,
        ''' so changing them changes that output.
        ''' </summary>
        Public Enum ExceptionCode
            ProfileMissing = 1
            ProfileUnknown = 2
        End Enum
        ''' <summary>
        ''' Holds one parse error. The code is kept as an Integer, so a caller uses Enum.GetName to
        ''' turn it back into a name.
        ''' </summary>
        Public Class qsException
            Public exCode As Integer
            Public exMessage As String
            Public Sub New(Code As ExceptionCode, Message As String)
                exCode = Code
                exMessage = Message
            End Sub
        End Class
        Public Class qsParams
            Public Property Profile As String
        End Class

        ''' <summary>
        ''' Empty when the profile is found; callers check its count before they use Params or
        ''' ProfileName.
        ''' </summary>
        Public ReadOnly Property Exceptions As New List(Of qsException)
        Public ReadOnly Property Params As New qsParams
        ''' <summary>The profile's description, from the appSettings key "WelbevioProfile.{profile}".</summary>
        Public ReadOnly Property ProfileName As String

        ''' <summary>
        ''' Reads the current request, so it works only inside an HTTP request. It stops at the
        ''' first error, so a missing profile never reaches the appSettings lookup and ProfileName
        ''' stays Nothing.
        ''' </summary>
        Public Sub New()
            Params.Profile = System.Web.HttpContext.Current.Request.QueryString("profile")
            If String.IsNullOrEmpty(Params.Profile) Then
                Exceptions.Add(New qsException(ExceptionCode.ProfileMissing, "The query string has no profile."))
                Exit Sub
            End If
            ' For profile "1" this reads the key "WelbevioProfile.1"; a profile with no such key
            ' gives Nothing.
            ProfileName = System.Web.Configuration.WebConfigurationManager.AppSettings("WelbevioProfile." & Params.Profile)
            If ProfileName Is Nothing Then
                Exceptions.Add(New qsException(ExceptionCode.ProfileUnknown, String.Format("Unknown profile '{0}'.", Params.Profile)))
            End If
        End Sub
    End Class
End Namespace
