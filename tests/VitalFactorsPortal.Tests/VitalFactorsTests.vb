' The VitalFactors web part and its VitalFactorsUI control, through the example page as served.
Imports Xunit

Public Class VitalFactorsTests
    Private Const GridId As String = "VitalFactors1_ctl01_grdVitalFactors"
    Private ReadOnly browser As New Browser

    Private Function Rows() As String()
        Return browser.Grid(GridId).Select(Function(r) r(1) & " " & r(2)).ToArray()
    End Function

    <Fact> Public Sub ShowsTheUsersDivisionsForTheLatestPeriod()
        browser.Open("?login=jsmith")
        Assert.Contains("Welcome jsmith", browser.Html)
        Assert.Contains("<option value=""YTD - 2005"">", browser.Html)
        Assert.Equal("FEB - 2005", browser.SelectedOption())
        Assert.Equal({"Atlanta Goal", "Atlanta Actual", "Boston Goal", "Boston Actual"}, Rows())
        Dim grid = browser.Grid(GridId)
        Assert.Equal({"<img src=""/_layouts/images/BLANK.ICO"" />", "<img src=""/_layouts/images/FACE03.JPG"" />"}, {grid(0)(0), grid(1)(0)})
        Assert.Equal("N/A", grid(1)(7))
        Assert.DoesNotContain("Show Goals", browser.Html)
    End Sub

    <Fact> Public Sub PickingAMonthShowsThatPeriod()
        browser.Open("?login=jsmith")
        Dim dropDown As String = browser.ControlName("ddlDateSelector")
        browser.PostBack(dropDown, dropDown, "JAN - 2005")
        Assert.Equal("JAN - 2005", browser.SelectedOption())
        Assert.Equal({"Atlanta Goal", "Atlanta Actual", "Boston Goal", "Boston Actual"}, Rows())
        Assert.Equal("61@Tomato", browser.Grid(GridId)(1)(3))
    End Sub

    ''' <summary>tgreen's one division, Chicago Heights, has rows in YTD 2005 alone; Chicago's never show.</summary>
    <Fact> Public Sub AMonthWithoutTheUsersRowsKeepsTheSelectorForAnother()
        browser.Open("?login=tgreen")
        Assert.Contains("There is no vital factor data available for Division(s) Chicago Heights.", browser.Html)
        Assert.Empty(Rows())
        Dim dropDown As String = browser.ControlName("ddlDateSelector")
        browser.PostBack(dropDown, dropDown, "YTD - 2005")
        Assert.Equal({"Chicago Heights Goal", "Chicago Heights Actual"}, Rows())
    End Sub

    <Fact> Public Sub SortingDropsGoalsAndTogglesDirectionUntilShowGoals()
        browser.Open("?login=jsmith")
        browser.PostBack(browser.SortTarget("YTD_Monthly"))
        Assert.Equal({"Boston Actual", "Atlanta Actual"}, Rows())
        Dim sorted = browser.Grid(GridId)
        Assert.Equal({"120", "N/A"}, {sorted(0)(3), sorted(1)(7)})
        Assert.Contains("value=""Show Goals""", browser.Html)
        browser.PostBack(browser.SortTarget("YTD_Monthly"))
        Assert.Equal({"Atlanta Actual", "Boston Actual"}, Rows())
        browser.PostBack("", browser.ControlName("btnShowGoals"), "Show Goals")
        Assert.Equal({"Atlanta Goal", "Atlanta Actual", "Boston Goal", "Boston Actual"}, Rows())
        Assert.Equal("95@LightGreen", browser.Grid(GridId)(1)(3))
        Assert.DoesNotContain("Show Goals", browser.Html)
    End Sub

    <Fact> Public Sub AUserWithoutDivisionsGetsTheNoDataMessage()
        browser.Open("?login=nodiv")
        Assert.Contains("There is no vital factor data available for Division(s) .", browser.Html)
        Assert.DoesNotContain("<select", browser.Html)
    End Sub

    <Fact> Public Sub ALoginThatIsNoUserIsRefused()
        browser.Open("?login=intruder")
        Assert.Contains("Sorry...", browser.Html)
        Assert.Contains("you are not authorized to view the infomation on this page.", browser.Html)
        Assert.DoesNotContain("Welcome", browser.Html)
    End Sub

    <Fact> Public Sub AWebPartWithoutServiceUrlAsksForIt()
        browser.Open("NoUrl.aspx?login=jsmith")
        Assert.Contains("This web part requires a URL to the VitalFactors Portal web service.", browser.Html)
    End Sub

    ''' <summary>FEB 2005: Atlanta's actual row is grid row 1, Boston's row 3; cell k is data column k - 1.</summary>
    <Fact> Public Sub ColoursActualCellsAgainstTheirGoals()
        browser.Open("?login=jsmith")
        Dim grid = browser.Grid(GridId)
        ' Percentage bands: 95 and 90 green, 80 and 70 khaki, 50 tomato; "92%" strips its sign.
        Assert.Equal({"95@LightGreen", "80@Khaki", "50@Tomato", "45@LightGreen", "7@Khaki", "92%@LightGreen"}, {grid(1)(3), grid(1)(4), grid(1)(5), grid(1)(8), grid(1)(9), grid(1)(11)})
        ' A zero goal counts as 1, so an actual 0 is 0 per cent.
        Assert.Equal("0@Tomato", grid(1)(6))
        ' At or below the goal green, above it tomato.
        Assert.Equal({"5@LightGreen", "12%@Tomato", "6@Tomato"}, {grid(1)(17), grid(1)(18), grid(3)(17)})
        ' Cells 21 and 25 the other way round: below the goal tomato, at or above it green.
        Assert.Equal({"70%@Tomato", "85%@LightGreen", "95%@LightGreen", "85%@Tomato"}, {grid(1)(21), grid(3)(21), grid(1)(25), grid(3)(25)})
        ' Cell 24 strictly: equal to the goal is tomato, below it green.
        Assert.Equal({"10@Tomato", "9@LightGreen"}, {grid(1)(24), grid(3)(24)})
        ' -999 and -999% show as N/A, uncoloured; goal cells stay plain.
        Assert.Equal({"N/A", "N/A", "N/A", "100"}, {grid(1)(7), grid(1)(20), grid(3)(8), grid(0)(3)})
    End Sub
End Class
