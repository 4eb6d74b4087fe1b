Imports VitalFactorsPortal.WebParts.VitalFactorsPortalWS
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports system
Imports System.Data
Imports system.Data.SqlClient
Imports Microsoft.SharePoint
Imports System.ComponentModel
Imports Microsoft.SharePoint.WebControls
Imports Microsoft.SharePoint.Utilities
Imports System.Text.RegularExpressions
Imports Microsoft.SharePoint.WebPartPages
''' <summary>
''' User control for the vital factors web part. It shows the rows of the signed-in user's
''' divisions for a chosen month or for year-to-date, as goal rows each followed by their actual
''' row. It colours each actual cell against the goal above it. When the grid is sorted, the
''' goal rows are dropped.
''' </summary>
Public Class VitalFactorsUI
    Inherits System.Web.UI.UserControl

#Region "  Web Form Designer Generated Code  "

    Protected WithEvents ddlDateSelector As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnShowGoals As System.Web.UI.WebControls.Button
    Protected WithEvents SmartScroller1 As Global.StrengthControls.Scrolling.SmartScroller

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents grdVitalFactors As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Dim currentSite As SPSite
    Dim currentWeb As SPWeb
    Private designerPlaceholderDeclaration As Object
    Protected ctlUI As VitalFactorsUI
    Private _dataSource As DataSet
    Private sortFlag As Boolean = False
    Protected lblMessage As New Label
    Private _wsURL As String

    ''' <summary>
    ''' The DataSet loaded for this request. The sort handler trims and re-sorts this object in
    ''' place, so it holds the goal rows only until a sort runs.
    ''' </summary>
    Public Property DataSource() As DataSet
        Get
            Return _dataSource
        End Get

        Set(ByVal Value As DataSet)
            _dataSource = Value
        End Set

    End Property


    ''' <summary>
    ''' Fetches the context site and web on first use and keeps them in fields for this
    ''' instance. Both are reloaded if either is missing. The user returned is the one signed in
    ''' to the current SharePoint web.
    ''' </summary>
    Private ReadOnly Property CurrentUser() As SPUser
        Get


            If ((currentWeb Is Nothing) Or (currentSite Is Nothing)) Then
                currentSite = SPControl.GetContextSite(Context)
                currentWeb = SPControl.GetContextWeb(Context)
            End If
            Return currentWeb.CurrentUser
        End Get
    End Property

    <WebPartStorage(Storage.Shared), _
     Category("Configuration"), _
     Browsable(True), _
     DefaultValue(""), _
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
    ''' Runs on every request, postbacks included, and before any postback event handler. The
    ''' sort handler depends on this, because it trims and sorts the DataSet that this load has
    ''' just fetched. The DataSet itself is not carried between requests.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Get_VitalFactors
        Get_VitalFactors()

    End Sub

    Private Sub Get_VitalFactors()
        Dim ws As VitalFactorsPortalWS.VitalFactorsPortalWS
        Dim i, j As Integer
        Dim myDateText, sMonth, sYear As String
        Dim dsUserMonthYear As DataSet
        Dim dsDivisions As DataSet
        Dim dsVitalFactors As DataSet
        Dim vCount As Integer
        Dim dataRow As DataRow
        Dim sDivision, vf As String

        Try

            ws = New VitalFactorsPortalWS.VitalFactorsPortalWS()
            ws.Url = WS_URL

            ' On initial Pageload bind the drop down with latest Month-year dataset from Vital Factors
            ' and assign the selected index to the latest month-year. This index selection will be used 
            ' to display the latest month-year data.
            ' On button "GetGoals" click, sets IsPostBack property to True
            If IsPostBack = False Then
                ' The list is filled only on the first request. On postbacks it comes back
                ' from view state and post data, which keep the user's choice.
                dsUserMonthYear = ws.GetMonthAndYearForUser()
                With dsUserMonthYear
                    ' Create sets of MonthYear
                    For i = 0 To .Tables(0).Rows.Count - 1
                        ' Items are "<col0> - <col1>" with no separate value, so SelectedValue
                        ' returns this same text. The parsing below reads the first three
                        ' characters as the month code and the last four as the year. So
                        ' column 0 must be a three-letter code such as "JAN" or "YTD", and
                        ' column 1 must be four characters.
                        myDateText = .Tables(0).Rows(i).ItemArray(0) & " - " & .Tables(0).Rows(i).ItemArray(1)
                        ddlDateSelector.Items.Add(myDateText)
                    Next
                    ' Selects the last item. With an empty result the index is -1, nothing is
                    ' selected and SelectedValue is an empty string, which no Case below
                    ' matches.
                    ddlDateSelector.SelectedIndex = ddlDateSelector.Items.Count - 1
                End With
            End If

            ' Get the selection value from the dropdown
            myDateText = ddlDateSelector.SelectedValue

            ' Parse the selection value to extract month and year individually
            ' then assigh them to respective variables
            sMonth = Mid(myDateText, 1, 3)
            sYear = Right(myDateText, 4)

            ' Assign numbers for Months i.e if month = Jan then set it = 1
            Select Case sMonth
                ' "YTD" maps to 0 and the months map to 1 to 12. A code not listed here is
                ' passed to the service unchanged.
                Case "YTD"
                    sMonth = "0"
                Case "JAN"
                    sMonth = "1"
                Case "FEB"
                    sMonth = "2"
                Case "MAR"
                    sMonth = "3"
                Case "APR"
                    sMonth = "4"
                Case "MAY"
                    sMonth = "5"
                Case "JUN"
                    sMonth = "6"
                Case "JUL"
                    sMonth = "7"
                Case "AUG"
                    sMonth = "8"
                Case "SEP"
                    sMonth = "9"
                Case "OCT"
                    sMonth = "10"
                Case "NOV"
                    sMonth = "11"
                Case "DEC"
                    sMonth = "12"
            End Select

            ' Get the complete data for user by passing month and year
            dsVitalFactors = ws.GetVitalFactorsForUser(sMonth, sYear)
            ' Pass the result set to member variable for sorting purposes 
            DataSource = dsVitalFactors

            ' Get Division to which group user belongs
            dsDivisions = ws.GetDivisionsForUser(CurrentUser.LoginName)

            ' The returned set must hold a table named "Divisions". Without it this line
            ' raises an error, which the Catch turns into the message.
            vCount = dsDivisions.Tables("Divisions").Rows.Count
            ' If there are any divisions for the user then get them
            If vCount > 0 Then
                For j = 0 To vCount - 1
                    sDivision = sDivision & dsDivisions.Tables("Divisions").Rows(j).ItemArray(0) & ","
                Next
                ' Removes the trailing comma, so "A,B," becomes "A,B". This is reached only
                ' after at least one division was appended, so the length is at least 1.
                sDivision = Mid(sDivision, 1, Len(sDivision) - 1)
            End If

            ' Three passes keep only the rows of the user's divisions. First, matching rows
            ' get a leading "*". Next, every unmarked row is dropped. Last, the mark is
            ' stripped so the grid shows the plain value. A value that already starts with "*"
            ' survives the second pass whether or not it matched.
            For i = 0 To dsVitalFactors.Tables("VitalFactors").Rows.Count - 1
                vf = dsVitalFactors.Tables("VitalFactors").Rows(i).Item(0)
                ' Commas around both sides make InStr match whole list entries only, so a short
                ' value does not match part of a longer division name. With no divisions the
                ' list is ",,", which no named row matches, and every row is dropped.
                If InStr("," & sDivision & ",", "," & vf & ",") > 0 Then
                    dsVitalFactors.Tables("VitalFactors").Rows(i).Item(0) = "*" & dsVitalFactors.Tables("VitalFactors").Rows(i).Item(0)
                End If
            Next

            ' The index only moves on when a row is kept. Remove shifts the later rows down
            ' one place, so after a removal the same index already points at the next row. The
            ' count is re-read on each pass for the same reason.
            i = 0
            While True
                vCount = dsVitalFactors.Tables("VitalFactors").Rows.Count
                If i = vCount Then Exit While
                dataRow = dsVitalFactors.Tables("VitalFactors").Rows(i)
                If Not dataRow Is Nothing Then
                    vf = dsVitalFactors.Tables("VitalFactors").Rows(i).Item(0)
                    If Left(vf, 1) <> "*" Then
                        dsVitalFactors.Tables("VitalFactors").Rows.Remove(dataRow)
                    Else
                        i = i + 1
                    End If
                Else
                    Exit While
                End If
            End While

            For i = 0 To dsVitalFactors.Tables("VitalFactors").Rows.Count - 1
                vf = dsVitalFactors.Tables("VitalFactors").Rows(i).Item(0)
                If Left(vf, 1) = "*" Then
                    dsVitalFactors.Tables("VitalFactors").Rows(i).Item(0) = Mid(dsVitalFactors.Tables("VitalFactors").Rows(i).Item(0), 2)
                End If
            Next

            ' Counted after filtering, so a month that has data only for other divisions still
            ' reaches the "no data" message.
            vCount = dsVitalFactors.Tables("VitalFactors").Rows.Count
            ' If there is data in Vital Factors then loop through the number of rows in the dataset
            If vCount <> 0 Then
                ' Set background color for cells
                grdVitalFactors.ItemStyle.BackColor = Drawing.Color.Gainsboro
                ' With goal rows at even positions, goal rows show Gainsboro and actual rows
                ' White. The colouring below then overrides single actual cells.
                grdVitalFactors.AlternatingItemStyle.BackColor = Drawing.Color.White

                ' Binds the table directly. The colouring after this relies on the grid items
                ' being in the same order as the rows the service returned.
                grdVitalFactors.DataSource = dsVitalFactors.Tables("VitalFactors")
                grdVitalFactors.DataBind()

                'Calculate Percentages
                Call CalcPrecentages_ColorCells()

            Else
                ' When no row is left, the message below names the divisions that were searched.
                ' The selector stays while the user has divisions, so another month can be chosen.
                ddlDateSelector.Visible = (sDivision <> "")
                lblMessage.Text = "There is no vital factor data available for Division(s) " & sDivision & "."
                ' The label is appended to the end of this control's Controls, so it renders
                ' after the declared controls.
                Me.Controls.Add(lblMessage)
            End If
            ' After filling the datagrid with latest month-yeat vital factors, make btnGoals invisible
            ' so that the total rows are shown in the datagrid before button "GetGoals" is clicked.
            btnShowGoals.Visible = False


        Catch et As Exception
            ' Errors are not rethrown. The message is appended below whatever was already
            ' bound, and the page still renders.
            lblMessage.Text = "Error occured in Sub Get_VitalFactors - " & et.Message
            Me.Controls.Add(lblMessage)
        End Try

    End Sub

    ''' <summary>
    ''' Colours each actual cell against the goal cell above it and turns an actual value of
    ''' -999 into "N/A". Cells 3 to 16 use a percentage band. Cells 17 to 26 use a direct
    ''' comparison whose direction differs per cell. Goal cells are never changed here, so a
    ''' -999 goal stays a number.
    ''' </summary>
    Private Sub CalcPrecentages_ColorCells()

        Dim percentageValue As Double
        Dim i As Integer

        Try

            'Exit sub by returning back to the main call if the grid doesnot contain any data
            'this is to avoid the GetDivision Sub from raising an error
            If grdVitalFactors.Items.Count = 0 Then Exit Sub

            Dim strPrimary, strCompare As String

            'Save the values from one row to compare to the next row
            For i = 0 To grdVitalFactors.Items.Count - 1 Step 2

                strPrimary = grdVitalFactors.Items(i).Cells(3).Text   'YTD Monthly Goal
                strCompare = grdVitalFactors.Items(i + 1).Cells(3).Text  'YTD Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(3).Text = "N/A"
                Else
                    ' A zero goal is replaced by 1, so the actual is then read as a percentage
                    ' of 1. Actual 0 gives 0 (Tomato), and actual 1 gives 100 (LightGreen).
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    ' The percentage of goal reached. Example: goal 40 and actual 30 give 75,
                    ' which falls in the Khaki band (70 up to but not including 90). Actual 36
                    ' gives 90, which is LightGreen.
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(3).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(3).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(3).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                ' Cells 4 to 16 repeat the band rule of cell 3 with the same thresholds of 90
                ' and 70.
                strPrimary = grdVitalFactors.Items(i).Cells(4).Text    'YTD Weekly Goal
                strCompare = grdVitalFactors.Items(i + 1).Cells(4).Text   'YTD Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(4).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(4).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(4).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(4).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(5).Text     'YTD Daily Goal
                strCompare = grdVitalFactors.Items(i + 1).Cells(5).Text    'YTD Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(5).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(5).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(5).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(5).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(6).Text    'YTD Annual Goal
                strCompare = grdVitalFactors.Items(i + 1).Cells(6).Text   'YTD Act
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(6).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(6).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(6).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(6).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(7).Text   'MTD Monthly Goal
                strCompare = grdVitalFactors.Items(i + 1).Cells(7).Text  'MTD Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(7).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(7).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(7).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(7).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(8).Text     'MTD Weekly Goal
                strCompare = grdVitalFactors.Items(i + 1).Cells(8).Text    'MTD Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(8).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(8).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(8).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(8).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(9).Text   'MTD Daily Goal
                strCompare = grdVitalFactors.Items(i + 1).Cells(9).Text  'MTD Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(9).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(9).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(9).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(9).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(10).Text   'MTD Annual Goal
                strCompare = grdVitalFactors.Items(i + 1).Cells(10).Text  'MTD Act
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(10).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(10).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(10).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(10).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(11).Text   'MTD days in Comlpliance(x/x)
                strCompare = grdVitalFactors.Items(i + 1).Cells(11).Text  'MTD Actual
                ' Remove the last charecters "%" 
                strPrimary = Left(strPrimary, Len(strPrimary) - 1)
                strCompare = Left(strCompare, Len(strCompare) - 1)
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(11).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(11).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(11).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(11).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(12).Text     'MTD days in Comlpliance(% of days comp)
                strCompare = grdVitalFactors.Items(i + 1).Cells(12).Text    'MTD Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(12).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(12).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(12).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(12).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(13).Text    '(-) Monthly Goal_____EVENTS
                strCompare = grdVitalFactors.Items(i + 1).Cells(13).Text   'Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(13).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(13).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(13).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(13).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(14).Text  'Weekly Goal_____EVENTS
                strCompare = grdVitalFactors.Items(i + 1).Cells(14).Text  'Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(14).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(14).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(14).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(14).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(15).Text   'Daily Goal _____EVENTS
                strCompare = grdVitalFactors.Items(i + 1).Cells(15).Text  'Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(15).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(15).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(15).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(15).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(16).Text   'Annual Goal _____EVENTS
                strCompare = grdVitalFactors.Items(i + 1).Cells(16).Text  'Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(16).Text = "N/A"
                Else
                    If CDbl(strPrimary) = 0 Then strPrimary = 1
                    percentageValue = ((CDbl(strCompare) / CDbl(strPrimary)) * 100)
                    'Set the Back color according to the rules
                    If percentageValue >= 90 Then
                        grdVitalFactors.Items(i + 1).Cells(16).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If percentageValue >= 70 And percentageValue < 90 Then
                        grdVitalFactors.Items(i + 1).Cells(16).BackColor = System.Drawing.Color.Khaki
                    End If
                    If percentageValue < 70 Then
                        grdVitalFactors.Items(i + 1).Cells(16).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(17).Text   'MTD____EVENTS with Ratio(>/<)
                strCompare = grdVitalFactors.Items(i + 1).Cells(17).Text  'ytd_tool_ratio_act
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(17).Text = "N/A"
                Else
                    ' From here on the rule is a plain comparison, not a percentage. An actual
                    ' at or below the goal is LightGreen, and one above it is Tomato. Cells
                    ' 18, 19, 20, 22, 23 and 26 use the same direction.
                    If CDbl(strCompare) <= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(17).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If CDbl(strCompare) > CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(17).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(18).Text    'YTD_FULL____EVENTS with %_of_budget
                strCompare = grdVitalFactors.Items(i + 1).Cells(18).Text   'mtd_tool_ytd_full_evnts
                ' Remove the last charecters "%" 
                strPrimary = Left(strPrimary, Len(strPrimary) - 1)
                strCompare = Left(strCompare, Len(strCompare) - 1)
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(18).Text = "N/A"
                Else
                    If CDbl(strCompare) <= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(18).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If CDbl(strCompare) > CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(18).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(19).Text   'YTD_FULL____EVENTS with Ratio(>/<)
                strCompare = grdVitalFactors.Items(i + 1).Cells(19).Text  'mtd_tool_ytd_full_evnts
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(19).Text = "N/A"
                Else
                    If CDbl(strCompare) <= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(19).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If CDbl(strCompare) > CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(19).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(20).Text   'YTD_FULL____EVENTS with % of Days in Compliance
                strCompare = grdVitalFactors.Items(i + 1).Cells(20).Text  'mtd_tool_ytd_full_evnts
                ' Remove the last charecters "%" 
                strPrimary = Left(strPrimary, Len(strPrimary) - 1)
                strCompare = Left(strCompare, Len(strCompare) - 1)

                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(20).Text = "N/A"
                Else
                    If CDbl(strCompare) <= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(20).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If CDbl(strCompare) > CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(20).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(21).Text   '(-)_____EVT_per_Day _w/_x/_EVENTS_and_y%_OatB(x/$y)
                strCompare = grdVitalFactors.Items(i + 1).Cells(21).Text  'Actual
                ' Remove the last charecters "%" 
                strPrimary = Left(strPrimary, Len(strPrimary) - 1)
                strCompare = Left(strCompare, Len(strCompare) - 1)
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(21).Text = "N/A"
                Else
                    ' This cell uses the reverse direction. An actual below the goal is
                    ' Tomato, and one at or above it is LightGreen. Cell 25 uses the same
                    ' rule.
                    If CDbl(strCompare) < CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(21).BackColor = System.Drawing.Color.Tomato
                    End If
                    If CDbl(strCompare) >= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(21).BackColor = System.Drawing.Color.LightGreen
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(22).Text     'Weekly Goal _____EVT_per_Day_w/_x/_EVENTS
                strCompare = grdVitalFactors.Items(i + 1).Cells(22).Text  'Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(22).Text = "N/A"
                Else
                    If CDbl(strCompare) <= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(22).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If CDbl(strCompare) > CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(22).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(23).Text   'Daily Goal for (_____EVT_per_Day_w/_x/_EVENTS)
                strCompare = grdVitalFactors.Items(i + 1).Cells(23).Text  'Actual
                ' Remove the last charecters "%" 
                strPrimary = Left(strPrimary, Len(strPrimary) - 1)
                strCompare = Left(strCompare, Len(strCompare) - 1)
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(23).Text = "N/A"
                Else
                    If CDbl(strCompare) <= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(23).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If CDbl(strCompare) > CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(23).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(24).Text   'Annual Goal _____EVT_per_Day_w/_x/_EVENTS
                strCompare = grdVitalFactors.Items(i + 1).Cells(24).Text  'Actual
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(24).Text = "N/A"
                Else
                    ' Here equality counts against the actual. Only a value strictly below the
                    ' goal is LightGreen, and an equal or higher one is Tomato. Cells 22 and
                    ' 23 treat equality as LightGreen instead.
                    If CDbl(strCompare) < CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(24).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If CDbl(strCompare) >= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(24).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(25).Text  'MTD_FULL____EVT_per_Day_w/_a/_events_(_%_of_days_in_comp_)
                strCompare = grdVitalFactors.Items(i + 1).Cells(25).Text    'Actual
                ' Remove the last charecters "%" 
                strPrimary = Left(strPrimary, Len(strPrimary) - 1)
                strCompare = Left(strCompare, Len(strCompare) - 1)
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(25).Text = "N/A"
                Else
                    If CDbl(strCompare) < CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(25).BackColor = System.Drawing.Color.Tomato
                    End If
                    If CDbl(strCompare) >= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(25).BackColor = System.Drawing.Color.LightGreen
                    End If
                End If

                strPrimary = grdVitalFactors.Items(i).Cells(26).Text   'MTD_FULL____CASES  x/$y__w/__y%_OatB
                strCompare = grdVitalFactors.Items(i + 1).Cells(26).Text  'mtd_full_re_case_act
                ' Remove the last charecters "%" 
                strPrimary = Left(strPrimary, Len(strPrimary) - 1)
                strCompare = Left(strCompare, Len(strCompare) - 1)
                'Set the N/A if the values is equal to -999.
                If CDbl(strCompare) = -999 Then
                    grdVitalFactors.Items(i + 1).Cells(26).Text = "N/A"
                Else
                    If CDbl(strCompare) <= CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(26).BackColor = System.Drawing.Color.LightGreen
                    End If
                    If CDbl(strCompare) > CDbl(strPrimary) Then
                        grdVitalFactors.Items(i + 1).Cells(26).BackColor = System.Drawing.Color.Tomato
                    End If
                End If

            Next

        Catch et As Exception
            lblMessage.Text = "Error occured in Sub CalcPrecentages_ColorCells - " & et.Message
            Me.Controls.Add(lblMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a status value of "3", "2", "1", "0" or "-1" to an image path under
    ''' /_layouts/images. Any other value returns Nothing. It is Protected so that the control's
    ''' markup can reach it.
    ''' </summary>
    Protected Function GetFaces(ByVal Value As String) As String

        Dim rtnvalue As String

        Select Case Value
            Case "3"
                rtnvalue = "/_layouts/images/FACE03.JPG"

            Case "2"
                rtnvalue = "/_layouts/images/FACE02.JPG"

            Case "1"
                rtnvalue = "/_layouts/images/FACE01.JPG"

            Case "0"
                rtnvalue = "/_layouts/images/BLANK.ICO"

            Case "-1"
                rtnvalue = "/_layouts/images/NA.JPG"

            Case Else

        End Select

        Return rtnvalue


    End Function

    ''' <summary>
    ''' Deletes in place every row whose column 1 is exactly "Goal", then binds the remaining
    ''' actual rows. This changes the DataSet that DataSource returns for the rest of the
    ''' request.
    ''' </summary>
    Private Sub RemoveGoalRows(ByVal dg As DataGrid, ByVal TableName As String)
        Dim sColValue As String
        Dim i, vCount As Integer

        Try

            i = 0
            While True
                vCount = _dataSource.Tables(TableName).Rows.Count
                If i = vCount Then Exit While
                Dim dataRow As System.Data.DataRow = _dataSource.Tables(TableName).Rows(i)
                If Not dataRow Is Nothing Then
                    sColValue = _dataSource.Tables(TableName).Rows(i).Item(1)
                    ' Column 1 is read into a String, so a DBNull there fails the conversion.
                    ' The Catch then shows the error, and the rows removed so far stay
                    ' removed.
                    If sColValue = "Goal" Then
                        _dataSource.Tables(TableName).Rows.Remove(dataRow)
                    Else
                        i = i + 1
                    End If
                Else
                    Exit While
                End If
            End While

            'set the color to background
            grdVitalFactors.ItemStyle.BackColor = Drawing.Color.White
            grdVitalFactors.AlternatingItemStyle.BackColor = Drawing.Color.White
            grdVitalFactors.DataSource = _dataSource.Tables(TableName)
            ' When called from the sort handler, this bind is replaced by the sorted bind in
            ' DoSort.
            grdVitalFactors.DataBind()

        Catch et As Exception
            lblMessage.Text = "Error occured in Sub RemoveGoalRows - " & et.Message
            Me.Controls.Add(lblMessage)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. Goal rows are removed from the DataSet before the view is sorted. The
    ''' -999 replacement runs last, because each DataBind recreates the grid items and would
    ''' discard text set earlier. No colouring is applied on this path.
    ''' </summary>
    Private Sub grdVitalFactors_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles grdVitalFactors.SortCommand

        'Before sorting call removes all the rows that has "GOALS" text in it
        'Here the data is getting removed from hte dataset and not the datagrid
        Call RemoveGoalRows(grdVitalFactors, "VitalFactors")
        'sort the dataset that doesnot have the rows with a text "GOALS" in it
        Call DoSort(grdVitalFactors, e.SortExpression, "VitalFactors")

        'check the sort direction and the corresponding sort expression
        'make all the rows with sort expression =-999 in the grid to be N/A text,
        'by doing so all the goal rows that didnot have a columnname will be set back to
        '"NA Text"
        Call LookForNeg999()
        'Once the Sort is done clicking on the Grid,make the btnGoals visible
        btnShowGoals.Visible = True

    End Sub

    ''' <summary>
    ''' Reads the sort from ViewState only after HandleSort has written both keys. Calling
    ''' ToString on them earlier would fail on the first sort, when they are still empty.
    ''' </summary>
    Private Sub DoSort(ByVal dg As DataGrid, ByVal sSort As String, ByVal TableName As String)

        Dim myView As DataView

        Call HandleSort(sSort)

        myView = _dataSource.Tables(TableName).DefaultView
        ' DataView.Sort takes "<column> <ASC|DESC>", for example "Division DESC". So the sort
        ' expression must be a column name of the table.
        myView.Sort = ViewState("SortExpression").ToString() & " " & ViewState("SortDirection").ToString()
        dg.DataSource = myView
        dg.DataBind()

        sortFlag = True
    End Sub

    ''' <summary>
    ''' Toggle rule, kept in ViewState across postbacks. A column clicked for the first time, or
    ''' after another column, sorts DESC. Clicking the same column again flips between DESC and
    ''' ASC. Example: clicking A gives A DESC, A again gives A ASC, then B gives B DESC.
    ''' </summary>
    Public Sub HandleSort(ByVal SortExpression As String)

        Dim newSortDirection As String
        Dim oldSortExpression As String

        ' An empty expression falls back to "Division". The direction is then decided by the
        ' comparison below, like any other column.
        If SortExpression = String.Empty Then
            SortExpression = "Division"
            newSortDirection = "ASC"
        End If

        'If the same column is clicked that was previously clicked
        oldSortExpression = CType(ViewState("SortExpression"), String)
        ' On the first sort ViewState holds nothing. VB compares Nothing as an empty string,
        ' so any non-empty expression counts as different and gets DESC.
        If SortExpression = oldSortExpression Then
            'If previous sorting order was Ascending sort it to Descending
            If CType(ViewState("SortDirection"), String) = "ASC" Then
                newSortDirection = "DESC"
            Else
                newSortDirection = "ASC"
            End If
        Else
            'If the different field is selected for sorting, sort Descending
            newSortDirection = "DESC"
        End If

        ViewState("SortExpression") = SortExpression
        ViewState("SortDirection") = newSortDirection

    End Sub

    ''' <summary>
    ''' Replaces -999 with "N/A" in cells 3 to 26 of every row in the current grid. It runs
    ''' after sorting, when every row is an actual row and no pairing exists. Cells 11, 18, 20,
    ''' 21, 23, 25 and 26 drop their last character first, as in the colouring method. There is
    ''' no Try here, so a value that CDbl cannot convert raises out of the sort handler.
    ''' </summary>
    Private Sub LookForNeg999()
        Dim i As Integer
        Dim strPrimary As String

        If grdVitalFactors.Items.Count = 0 Then Exit Sub
        'Look for the value -999 if yes make it "N/A"
        For i = 0 To grdVitalFactors.Items.Count - 1

            strPrimary = grdVitalFactors.Items(i).Cells(3).Text   'YTD Monthly Goal
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(3).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(4).Text    'YTD Weekly Goal
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(4).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(5).Text     'YTD Daily Goal
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(5).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(6).Text    'YTD Annual Goal
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(6).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(7).Text   'MTD Monthly Goal
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(7).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(8).Text     'MTD Weekly Goal
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(8).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(9).Text   'MTD Daily Goal
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(9).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(10).Text   'MTD Annual Goal
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(10).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(11).Text   'MTD days in Comlpliance(x/x)
            strPrimary = Left(strPrimary, Len(strPrimary) - 1)  'Remove the last charecters from the string
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(11).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(12).Text     'MTD days in Comlpliance(% of days comp)
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(12).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(13).Text    '(-) Monthly Goal_____EVENTS
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(13).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(14).Text  'Weekly Goal_____EVENTS
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(14).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(15).Text   'Daily Goal _____EVENTS
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(15).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(16).Text   'Annual Goal _____EVENTS
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(16).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(17).Text   'MTD____EVENTS with Ratio(>/<)
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(17).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(18).Text    'YTD_FULL____EVENTS with %_of_budget
            strPrimary = Left(strPrimary, Len(strPrimary) - 1)  'Remove the last charecters from the string
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(18).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(19).Text   'YTD_FULL____EVENTS with Ratio(>/<)
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(19).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(20).Text   'YTD_FULL____EVENTS with % of Days in Compliance
            strPrimary = Left(strPrimary, Len(strPrimary) - 1)  'Remove the last charecters from the string

            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(20).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(21).Text   '(-)_____EVT_per_Day_w/_x/_EVENTS_and_y%_OatB(x/$y)
            strPrimary = Left(strPrimary, Len(strPrimary) - 1)  'Remove the last charecters from the string
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(21).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(22).Text     'Weekly Goal _____EVT_per_Day_w/_x/_EVENTS
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(22).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(23).Text   'Daily Goal for (_____EVT_per_Day_w/_x/_EVENTS)
            strPrimary = Left(strPrimary, Len(strPrimary) - 1)  'Remove the last charecters from the string
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(23).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(24).Text   'Annual Goal _____EVT_per_Day_w/_x/_EVENTS
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(24).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(25).Text  'MTD_FULL____EVT_per_Day_w/_a/_events_(_%_of_days_in_comp_)
            strPrimary = Left(strPrimary, Len(strPrimary) - 1)  'Remove the last charecters from the string
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(25).Text = "N/A"
            End If

            strPrimary = grdVitalFactors.Items(i).Cells(26).Text   'MTD_FULL____CASES  x/$y__w/__y%_OatB
            strPrimary = Left(strPrimary, Len(strPrimary) - 1)  'Remove the last charecters from the string
            'Set the N/A if the values is equal to -999.
            If CDbl(strPrimary) = -999 Then
                grdVitalFactors.Items(i).Cells(26).Text = "N/A"
            End If

        Next

    End Sub

    Private Sub grdVitalFactors_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdVitalFactors.ItemDataBound
        Try

        Catch et As Exception
            lblMessage.Text = et.Message
            Me.Controls.Add(lblMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Page_Load has already loaded the data in this request, so this runs the load a second
    ''' time. It rebinds the unsorted goal and actual rows with their colours, which brings the
    ''' goal rows back after a sort, and hides the button again.
    ''' </summary>
    Private Sub btnShowGoals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowGoals.Click

        'Get Goals for all divisions
        Call Get_VitalFactors()

    End Sub

End Class
