' Supplies the survey's allowed price-difference percentage and computes the percentage gap
' between two prices.
Imports System.Data.SQLite

Public Class clsComunSondeo

    Public Function Cargar_PorcentDifPVP() As Decimal

        Dim sSQL As String
        Dim SQLCmd As SQLiteCommand = Nothing
        Dim lector As SQLiteDataReader = Nothing

        Try

            ' Reads a single company parameter value. A missing row gives 0, and a SQLite error
            ' shows a message box and returns the default 0.
            sSQL = "SELECT Valor FROM Empresas_Parametros_Valores WHERE IdPrm= 458"
            SQLCmd = New SQLiteCommand(sSQL, conAlrivanM)

            lector = SQLCmd.ExecuteReader

            If lector.Read Then
                Cargar_PorcentDifPVP = CDec(lector("Valor"))
            Else
                Cargar_PorcentDifPVP = 0
            End If

            lector.Close()

        Catch exSQL As System.Data.SQLite.SQLiteException

            MsgBox(exSQL.Message, MsgBoxStyle.Critical, "Cargar_PorcentDifPVP")

        Finally
            If lector IsNot Nothing AndAlso Not lector.IsClosed Then
                lector.Close()
            End If
            If lector IsNot Nothing Then lector.Dispose()
            If SQLCmd IsNot Nothing Then SQLCmd.Dispose()

        End Try

    End Function

    Public Function Calcular_DifPrecio(ByVal precioNuevo As Decimal, ByVal precio As Decimal) As Decimal
        Dim PorcentDifPVP As Decimal
        ' Measures the gap relative to the old price: new 2.20 against old 2.00 gives 0.20 * 50 =
        ' 10. An old price of zero makes 100 / precio throw a division by zero.
        PorcentDifPVP = Math.Abs(precioNuevo - precio) * (100 / precio)

        Return PorcentDifPVP

    End Function

End Class
