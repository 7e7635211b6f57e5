' Stand-in for DevExpress XtraReports, which is commercial and served by no registry here. It
' holds only the members that src/ and the example use: no layout, fonts or paging.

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

        ' The text of this control for one row: the bound column ("Products.SNo" reads SNo),
        ' or the control's own text when it has no Text binding.
        Public Function TextFor(ByVal Row As DataRow) As String
            For Each Binding As XRBinding In DataBindings
                If Binding.PropertyName = "Text" Then Return Row(Binding.DataMember.Split("."c).Last()).ToString()
            Next
            Return Text
        End Function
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

        ' Writes the watermark, then each band's controls one per line; a detail report band
        ' gives one tab-separated line per row of its DataSource's DataMember table.
        Public Sub ExportToText(ByVal path As String)
            Dim Output As New StringBuilder
            If Watermark.Text <> "" Then Output.AppendLine(Watermark.Text)
            For Each Band As Band In Bands
                Dim Detail As DetailReportBand = TryCast(Band, DetailReportBand)
                If Detail Is Nothing Then
                    For Each Control As XRControl In Band.Controls
                        Output.AppendLine(Control.Text)
                    Next
                Else
                    For Each Row As DataRow In CType(Detail.DataSource, DataSet).Tables(Detail.DataMember).Rows
                        Output.AppendLine(String.Join(vbTab, Detail.Controls.Select(Function(Control) Control.TextFor(Row))))
                    Next
                End If
            Next
            File.WriteAllText(path, Output.ToString())
        End Sub
    End Class
End Namespace
