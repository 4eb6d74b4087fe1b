' Replacement of the VitalFactors Portal web service, which is not here: the operations that the
' client VitalFactorsPortalWS calls, each answer computed from App_Data/VitalFactors.xml.
Imports System.Data
Imports System.Web.Services

<WebService(Namespace:="http://tempuri.org/VFP/VitalFactorsPortal")> _
Public Class VitalFactorsPortalWS
    Inherits WebService

    Private Shared ReadOnly MonthCodes() As String = {"YTD", "JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC"}

    Private Function Data() As DataSet
        Dim ds As New DataSet
        ds.ReadXml(Server.MapPath("App_Data/VitalFactors.xml"))
        Return ds
    End Function

    ''' <summary>True when the login is one of the portal's users.</summary>
    <WebMethod()> Public Function IsUserAlowedIn(ByVal UserID As String) As Boolean
        For Each row As DataRow In Data().Tables("Users").Rows
            If row("Login") = UserID Then Return True
        Next
        Return False
    End Function

    ''' <summary>The login's divisions, one row each, in a table named Divisions.</summary>
    <WebMethod()> Public Function GetDivisionsForUser(ByVal UserID As String) As DataSet
        Dim result As New DataSet
        Dim divisions As DataTable = result.Tables.Add("Divisions")
        divisions.Columns.Add("Division")
        For Each row As DataRow In Data().Tables("Users").Rows
            If row("Login") = UserID AndAlso Not IsDBNull(row("Division")) Then divisions.Rows.Add(row("Division"))
        Next
        Return result
    End Function

    ''' <summary>One row per period that has data, oldest first: month code, then year.</summary>
    <WebMethod()> Public Function GetMonthAndYearForUser() As DataSet
        Dim periods As DataTable = New DataView(Data().Tables("VitalFactors"), "", "Year, Month", DataViewRowState.CurrentRows).ToTable(True, "Month", "Year")
        Dim result As New DataSet
        Dim table As DataTable = result.Tables.Add("MonthAndYear")
        table.Columns.Add("Month")
        table.Columns.Add("Year")
        For Each row As DataRow In periods.Rows
            table.Rows.Add(MonthCodes(row("Month")), row("Year"))
        Next
        Return result
    End Function

    ''' <summary>Month is "0" for the year to date, else "1" to "12".</summary>
    <WebMethod()> Public Function GetVitalFactorsForUser(ByVal Month As String, ByVal Year As String) As DataSet
        Return Period(Month, Year, "")
    End Function

    <WebMethod()> Public Function GetVitalFactorsOrderByTotalRev(ByVal Month As String, ByVal Year As String) As DataSet
        Return Period(Month, Year, "TotalRev DESC, Division, RowType DESC")
    End Function

    ''' <summary>
    ''' The period's rows in a table named VitalFactors, each division's goal row before its actual
    ''' row, in the given order; the Month and Year columns stay behind.
    ''' </summary>
    Private Function Period(ByVal Month As String, ByVal Year As String, ByVal sort As String) As DataSet
        Dim all As DataTable = Data().Tables("VitalFactors")
        Dim rows As DataTable = all.Clone()
        For Each row As DataRow In all.Rows
            If row("Month").ToString() = Month AndAlso row("Year").ToString() = Year Then rows.ImportRow(row)
        Next
        rows.Columns.Remove("Month")
        rows.Columns.Remove("Year")
        Dim result As New DataSet
        result.Tables.Add(New DataView(rows, "", sort, DataViewRowState.CurrentRows).ToTable("VitalFactors"))
        Return result
    End Function
End Class
