' Stand-in for the SharePoint host (Microsoft.SharePoint), which is not rebuilt here: only the
' members the web parts use. It stands in for sign-in too: the current user's LoginName and Name
' are the request's "login" query-string value.
Imports System.Web
Imports System.Web.UI

Public Class SPSite
End Class

Public Class SPWeb
    Public CurrentUser As SPUser
End Class

Public Class SPUser
    Public LoginName As String
    Public Name As String
End Class

Namespace WebControls
    Public Class SPControl
        Public Shared Function GetContextSite(ByVal context As HttpContext) As SPSite
            Return New SPSite()
        End Function

        Public Shared Function GetContextWeb(ByVal context As HttpContext) As SPWeb
            Dim login As String = context.Request.QueryString("login")
            Return New SPWeb With {.CurrentUser = New SPUser With {.LoginName = login, .Name = login}}
        End Function
    End Class
End Namespace

Namespace WebPartPages
    Public Enum Storage
        None
        Personal
        [Shared]
    End Enum

    Public Class WebPartStorageAttribute
        Inherits Attribute
        Public Sub New(ByVal storage As Storage)
        End Sub
    End Class

    Public Class FriendlyNameAttribute
        Inherits Attribute
        Public Sub New(ByVal name As String)
        End Sub
    End Class

    Public Class WebPart
        Inherits Control
        Implements INamingContainer

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            RenderWebPart(writer)
        End Sub

        Protected Overridable Sub RenderWebPart(ByVal output As HtmlTextWriter)
            RenderChildren(output)
        End Sub
    End Class
End Namespace
