Imports Microsoft.Reporting.WinForms

''' <summary>The chart window: its report viewer fills it.</summary>
Public Class frmGrafico
    Inherits Form

    Friend ReadOnly ReportViewer1 As New ReportViewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Gráfico de ventas por empleado"
        Size = New Size(800, 600)
        Controls.Add(ReportViewer1)
    End Sub
End Class
