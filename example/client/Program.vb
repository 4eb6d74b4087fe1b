' Example: calls each operation of the VitalFactors Portal web service through the client library,
' for the login given on the command line, and prints the answers.
' Usage: mono VitalFactorsClient.exe LOGIN [SERVICE_URL]
Imports System.Data
Imports VitalFactorsPortal.WebParts.VitalFactorsPortalWS

Module Program
    Sub Main(ByVal args() As String)
        Dim ws As New VitalFactorsPortalWS
        If args.Length > 1 Then ws.Url = args(1)
        Console.WriteLine("IsUserAlowedIn: " & ws.IsUserAlowedIn(args(0)))
        ' The Begin/End pair: Begin returns at once, End waits for the answer.
        Print("GetDivisionsForUser", ws.EndGetDivisionsForUser(ws.BeginGetDivisionsForUser(args(0), Nothing, Nothing)))
        Dim periods As DataSet = ws.GetMonthAndYearForUser()
        Print("GetMonthAndYearForUser", periods)
        Dim latest As DataRow = periods.Tables(0).Rows(periods.Tables(0).Rows.Count - 1)
        Dim month As String = Array.IndexOf({"YTD", "JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC"}, latest(0)).ToString()
        Print("GetVitalFactorsForUser(" & month & ", " & latest(1) & ")", ws.GetVitalFactorsForUser(month, latest(1)))
        Print("GetVitalFactorsOrderByTotalRev(" & month & ", " & latest(1) & ")", ws.GetVitalFactorsOrderByTotalRev(month, latest(1)))
    End Sub

    Private Sub Print(ByVal title As String, ByVal ds As DataSet)
        Console.WriteLine(title & ":")
        For Each row As DataRow In ds.Tables(0).Rows
            Console.WriteLine("  " & String.Join(", ", row.ItemArray))
        Next
    End Sub
End Module
