' Stand-in for DevExpress XtraReports, which is commercial and served by no registry here. It
' holds only the members that src/ and the example use: no layout, fonts, paging or export.

Namespace DevExpress.XtraPrinting.Drawing
    Public Enum DirectionMode
        ForwardDiagonal
    End Enum
End Namespace

Namespace DevExpress.XtraReports.UI
    Public Class XRBinding
        Public Property PropertyName As String
        Public Property DataSource As Object
        Public Property DataMember As String
    End Class

    Public Class XRBindingCollection
        Inherits List(Of XRBinding)

        Public Overloads Function Add(propertyName As String, dataSource As Object, dataMember As String) As XRBinding
            Dim Binding As New XRBinding With {.PropertyName = propertyName, .DataSource = dataSource, .DataMember = dataMember}
            Add(Binding)
            Return Binding
        End Function
    End Class

    Public Class XRControl
        Public Property Text As String = ""
        Public ReadOnly Property DataBindings As New XRBindingCollection
    End Class

    Public Class XRLabel
        Inherits XRControl
    End Class

    Public Class XRTableCell
        Inherits XRControl
    End Class

    Public Class Band
        Public ReadOnly Property Controls As New List(Of XRControl)
    End Class

    Public Class ReportHeaderBand
        Inherits Band
    End Class

    Public Class ReportFooterBand
        Inherits Band
    End Class

    Public Class DetailReportBand
        Inherits Band
        Public Property DataSource As Object
        Public Property DataMember As String
    End Class

    Public Class XRWatermark
        Public Property Text As String = ""
        Public Property TextDirection As DevExpress.XtraPrinting.Drawing.DirectionMode
        Public Property ShowBehind As Boolean
        Public Property TextTransparency As Integer
        Public Property ForeColor As System.Drawing.Color
    End Class

    Public Class XtraReport
        Public ReadOnly Property Watermark As New XRWatermark
        Public ReadOnly Property Bands As New List(Of Band)
    End Class
End Namespace
