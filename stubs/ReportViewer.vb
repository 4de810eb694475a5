' Stand-in for DevExpress XtraReports' web controls: ReportViewer writes its Report as plain
' HTML, band by band, and ReportToolbar is an empty control.
Imports System.Web
Imports System.Web.UI
Imports DevExpress.XtraReports.UI

Namespace DevExpress.XtraReports.Web
    Public Class ReportToolbar
        Inherits Control
    End Class

    Public Class ReportViewer
        Inherits Control

        Public Property Report As XtraReport

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            If Report Is Nothing Then Return
            writer.Write("<div style=""white-space:pre-line;color:{0}"">", ColorTranslator.ToHtml(Report.ForeColor))
            For Each band As Band In Report.Bands
                If TypeOf band Is DetailBand Then
                    ' One table row a DataSource row, each cell showing the column it is bound to.
                    writer.Write("<table>")
                    ' This stub casts DataSource to a DataTable and reads only the first binding's
                    ' column, whereas DevExpress reports also bind to other list sources.
                    For Each row As DataRow In CType(Report.DataSource, DataTable).Rows
                        writer.Write("<tr>")
                        For Each control As XRControl In band.Controls
                            Dim value As Object = If(control.DataBindings.Count > 0, row(control.DataBindings(0).DataMember), control.Text)
                            writer.Write("<td>{0}</td>", HttpUtility.HtmlEncode(Convert.ToString(value)))
                        Next
                        writer.Write("</tr>")
                    Next
                    writer.Write("</table>")
                Else
                    For Each control As XRControl In band.Controls
                        If TypeOf control Is XRPictureBox Then
                            writer.Write("<img src=""{0}"" />", HttpUtility.HtmlAttributeEncode(CType(control, XRPictureBox).ImageUrl))
                        Else
                            writer.Write("<div>{0}</div>", HttpUtility.HtmlEncode(control.Text))
                        End If
                    Next
                End If
            Next
            ' Only the watermark's text and colour are written here. TextDirection, ShowBehind and
            ' TextTransparency are ignored, unlike DevExpress, which draws the watermark with
            ' them.
            If Report.Watermark.Text <> "" Then
                writer.Write("<div style=""color:{0}"">{1}</div>", ColorTranslator.ToHtml(Report.Watermark.ForeColor), HttpUtility.HtmlEncode(Report.Watermark.Text))
            End If
            writer.Write("</div>")
        End Sub
    End Class
End Namespace
