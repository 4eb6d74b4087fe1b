' Loads vital-factor rows from a configurable web service and shows only those for the current
' SharePoint user's divisions in a Spread grid. Every load runs Get_VitalFactors, which fills the
' month drop-down on the first request only. It then turns the selected entry into a month number
' and year, fetches the data and the user's divisions, marks and removes rows outside those
' divisions, and binds and formats what is left. WS_URL must hold the service address before
' loading, since each run points the proxy at it. Any failure is shown through lblMessage instead
' of being raised.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.WebControls        '*** Required for SPControl Class ***
Imports Microsoft.SharePoint.WebPartPages       '*** Required for Friendly Name Attribute in adding Web Parts ***
Imports System.ComponentModel
Imports System.Web.UI
Imports VitalFactorsPortal.WebParts.VitalFactorsPortalWS

Public Class VitalFactors2UI
    Inherits System.Web.UI.UserControl

    Protected WithEvents ddlDateSelector As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnShowGoals As System.Web.UI.WebControls.Button
    Protected WithEvents SmartScroller1 As StrengthControls.Scrolling.SmartScroller
    Protected WithEvents grdVitalFactors As FarPoint.Web.Spread.FpSpread

    ''' <summary>
    ''' Both fields stay empty until CurrentUser fills them from the request context.
    ''' </summary>
    Dim currentSite As SPSite
    Dim currentWeb As SPWeb

    Protected ctlUI As VitalFactors2UI

  
    ''' <summary>
    ''' Holds the same DataSet object that Get_VitalFactors later filters in place, so after a run
    ''' it holds only the kept rows.
    ''' </summary>
    Private _dataSource As DataSet
    Dim sortFlag As Boolean = False

    ''' <summary>
    ''' Added to the page only when there is no data to show or an exception occurs.
    ''' </summary>
    Protected lblMessage As New System.Web.UI.WebControls.Label

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

   
    Public Property DataSource() As DataSet
        Get
            Return _dataSource
        End Get
        Set(ByVal Value As DataSet)
            _dataSource = Value
        End Set
    End Property

    ''' <summary>
    ''' If either cached object is missing, both are read again from the context before the user is
    ''' returned.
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

    '*** Prepare the public variable for the Web Service URL that prised from the Tool Pane.
    Private _wsURL As String

    ''' <summary>
    ''' Stored as shared web-part data and assigned to the proxy on every run; an empty value leaves
    ''' the proxy with no usable address.
    ''' </summary>
    <Browsable(True), _
     System.ComponentModel.DefaultValue(""), _
     WebPartPages.WebPartStorage(WebPartPages.Storage.Shared), _
     Category("Configuration"), _
     FriendlyName("URL of Web Service"), _
     Description("Configurable URL for the Web Service that provides data for this web part")> _
    Public Property WS_URL() As String
        Get
            Return _wsURL
        End Get
        Set(ByVal Value As String)
            _wsURL = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every request, postbacks included, so data is fetched on each round trip.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Get_VitalFactors()
    End Sub

    Private Sub Get_VitalFactors()

        Try

            Dim vitalFactorsWS As New VitalFactorsPortalWS.VitalFactorsPortalWS
            vitalFactorsWS.Url = WS_URL
            Dim monthAndYear As DataSet
            Dim i As Integer
            ' On postbacks, view state keeps the list items and the user's selection, so the list
            ' is filled only once.
            If Not IsPostBack Then

                monthAndYear = vitalFactorsWS.GetMonthAndYearForUser()
                Dim listItem As String
                For i = 0 To monthAndYear.Tables(0).Rows.Count - 1
                    ' The text joins the first two columns with " - ". The parsing below needs a
                    ' three-letter month code at the start and a four-character year at the end,
                    ' as in "MAR - 2004".
                    listItem = monthAndYear.Tables(0).Rows(i).ItemArray(0) & " - " & monthAndYear.Tables(0).Rows(i).ItemArray(1)
                    ddlDateSelector.Items.Add(listItem)
                Next

                ' Picks the last entry as the default selection.
                ddlDateSelector.SelectedIndex = ddlDateSelector.Items.Count - 1

            End If


            Dim selectedMonth As String
            Dim month As String
            Dim year As String
            Dim ds As DataSet
            Dim divisions As DataSet

            ' Items added as plain strings get the same value and text, so this is the displayed
            ' entry.
            selectedMonth = ddlDateSelector.SelectedValue
            month = Mid(selectedMonth, 1, 3)        '*** Get the First Three Letters for the Month
            year = Right(selectedMonth, 4)          '*** Get the Last Four Letters for the Year

            ' "YTD" becomes "0". Any code not listed is passed to the service unchanged, e.g. "MAR
            ' - 2004" gives month "3" and year "2004".
            Select Case month

                Case "YTD"
                    month = "0"
                Case "JAN"
                    month = "1"
                Case "FEB"
                    month = "2"
                Case "MAR"
                    month = "3"
                Case "APR"
                    month = "4"
                Case "MAY"
                    month = "5"
                Case "JUN"
                    month = "6"
                Case "JUL"
                    month = "7"
                Case "AUG"
                    month = "8"
                Case "SEP"
                    month = "9"
                Case "OCT"
                    month = "10"
                Case "NOV"
                    month = "11"
                Case "DEC"
                    month = "12"
            End Select

            ds = vitalFactorsWS.GetVitalFactorsForUser(month, year)
            DataSource = ds
            ' Divisions are looked up by the user's login name.
            divisions = vitalFactorsWS.GetDivisionsForUser(CurrentUser.LoginName)

            Dim divisionString As String
            Dim numberOfDivisions As Integer = divisions.Tables("Divisions").Rows.Count
            ' Joins the division names with commas and then cuts the trailing comma. For example,
            ' "A" and "B" give "A,B," and then "A,B". With no rows the string stays Nothing.
            If numberOfDivisions > 0 Then
                For i = 0 To numberOfDivisions - 1
                    divisionString = divisionString & divisions.Tables("Divisions").Rows(i).ItemArray(0) & ","
                Next
                divisionString = Mid(divisionString, 1, Len(divisionString) - 1)
            End If

            ' Marks the rows whose first column is an entry of the comma-joined division list, so
            ' the loop below can drop the others. If the user has no divisions, the list stays
            ' Nothing, no named row matches, and every row is dropped.
            For i = 0 To ds.Tables("VitalFactors").Rows.Count - 1
                Dim str As String = ds.Tables("VitalFactors").Rows(i).Item(0)

                ' Wrapping both sides in commas matches whole entries only, so "A" matches ",A,B,"
                ' but "AB" does not.
                If InStr("," & divisionString & ",", "," & str & ",") > 0 Then
                    ds.Tables("VitalFactors").Rows(i).Item(0) = "*" & ds.Tables("VitalFactors").Rows(i).Item(0)
                End If
            Next

            Dim row As DataRow
            Dim vf As String
            Dim num As Integer = 0
            Dim vitalFactorsCount As Integer

            ' Removing a row shifts later rows down, so num advances only past kept rows and the
            ' count is re-read each pass. For example, rows [*X, Y, *Z] keep *X (num 1), remove Y
            ' so *Z moves to index 1, keep it (num 2), then exit.
            While (True)
                vitalFactorsCount = ds.Tables("VitalFactors").Rows.Count
                If num = vitalFactorsCount Then
                    Exit While
                End If
                row = ds.Tables("VitalFactors").Rows(num)
                If Not row Is Nothing Then
                    vf = ds.Tables("VitalFactors").Rows(num).Item(0)
                    If Left(vf, 1) <> "*" Then
                        ds.Tables("VitalFactors").Rows.Remove(row)
                    Else
                        num = num + 1
                    End If
                Else
                    Exit While
                End If
            End While

            ' Drops the leading marker so the kept rows show their original values.
            For i = 0 To ds.Tables("VitalFactors").Rows.Count - 1
                Dim str As String = ds.Tables("VitalFactors").Rows(i).Item(0)
                If Left(str, 1) = "*" Then
                    ds.Tables("VitalFactors").Rows(i).Item(0) = Mid(ds.Tables("VitalFactors").Rows(i).Item(0), 2)
                End If
            Next

            vitalFactorsCount = ds.Tables("VitalFactors").Rows.Count

            ' The grid is bound and formatted only when rows remain.
            If vitalFactorsCount <> 0 Then
                grdVitalFactors.DataSource = ds.Tables("VitalFactors")
                grdVitalFactors.DataBind()
                Format_Grid()
            Else
                ' Nothing compares equal to "" here, so the drop-down is hidden when the user has
                ' no divisions.
                Me.ddlDateSelector.Visible = (divisionString <> "")
                lblMessage.Text = "There is no vital factor data available for Division(s) " + divisionString + "."
                Controls.Add(lblMessage)
            End If

            ' Hidden at the end of every run that does not throw.
            btnShowGoals.Visible = False

        Catch ex As Exception
            ' Puts the exception message into the label instead of letting the page fail.
            lblMessage.Text = "Error occured in Sub Get_VitalFactors - " & ex.Message
            Controls.Add(lblMessage)
        End Try

    End Sub

    ''' <summary>
    ''' Applied after DataBind. It fixes the grid at 700 pixels, hides row headers, and sets the
    ''' first two columns to 50 wide and centred, so the bound table needs at least two columns.
    ''' </summary>
    Private Sub Format_Grid()

        grdVitalFactors.Width = System.Web.UI.WebControls.Unit.Pixel(700)
        grdVitalFactors.RowHeader.Visible = False

        '*** Set largest column widths and alignment ***
        grdVitalFactors.Sheets(0).Columns(0).Width = 50
        grdVitalFactors.Sheets(0).Columns(0).HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
        grdVitalFactors.Sheets(0).Columns(1).Width = 50
        grdVitalFactors.Sheets(0).Columns(1).HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center

    End Sub

    ''' <summary>
    ''' Runs the full fetch again using the drop-down's current selection.
    ''' </summary>
    Private Sub btnShowGoals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowGoals.Click

        Get_VitalFactors()

    End Sub

End Class
