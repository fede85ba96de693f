Option Explicit On 

Imports System.Data.SQLite

''' <summary>
''' Warns that EAN already belongs to another product. Callers set the public fields before showing
''' the form and read resultado after it closes.
''' </summary>
Public Class frmAvisoError
    Public bolArticuloPropio As Boolean
    Public codArticuloAnt As Integer
    Public codArticulo As Integer
    Public codEmpSond As String
    Public codPlantilla As Integer
    Public EAN As String
    Public resultado As Boolean


    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCerrar.Click
        Me.Close()
    End Sub

    Private Sub frmAvisoError_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress


        Select Case e.KeyChar


            Case Chr(Keys.Escape)

                ' Salir al Pulsar Escape.
                Close()

        End Select

    End Sub

    Private Sub cmdCerrar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdCerrar.KeyPress


        Select Case e.KeyChar


            Case Chr(Keys.Enter)

                Me.Close()

        End Select

    End Sub

    Private Sub cmdAceptar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdAceptar.KeyPress


        Select Case e.KeyChar


            Case Chr(Keys.Enter)

                cmdAceptar_Click(sender, e)

        End Select

    End Sub
    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        ' Actualizamos el Codigo de Artículo
        Dim cmd2 As SQLiteCommand = Nothing

        Dim mySQL2 As String = Nothing

        Try

            ' First clears this EAN from the same template's captures of other products, then
            ' moves the code to this product.
            mySQL2 = "UPDATE Cap_Sondeos SET NuevoEAN = '' WHERE Cod_Articulo <> '" & codArticulo.ToString() & "' AND NuevoEAN = @EAN AND Cod_Plantilla = " & codPlantilla.ToString()

            ' A este Objeto se le pasa como parámetros la instrucción SQL y la conexión a la Base de Datos.
            cmd2 = New SQLiteCommand(mySQL2, conAlrivan)
            cmd2.Parameters.AddWithValue("@EAN", If(EAN, ""))

            ' El método ExecuteNonQuery del Objeto Command, se usa para ejecutar un Comando (Insert, Delete, Update)
            ' e indica el número de filas afectadas (en este caso no se usa).
            cmd2.ExecuteNonQuery()

            ' Runs on conAlrivanM, not on the connection used by the previous update.
            mySQL2 = "UPDATE Articulos_CBarras_Competencia SET Cod_Articulo =  " & codArticulo.ToString() & " WHERE Cod_Barras = @EAN"

            ' A este Objeto se le pasa como parámetros la instrucción SQL y la conexión a la Base de Datos.
            cmd2.Dispose()
            cmd2 = New SQLiteCommand(mySQL2, conAlrivanM)
            cmd2.Parameters.AddWithValue("@EAN", If(EAN, ""))

            ' El método ExecuteNonQuery del Objeto Command, se usa para ejecutar un Comando (Insert, Delete, Update)
            ' e indica el número de filas afectadas (en este caso no se usa).
            cmd2.ExecuteNonQuery()


            ' Reached only when both updates succeed. On an SQLiteException resultado stays False
            ' and the form still closes.
            resultado = True
        Catch ExcepcionSQL As SQLiteException
            MsgBox(mySQL2) ' Para Pruebas
            MsgBox(ExcepcionSQL.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        Finally
            cmd2.Dispose()

        End Try

        ' Cerramos el Formulario.
        Me.Close()

    End Sub

    Private Sub frmAvisoError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only competitor codes can be moved; for the product's own code the dialog just warns.
        lblCambiar.Visible = Not bolArticuloPropio
        cmdAceptar.Enabled = Not bolArticuloPropio
        ' Reset on every load, so a reused form reports only this showing's outcome.
        resultado = False
    End Sub

End Class
