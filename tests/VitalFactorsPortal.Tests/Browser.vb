' Opens the served pages and posts them back as a browser would: the hidden fields and the
' selected options taken from the previous response.
Imports System.Collections.Specialized
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Public Class Browser
    Public Const Site As String = "http://localhost:8080/"
    Public Html As String
    Private _url As Uri

    Public Sub Open(ByVal path As String)
        _url = New Uri(New Uri(Site), path)
        Using client As New WebClient
            Html = client.DownloadString(_url)
        End Using
    End Sub

    ''' <summary>Posts the form back for eventTarget, with fields given as name, value pairs.</summary>
    Public Sub PostBack(ByVal eventTarget As String, ByVal ParamArray fields() As String)
        Dim form As New NameValueCollection
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For Each m As Match In Regex.Matches(Html, "<select name=""([^""]*)""(?:(?!</select>)[\s\S])*?<option selected=""selected"" value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        form("__EVENTTARGET") = eventTarget
        For i As Integer = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        _url = New Uri(_url, WebUtility.HtmlDecode(Regex.Match(Html, "<form method=""post"" action=""([^""]*)""").Groups(1).Value))
        Using client As New WebClient
            Html = Encoding.UTF8.GetString(client.UploadValues(_url, form))
        End Using
    End Sub

    ''' <summary>The name of the control whose id ends with idEnd.</summary>
    Public Function ControlName(ByVal idEnd As String) As String
        Return Regex.Match(Html, "name=""([^""]*)""[^>]*id=""[^""]*" & idEnd & """").Groups(1).Value
    End Function

    ''' <summary>The postback target of the grid's header link for column.</summary>
    Public Function SortTarget(ByVal column As String) As String
        Return Regex.Match(Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">" & column & "</a>").Groups(1).Value
    End Function

    Public Function SelectedOption() As String
        Return Regex.Match(Html, "<option selected=""selected"" value=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>
    ''' The data rows of the table whose id ends with idEnd, each cell as its text, followed by
    ''' "@" and its background colour where it has one.
    ''' </summary>
    Public Function Grid(ByVal idEnd As String) As List(Of String())
        Dim table As String = Regex.Match(Html, "<table [^>]*id=""[^""]*" & idEnd & """[\s\S]*?</table>").Value
        Dim rows As New List(Of String())
        For Each row As Match In Regex.Matches(table, "<tr[^>]*>([\s\S]*?)</tr>")
            If row.Value.Contains("<th") OrElse row.Value.Contains("__doPostBack") Then Continue For
            rows.Add(Regex.Matches(row.Groups(1).Value, "<td(?: style=""([^""]*)"")?>([\s\S]*?)</td>").Cast(Of Match)().Select(
                Function(c) c.Groups(2).Value & If(c.Groups(1).Value.StartsWith("background-color:"), "@" & c.Groups(1).Value.Substring(17).TrimEnd(";"c), "")).ToArray())
        Next
        Return rows
    End Function
End Class
