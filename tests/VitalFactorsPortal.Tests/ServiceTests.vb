' Through the client library against the running service replacement (./build.sh test starts it).
Imports System.Data
Imports Xunit
Imports VitalFactorsPortal.WebParts.VitalFactorsPortalWS

Public Class ServiceTests
    ''' <summary>
    ''' No Url is set, so every call goes to the endpoint built into the client proxy.
    ''' </summary>
    Private ReadOnly ws As New VitalFactorsPortalWS

    ''' <summary>
    ''' Turns each row into the values at the given column positions, joined by a space. For
    ''' example, columns 0 and 1 of Atlanta's goal row give "Atlanta Goal".
    ''' </summary>
    Private Shared Function Rows(ByVal table As DataTable, ParamArray columns() As Integer) As String()
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", columns.Select(Function(c) r(c)))).ToArray()
    End Function

    <Fact> Public Sub AllowsOnlyThePortalsUsers()
        Assert.True(ws.IsUserAlowedIn("jsmith"))
        ' nodiv passes because the service matches on Login alone, whatever the row's Division
        ' holds.
        Assert.True(ws.IsUserAlowedIn("nodiv"))
        Assert.False(ws.IsUserAlowedIn("intruder"))
    End Sub

    <Fact> Public Sub AnswersThroughTheBeginEndPair()
        Assert.False(ws.EndIsUserAlowedIn(ws.BeginIsUserAlowedIn("intruder", Nothing, Nothing)))
    End Sub

    <Fact> Public Sub GivesTheLoginsDivisions()
        Assert.Equal({"Atlanta", "Boston"}, Rows(ws.GetDivisionsForUser("jsmith").Tables("Divisions"), 0))
        ' The Divisions table is still returned but is empty, since the service skips Users rows
        ' whose Division is null.
        Assert.Empty(Rows(ws.GetDivisionsForUser("nodiv").Tables("Divisions"), 0))
    End Sub

    <Fact> Public Sub GivesThePeriodsOldestFirst()
        ' YTD comes first because the service sorts by Year and then Month, and month 0 maps to
        ' the code YTD.
        Assert.Equal({"YTD 2005", "JAN 2005", "FEB 2005"}, Rows(ws.GetMonthAndYearForUser().Tables(0), 0, 1))
    End Sub

    <Fact> Public Sub GivesAPeriodsRowsGoalBeforeActual()
        Dim table As DataTable = ws.GetVitalFactorsForUser("1", "2005").Tables("VitalFactors")
        Assert.Equal({"Atlanta Goal", "Atlanta Actual", "Chicago Goal", "Chicago Actual", "Boston Goal", "Boston Actual"}, Rows(table, 0, 1))
        Assert.Equal("61", table.Rows(1)("YTD_Monthly").ToString())
    End Sub

    <Fact> Public Sub OrdersDivisionsByTotalRevenue()
        ' The sort ends with RowType DESC, which puts Goal before Actual within each division.
        Assert.Equal({"Chicago Goal", "Chicago Actual", "Boston Goal", "Boston Actual", "Atlanta Goal", "Atlanta Actual"},
                     Rows(ws.GetVitalFactorsOrderByTotalRev("2", "2005").Tables("VitalFactors"), 0, 1))
    End Sub
End Class
