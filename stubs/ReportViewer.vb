' Stand-in for the report viewer, a renderer that is not rebuilt here: it renders no report and
' only paints the name of the report chosen through LocalReport.ReportEmbeddedResource.
Namespace Global.Microsoft.Reporting.WinForms

    Public Class ReportViewer
        Inherits Control

        Public ReadOnly Property LocalReport As New LocalReport()

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            TextRenderer.DrawText(e.Graphics, LocalReport.ReportEmbeddedResource, Font, ClientRectangle, ForeColor)
        End Sub
    End Class

    Public Class LocalReport
        Public Property ReportEmbeddedResource As String
    End Class

End Namespace
