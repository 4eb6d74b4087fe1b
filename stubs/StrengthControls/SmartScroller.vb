' Small working replacement of StrengthControls' SmartScroller: keeps the page's scroll position
' across postbacks by handing on to ASP.NET's MaintainScrollPositionOnPostBack.
Imports System.Web.UI

Namespace Scrolling
    Public Class SmartScroller
        Inherits Control

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            Page.MaintainScrollPositionOnPostBack = True
        End Sub
    End Class
End Namespace
