Imports System.Data.SqlClient
Imports Backup.Config

''' <summary>
''' Lists the databases of the server in Server, with check boxes; frmAdminBackup adds the
''' checked ones when the dialog ends with OK. The login is the one in the backup settings.
''' </summary>
Public Class frmSelectDB
    Public Property Server As String

    Private Sub frmSelectDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim cfg As New Config
            Using cn As New SqlConnection("server = " & Me.Server & "; Database=master; user=" & cfg.Login & "; pwd=" & cfg.Password)
                cn.Open()
                Using reader As SqlDataReader = New SqlCommand("SELECT name FROM sys.databases ORDER BY name", cn).ExecuteReader()
                    While reader.Read()
                        Me.lvwDataBase.Items.Add(reader.GetString(0), reader.GetString(0), "")
                    End While
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
