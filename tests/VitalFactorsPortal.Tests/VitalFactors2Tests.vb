' The VitalFactors2 web part and its VitalFactors2UI control in the spread grid, through the
' example page as served; the page holds the VitalFactors web part first.
Imports System.Text.RegularExpressions
Imports Xunit

Public Class VitalFactors2Tests
    ''' <summary>
    ''' ctl01 is the user control, because the web part adds lblValidUser first and that label takes
    ''' ctl00.
    ''' </summary>
    Private Const GridId As String = "VitalFactors2Part_ctl01_grdVitalFactors"
    Private ReadOnly browser As New Browser

    ''' <summary>
    ''' Grid skips the th header row, and with no row header cell 0 is the Division column, followed
    ''' by RowType and YTD_Monthly.
    ''' </summary>
    Private Function Rows() As String()
        Return browser.Grid(GridId).Select(Function(r) r(0) & " " & r(1) & " " & r(2)).ToArray()
    End Function

    <Fact> Public Sub ShowsTheUsersDivisionsInTheFormattedGrid()
        browser.Open("?login=jsmith")
        ' The search is limited to VitalFactors2's select, because the VitalFactors part earlier
        ' on the page has its own date selector.
        Assert.Contains("<option selected=""selected"" value=""FEB - 2005"">FEB - 2005</option>", Regex.Match(browser.Html, "<select name=""VitalFactors2Part[\s\S]*?</select>").Value)
        Assert.Equal({"Atlanta Goal 100", "Atlanta Actual 95", "Boston Goal 100", "Boston Actual 120"}, Rows())
        ' Format_Grid: 700 pixels wide, no row header, the first two columns narrow and centred.
        Assert.Contains("<table id=""" & GridId & """ style=""width:700px;"">", browser.Html)
        Assert.Matches("<tr>\s*<th style=""width:50px;text-align:center;"">Division</th><th style=""width:50px;text-align:center;"">RowType</th><th>YTD_Monthly</th>", browser.Html)
        Assert.Contains("<td style=""width:50px;text-align:center;"">Boston</td><td style=""width:50px;text-align:center;"">Actual</td><td>120</td>", browser.Html)
    End Sub

    <Fact> Public Sub PickingAMonthShowsThatPeriod()
        browser.Open("?login=jsmith")
        ' The event target is the drop-down's name with $ separators, and the name, value pair
        ' overrides the option read as selected from the page.
        browser.PostBack("VitalFactors2Part$ctl01$ddlDateSelector", "VitalFactors2Part$ctl01$ddlDateSelector", "JAN - 2005")
        Assert.Equal({"Atlanta Goal 100", "Atlanta Actual 61", "Boston Goal 100", "Boston Actual 99"}, Rows())
    End Sub

    <Fact> Public Sub AMonthWithoutTheUsersRowsKeepsTheSelectorForAnother()
        browser.Open("?login=tgreen")
        Assert.Contains("There is no vital factor data available for Division(s) Chicago Heights.", browser.Html)
        Assert.Empty(Rows())
        ' The selector is still shown beside the no-data message, so a period that holds Chicago
        ' Heights rows can still be picked.
        browser.PostBack("VitalFactors2Part$ctl01$ddlDateSelector", "VitalFactors2Part$ctl01$ddlDateSelector", "YTD - 2005")
        Assert.Equal({"Chicago Heights Goal 100", "Chicago Heights Actual 70"}, Rows())
    End Sub

    <Fact> Public Sub AUserWithoutDivisionsGetsTheNoDataMessage()
        browser.Open("?login=nodiv")
        ' There are two matches, one from each web part, and with no divisions the list before the
        ' full stop is empty.
        Assert.Equal(2, Regex.Matches(browser.Html, "There is no vital factor data available for Division\(s\) \.").Count)
        Assert.Empty(Rows())
    End Sub

    <Fact> Public Sub ALoginThatIsNoUserIsRefused()
        browser.Open("?login=intruder")
        ' Each web part makes its own access check, so each one prints the refusal.
        Assert.Equal(2, Regex.Matches(browser.Html, "Sorry\.\.\.").Count)
    End Sub
End Class
