' Stand-in for DevExpress XtraReports (commercial, served by no registry here): a report is a
' list of bands holding controls, with only the members that the project calls. Its web
' ReportViewer renders it as plain HTML.
Namespace DevExpress.XtraPrinting.Drawing
    Public Enum DirectionMode
        ForwardDiagonal
    End Enum

    Public Class Watermark
        Public Property Text As String = ""
        Public Property TextDirection As DirectionMode
        Public Property ShowBehind As Boolean
        Public Property TextTransparency As Integer
        Public Property ForeColor As Color = Color.Black
    End Class
End Namespace

Namespace DevExpress.XtraReports.UI
    Public Class XtraReport
        Public Property DataSource As Object
        Public Property ForeColor As Color = Color.Black
        Public ReadOnly Property Watermark As New DevExpress.XtraPrinting.Drawing.Watermark
        Public ReadOnly Property Bands As New List(Of Band)
    End Class

    Public MustInherit Class Band
        Public ReadOnly Property Controls As New List(Of XRControl)
    End Class

    Public Class ReportHeaderBand
        Inherits Band
    End Class

    Public Class DetailBand
        Inherits Band
    End Class

    Public Class ReportFooterBand
        Inherits Band
    End Class

    Public Class XRControl
        Public Property Text As String = ""
        Public Property Height As Integer
        Public ReadOnly Property DataBindings As New XRBindingCollection
    End Class

    Public Class XRLabel
        Inherits XRControl
    End Class

    Public Class XRTableCell
        Inherits XRControl
    End Class

    Public Class XRPictureBox
        Inherits XRControl
        Public Property ImageUrl As String
    End Class

    ''' <summary>Binds a control's text to a column of the report's data source.</summary>
    Public Class XRBinding
        Public Property DataMember As String
    End Class

    Public Class XRBindingCollection
        Inherits List(Of XRBinding)

        Public Overloads Sub Add(propertyName As String, dataSource As Object, dataMember As String)
            Add(New XRBinding With {.DataMember = dataMember})
        End Sub
    End Class
End Namespace
