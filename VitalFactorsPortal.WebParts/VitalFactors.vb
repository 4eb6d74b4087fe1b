' Two SharePoint web parts that show a user control only to users a remote SOAP service allows in.
' When child controls are built, each part points a service proxy at its configured URL and sends
' the current user's login name. Only if the user is allowed does it load its ascx user control,
' handing it the same URL. The answer is kept as "Yes" or "No" in one label and any failure text
' in another. The render override reads both labels to choose between the error, a refusal, or a
' greeting followed by the loaded control.
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.WebControls
Imports Microsoft.SharePoint.Security
Imports Microsoft.SharePoint.WebPartPages
Imports VitalFactorsPortal.WebParts.VitalFactorsPortalWS
<XmlRoot(Namespace := "VitalFactorsPortal.WebParts"), ToolboxData("<{0}:VitalFactors runat=server></{0}:VitalFactors>"), _
DefaultProperty("Text")> _
Public Class VitalFactors
       Inherits Microsoft.SharePoint.WebPartPages.WebPart

       ''' <summary>
       ''' Assigned only for allowed users, and rendered only when the flag reads "Yes" and no error
       ''' text was recorded.
       ''' </summary>
       Protected ctlUI As VitalFactorsUI
       ''' <summary>
       ''' Holds error text; any non-empty value makes RenderWebPart output this label alone.
       ''' </summary>
       Protected lblMessage As New Label
       ''' <summary>
       ''' Its Text serves as the access flag: "Yes", "No", or empty when an exception came before
       ''' the service answered.
       ''' </summary>
       Protected lblValidUser As New Label
       Protected lblBranchList As New Label
       ''' <summary>
       ''' Context site and web, filled lazily by CurrentUser and reused afterwards.
       ''' </summary>
       Private currentSite As SPSite
       Private currentWeb As SPWeb
       ''' <summary>
       ''' Virtual path of the ascx loaded for allowed users; editors can change it through
       ''' UserControlPath.
       ''' </summary>
       Private _userControlPath As String = "/VitalFactorsPortalWP/VitalFactorsUI.ascx"
       ''' <summary>
       ''' Service endpoint; Nothing until an editor sets WS_URL.
       ''' </summary>
       Private _wsURL As String

       Sub New()

       End Sub


	''' <summary>
	''' Shared storage keeps one value per web part instance for all viewers, editable in the tool
	''' pane under Configuration.
	''' </summary>
	<WebPartStorage(Storage.Shared),  _
	DefaultValue("/VitalFactorsPortalWP/VitalFactorsUI.ascx"),  _
	Browsable(true),  _
	Description("Configurable path to ascx file that provides UI for this web part"),  _
	FriendlyName("URL of User Control"),  _
	Category("Configuration") _
	>  Public Property UserControlPath() As string 
		Get 
			Return _userControlPath 
		End Get 
		Set 
			_userControlPath = Value 
		End Set 
	End Property


	''' <summary>
	''' Resolves site and web from the current HTTP context on first use; if either is missing, both
	''' are reloaded together. Supplies the login name sent to the service and the display name in
	''' the greeting.
	''' </summary>
	Private ReadOnly Property CurrentUser() As SPUser
		Get
			If currentWeb Is Nothing Or currentSite Is Nothing Then
				currentSite = SPControl.GetContextSite(Context)
				currentWeb = SPControl.GetContextWeb(Context)
			End If
			Return currentWeb.CurrentUser
		End Get
	End Property

       ''' <summary>
       ''' This value goes into both the proxy and the loaded user control, so both use one
       ''' endpoint.
       ''' </summary>
       <WebPartStorage(Storage.Shared), _
       DefaultValue(""), _
       Browsable(true), _
       Description("Configurable URL for the Web Service that provides data for this web part"), _
       FriendlyName("URL of Web Service"), _
      Category("Configuration") _
       > Public Property WS_URL() As String
           Get
               Return _wsURL
           End Get
           Set(ByVal Value As String)
               _wsURL = value
           End Set
       End Property

       Sub LoadUIControls(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init


       End Sub

	Protected Overrides Sub CreateChildControls()
		Try

               ' Because the label is new here, an exception before the service replies leaves
               ' Text empty, which counts as neither "Yes" nor "No" when rendering.
               lblValidUser = New Label()
               Dim IsUserInGroup As Boolean
               'Call Web SErvice 
               Dim mywebservice As New VitalFactorsPortalWS.VitalFactorsPortalWS
               ' Replaces the proxy's built-in default address with the configured one.
               mywebservice.Url = _wsURL
               'Check if current user is valid
               IsUserInGroup = mywebservice.IsUserAlowedIn(CurrentUser.LoginName)
               Me.Controls.Add(lblValidUser)

               If IsUserInGroup = True Then

                   lblValidUser.Text = "Yes"
                   'Load UI For SUb
                   ctlUI = CType(Page.LoadControl(_userControlPath), VitalFactorsUI)
                   ctlUI.WS_URL = _wsURL
                   Me.Controls.Add(ctlUI)
               Else
                   lblValidUser.Text = "No"

               End If

           Catch argex As ArgumentNullException
               ' An ArgumentNullException raised anywhere in the try gets this fixed setup hint
               ' instead of its own text.
               lblMessage.Text = "This web part requires a URL to the VitalFactors Portal web service. Please select Modify Shared Web Part to enter the correct URL."
               Me.Controls.Add(lblMessage)
           Catch ex As Exception
               ' Other failures, such as an unreachable service or a failed cast, show their raw
               ' message.
               lblMessage.Text = ex.Message
               Me.Controls.Add(lblMessage)
           End Try
       End Sub

       Protected Overrides Sub RenderWebPart(ByVal output As HtmlTextWriter)
           ' Error text takes priority. It is tested before EnsureChildControls, so it reflects
           ' only child creation that already ran earlier in the page cycle.
           If lblMessage.Text = "" Then
               EnsureChildControls()
               If lblValidUser.Text = "No" Then
                   output.Write("<span style='font-family:Arial;font-size:18pt;'>Sorry...</span>")
                   output.Write("<p>you are not authorized to view the infomation on this page.</p>")

               Else
                   ' Any flag other than "No", including empty, reaches the greeting; the user
                   ' control follows only for "Yes".
                   output.Write(String.Format("<span style='font-family:Arial;font-size:18pt;'>Welcome {0} </span>", CurrentUser.Name))

                   If lblValidUser.Text = "Yes" Then
                       output.Write("<p>")
                       ' Rendered explicitly because this override writes the output by hand
                       ' instead of relying on default child rendering.
                       ctlUI.RenderControl(output)
                       output.Write("</p>")
                   End If
               End If

           Else
               lblMessage.RenderControl(output)
           End If
       End Sub
   End Class

   ''' <summary>
   ''' Same flow as VitalFactors, differing only in the default ascx path and the user control type
   ''' it loads and casts to.
   ''' </summary>
   <ToolboxData("<{0}:VitalFactors2 runat=server></{0}:VitalFactors2>"), _
   DefaultProperty("Text"), _
   XmlRoot(Namespace := "VitalFactorsPortal.WebParts")> _
   Public Class VitalFactors2
       Inherits Microsoft.SharePoint.WebPartPages.WebPart

       Protected ctlUI As VitalFactors2UI
       Protected lblMessage As New Label
       Protected lblValidUser As New Label
       Protected lblBranchList As New Label
       Private currentSite As SPSite
       Private currentWeb As SPWeb
       Private _userControlPath As String = "/VitalFactorsPortalWP/VitalFactors2UI.ascx"
       Private _wsURL As String

       Sub New()

       End Sub

       <WebPartStorage(Storage.Shared), _
       DefaultValue("/VitalFactorsPortalWP/VitalFactors2UI.ascx"), _
       Browsable(true), _
       Description("Configurable path to ascx file that provides UI for this web part"), _
       FriendlyName("URL of User Control"), _
      Category("Configuration") _
       > Public Property UserControlPath() As String
           Get
               Return _userControlPath
           End Get
           Set(ByVal Value As String)
               _userControlPath = value
           End Set
       End Property


       Private ReadOnly Property CurrentUser() As SPUser
           Get
               If currentWeb Is Nothing Or currentSite Is Nothing Then
                   currentSite = SPControl.GetContextSite(Context)
                   currentWeb = SPControl.GetContextWeb(Context)
               End If
               Return currentWeb.CurrentUser
           End Get
       End Property
       <WebPartStorage(Storage.Shared), _
        FriendlyName("URL of Web Service"), _
        Browsable(True), _
        DefaultValue(""), _
        Category("Configuration"), _
        Description("Configurable URL for the Web Service that provides data for this web part")> _
       Public Property WS_URL() As String
           Get
               Return _wsURL
           End Get
           Set(ByVal Value As String)
               _wsURL = Value
           End Set
       End Property

       Sub LoadUIControls(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init


       End Sub

       Protected Overrides Sub CreateChildControls()
           Try

               lblValidUser = New Label()
               Dim IsUserInGroup As Boolean
               'Call Web SErvice 
               Dim mywebservice As New VitalFactorsPortalWS.VitalFactorsPortalWS
               mywebservice.Url = _wsURL
               'Check if current user is valid
               IsUserInGroup = mywebservice.IsUserAlowedIn(CurrentUser.LoginName)
               Me.Controls.Add(lblValidUser)

               If IsUserInGroup = True Then

                   lblValidUser.Text = "Yes"
                   'Load UI For SUb
                   ctlUI = CType(Page.LoadControl(_userControlPath), VitalFactors2UI)
                   ctlUI.WS_URL = _wsURL
                   Me.Controls.Add(ctlUI)
               Else
                   lblValidUser.Text = "No"

               End If

           Catch argex As ArgumentNullException
               lblMessage.Text = "This web part requires a URL to the VitalFactors Portal web service. Please select Modify Shared Web Part to enter the correct URL."
               Me.Controls.Add(lblMessage)
           Catch ex As Exception
               lblMessage.Text = ex.Message
               Me.Controls.Add(lblMessage)
           End Try
       End Sub

       Protected Overrides Sub RenderWebPart(ByVal output As HtmlTextWriter)
           If lblMessage.Text = "" Then
               EnsureChildControls()
               If lblValidUser.Text = "No" Then
                   output.Write("<span style='font-family:Arial;font-size:18pt;'>Sorry...</span>")
                   output.Write("<p>you are not authorized to view the infomation on this page.</p>")

               Else
                   output.Write(String.Format("<span style='font-family:Arial;font-size:18pt;'>Welcome {0} </span>", CurrentUser.Name))

                   If lblValidUser.Text = "Yes" Then
                       output.Write("<p>")
                       ctlUI.RenderControl(output)
                       output.Write("</p>")
                   End If
               End If

           Else
               lblMessage.RenderControl(output)
           End If
       End Sub
   End Class
