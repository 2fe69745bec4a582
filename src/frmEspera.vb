Imports System.Data.OleDb
Imports Utilidades

''' <summary>
''' With aviso False, the "please wait" window, shown modeless while a chart is filled and closed
''' by Cerrar. With aviso True, the modal notice that the chart is ready, closed by its Aceptar
''' button. The connection and the language are the host's; these texts are the Spanish ones.
''' </summary>
Public Class frmEspera
    Inherits Form

    Public Sub New(ByVal conexion As OleDbConnection, ByVal posicion As Point, ByVal tamaño As Size, ByVal colores As Colorear, ByVal medidas As Redimensionar, ByVal idioma As String, ByVal aviso As Boolean)
        Text = "Gráficos"
        ControlBox = False
        Dim mensaje As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        Controls.Add(mensaje)
        If aviso Then
            mensaje.Text = "El gráfico está listo."
            Dim aceptar As New Button With {.Text = "Aceptar", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Controls.Add(aceptar)
            AcceptButton = aceptar
        Else
            mensaje.Text = "Preparando el gráfico, espere por favor..."
        End If
        colores.Aplicar(Me)
        medidas.Aplicar(Me, posicion, tamaño)
    End Sub

    Public Sub Cerrar()
        Close()
    End Sub
End Class
