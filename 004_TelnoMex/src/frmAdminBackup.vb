' Edits backup settings: general values (company, server, e-mail) and per-database options (backup
' name, target folder, days, enabled, e-mail on error), read from and written through Config. Load
' fills the database list; selecting an item first saves the fields of the previous selection,
' then loads the new one. strLastSelectedDb ties the editor fields to a database name, and the
' enabled flag is kept as 0 or 1 in btnDesHabilitar.Tag. Closing, adding databases and changing
' the selection all save first.
Imports Backup.Config
Public Class frmAdminBackup
    ''' <summary>
    ''' Name of the database the editor fields belong to; while Nothing, SaveDataBaseConfig saves
    ''' only the general values.
    ''' </summary>
    Private strLastSelectedDb As String

    Private Sub frmAdminBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Dim cfg As New Config
            Me.txtCompany.Text = cfg.Company
            Me.txtServer.Text = cfg.Server
            Me.txtEMail.Text = cfg.EMail
            For Each dbCfg As ConfigDB In cfg.GetAllConfigDB
                ' Key and text are both the database name, so IndexOfKey and RemoveByKey can find
                ' items by name.
                Me.lvwDataBase.Items.Add(dbCfg.DBName, dbCfg.DBName, "")
            Next
            cfg = Nothing
            ' With company and server already filled in, the form opens on the database tab.
            If Me.txtCompany.Text.Length <> 0 And Me.txtServer.Text.Length <> 0 Then
                Me.TabControl1.SelectedIndex = 1
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs even after a load error; selecting the first item raises SelectedIndexChanged,
        ' which fills the editor for that database.
        InitControls()
    End Sub

    Private Sub InitControls()
        If lvwDataBase.Items.Count > 0 Then
            Me.lvwDataBase.Items.Item(0).Selected = True
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The cancel button still saves everything before closing.
        SaveDataBaseConfig()
        Me.Close()
    End Sub

    Private Sub SaveDataBaseConfig()
        Try
            Dim cfg As New Config
            If Me.strLastSelectedDb IsNot Nothing Then
                ' Tag = 1 turns the button's 0/1 state into the enabled Boolean; the days value is
                ' narrowed to Short.
                cfg.SaveConfigDataBase(Me.strLastSelectedDb, Me.txtBackupName.Text, Me.txtTarget.Text, CShort(Me.nudDays.Value), Me.btnDesHabilitar.Tag = 1, Me.chkSendEmail.Checked)
            End If
            cfg.Server = Me.txtServer.Text
            cfg.Company = Me.txtCompany.Text
            cfg.EMail = Me.txtEMail.Text
            cfg.SaveConfigGeneral()
            cfg = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnDesHabilitar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDesHabilitar.Click
        ' Tag 0 means disabled; the button text shows the action a click would take.
        If Me.btnDesHabilitar.Tag = 0 Then
            Me.btnDesHabilitar.Tag = 1
            Me.btnDesHabilitar.Text = "Deshabilitar"
        Else
            Me.btnDesHabilitar.Tag = 0
            Me.btnDesHabilitar.Text = "Habilitar"
        End If
    End Sub

    Private Sub lvwDataBase_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwDataBase.SelectedIndexChanged
        Try
            Dim cfg As New Config
            ' The fields still hold the previous database, so they are saved under its name before
            ' being overwritten.
            If Me.strLastSelectedDb IsNot Nothing Then
                SaveDataBaseConfig()
            End If
            If Me.lvwDataBase.SelectedItems.Count > 0 Then
                Dim cfgDB As ConfigDB = cfg.GetConfigDB(Me.lvwDataBase.SelectedItems.Item(0).Text)
                ' A database with no stored settings gets defaults: 1 day, enabled, e-mail on
                ' error, backup name equal to the database name.
                If cfgDB Is Nothing Then
                    cfgDB = New ConfigDB
                    cfgDB.DBName = Me.lvwDataBase.SelectedItems.Item(0).Text
                    cfgDB.Days = 1
                    cfgDB.Enabled = True
                    cfgDB.SendMailErrorMsg = True
                    cfgDB.BackupName = cfgDB.DBName
                End If
                ' Cleared while the fields load, so if a step throws, the half-filled fields are
                ' tied to no database and are not saved under a name.
                Me.strLastSelectedDb = Nothing
                Me.txtBackupName.Text = cfgDB.BackupName
                Me.txtTarget.Text = cfgDB.Target
                nudDays.Value = cfgDB.Days
                Me.chkSendEmail.Checked = cfgDB.SendMailErrorMsg
                Me.btnDesHabilitar.Tag = IIf(cfgDB.Enabled, 1, 0)
                Me.btnDesHabilitar.Text = IIf(cfgDB.Enabled, "Deshabilitar", "Habilitar")
                ' Set only after every field holds this database's values.
                Me.strLastSelectedDb = cfgDB.DBName
                cfgDB = Nothing
                cfg = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ResetControls()
        ' Blanks the editor once the list is empty, with the state shown as disabled.
        Me.txtBackupName.Text = ""
        Me.txtTarget.Text = ""
        Me.nudDays.Value = 0
        Me.chkSendEmail.Checked = False
        Me.btnDesHabilitar.Tag = 0
        Me.btnDesHabilitar.Text = "Habilitar"
    End Sub

    Private Sub btnBrowse_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        With Me.FolderBrowserDialog1

            .ShowNewFolderButton = True
            ' The prompt shows which database the folder is for.
            .Description = "Seleccione la carpeta donde desea depositar las salvas de la base de datos: " & Me.strLastSelectedDb
            If DialogResult.OK = .ShowDialog Then
                Me.txtTarget.Text = .SelectedPath
            End If

        End With
    End Sub

    Private Sub btnAddDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDB.Click
        ' Saving first keeps current edits and writes the server name before the selection dialog.
        SaveDataBaseConfig()
        If Me.txtServer.Text = "" Then
            MessageBox.Show("Debe especificar el servidor de sql.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.TabControl1.SelectedIndex = 0
            Me.txtServer.Focus()
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New frmSelectDB
        frm.Server = Me.txtServer.Text
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each item As ListViewItem In frm.lvwDataBase.CheckedItems
                ' Checked databases are added only when their name is not already a key in the
                ' list.
                If Me.lvwDataBase.Items.IndexOfKey(item.Text) = -1 Then
                    Me.lvwDataBase.Items.Add(item.Text, item.Text, "")
                End If
            Next
            If Me.lvwDataBase.Items.Count > 0 Then
                ' Selecting the first item loads its settings through SelectedIndexChanged.
                Me.lvwDataBase.Items.Item(0).Selected = True
            End If
        End If
        frm.Dispose()
        frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnQuitar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuitar.Click
        Try
            Dim cfg As New Config
            If Me.strLastSelectedDb IsNot Nothing Then
                If DialogResult.Yes = MessageBox.Show("¿Esta seguro que desea quitar la base de datos:" & Me.strLastSelectedDb & "?", "Confirmación", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                    ' Removed from the stored config first, then from the list.
                    cfg.RemoveConfigDB(Me.strLastSelectedDb)
                    Dim strKey As String = Me.strLastSelectedDb
                    ' Cleared before RemoveByKey, so a selection change raised by the removal does
                    ' not save the removed database back into the config.
                    Me.strLastSelectedDb = Nothing
                    Me.lvwDataBase.Items.RemoveByKey(strKey)
                    ' After the last database is removed, no item is left to refill the editor, so
                    ' it is blanked.
                    If Me.lvwDataBase.Items.Count = 0 Then
                        ResetControls()
                    End If
                End If

                cfg = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
