' Small working replacement of FarPoint.Web.Spread's FpSpread: renders the bound table as an HTML
' table, a header row of column names, a row-header column of row numbers unless
' RowHeader.Visible is False, and the widths and alignments set on sheet 0's columns.
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class FpSpread
    Inherits WebControl

    Public DataSource As Object
    Public ReadOnly RowHeader As New RowHeader
    Public ReadOnly Sheets As New List(Of SheetView) From {New SheetView}
    Private _table As DataTable

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Table)
    End Sub

    Public Overrides Sub DataBind()
        MyBase.DataBind()
        ' Only a DataTable can be bound here, because a DataSet source throws on this cast; the
        ' FarPoint control also binds a DataSet directly.
        _table = CType(DataSource, DataTable)
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        If _table Is Nothing Then Return
        writer.RenderBeginTag(HtmlTextWriterTag.Tr)
        If RowHeader.Visible Then RenderCell(writer, HtmlTextWriterTag.Th, Nothing, "")
        For Each column As DataColumn In _table.Columns
            RenderCell(writer, HtmlTextWriterTag.Th, Sheets(0).Columns(column.Ordinal), column.ColumnName)
        Next
        writer.RenderEndTag()
        For i As Integer = 0 To _table.Rows.Count - 1
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            If RowHeader.Visible Then RenderCell(writer, HtmlTextWriterTag.Th, Nothing, (i + 1).ToString())
            For Each column As DataColumn In _table.Columns
                RenderCell(writer, HtmlTextWriterTag.Td, Sheets(0).Columns(column.Ordinal), _table.Rows(i)(column).ToString())
            Next
            writer.RenderEndTag()
        Next
    End Sub

    Private Sub RenderCell(ByVal writer As HtmlTextWriter, ByVal tag As HtmlTextWriterTag, ByVal column As Column, ByVal text As String)
        If Not column Is Nothing Then
            If column.Width > 0 Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, column.Width & "px")
            If column.HorizontalAlign <> HorizontalAlign.NotSet Then writer.AddStyleAttribute(HtmlTextWriterStyle.TextAlign, column.HorizontalAlign.ToString().ToLower())
        End If
        writer.RenderBeginTag(tag)
        writer.WriteEncodedText(text)
        writer.RenderEndTag()
    End Sub
End Class

Public Class RowHeader
    Public Visible As Boolean = True
End Class

Public Class SheetView
    Private ReadOnly _columns As New Dictionary(Of Integer, Column)

    Public ReadOnly Property Columns(ByVal index As Integer) As Column
        Get
            If Not _columns.ContainsKey(index) Then _columns(index) = New Column
            Return _columns(index)
        End Get
    End Property
End Class

Public Class Column
    Public Width As Integer
    Public HorizontalAlign As HorizontalAlign
End Class
