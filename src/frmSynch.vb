' Edits and saves the backup and FTP synchronization settings held in the first row of
' modMain.dsSet.Setting. Load copies the stored values into the controls, and the change handlers
' keep dependent controls enabled and field values consistent. Apply first tests the FTP
' connection and remote folder path, then stores the network values and writes the whole data set
' to modMain.INIpath. The shared flag modMain.OpenedSynchForm is set at the end of Load and
' cleared on close, and object_Changed uses it to decide whether Apply becomes enabled.
Option Strict On

Public Class frmSynch

    Private Sub frmSynch_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing the flag means control events raised while the form is next loaded do not
        ' enable Apply.
        modMain.OpenedSynchForm = False
    End Sub

    Private Sub frmSave_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        chkAttach.Enabled = False
        txtLocal.Enabled = False
        btnApply.Enabled = False
        Dim enc As StringEncryption
        ' All reads and writes go through row 0, so the settings table must already hold at least
        ' one row.
        With modMain.dsSet.Setting(0)
            ' A null LocalPath is treated as unset settings and is filled with defaults: port 21,
            ' ConnType 1 (active mode in Apply's mapping) and serial-number sync only.
            If .IsLocalPathNull() Then
                .UseLocal = False
                .UseNetwork = False
                .ConnPort = 21
                .ConnType = 1
                .SynchSerNum = True
                .SynchVec = False
                .LocalPath = ""
            End If
            txtLocal.Text = .LocalPath
            ' Setting Checked fires ckbLocal_CheckedChanged, so a stored UseLocal of True with an
            ' empty path opens the folder dialog during Load.
            ckbLocal.Checked = .UseLocal
            ' A null BackupAttach reads as unchecked.
            chkAttach.Checked = Not .IsBackupAttachNull() AndAlso .BackupAttach
            ckbNetwork.Checked = .UseNetwork
            If .IsFTPserverNull() Then
                txtFTP.Text = "ftp.server.cz"
            ElseIf .FTPserver = "" Then
                txtFTP.Text = "ftp.server.cz"
            Else
                txtFTP.Text = .FTPserver
            End If
            If .IsUsernameNull() Then
                txtUser.Text = ""
            Else
                txtUser.Text = .Username
            End If
            If .IsPasswordNull() Then
                mtbPass.Text = ""
            Else
                ' The key string must match the one used in btnApply_Click, or the stored password
                ' will not decrypt.
                enc = New StringEncryption("InstZarukyTrial.exe")
                mtbPass.Text = enc.Decrypt(.Password)
            End If
            cbxType.SelectedIndex = .ConnType
            ' On these WinName values the mode is forced to index 0, which Apply maps to passive,
            ' and the user cannot change it.
            If modMain.WinName = "7" Or modMain.WinName = "Vista" Or modMain.WinName = "" Then
                cbxType.SelectedIndex = 0
                cbxType.Enabled = False
            End If
            nudPort.Value = .ConnPort
            If .IsConnStringNull() Then
                ' With no saved remote path, the default is server plus "/" plus the remote file
                ' name, e.g. "ftp.server.cz/" & RemoteXmlName.
                txtNetwork.Text = txtFTP.Text & "/" & modMain.RemoteXmlName
            ElseIf .ConnString = "" Then
                txtNetwork.Text = txtFTP.Text & "/" & modMain.RemoteXmlName
            Else
                txtNetwork.Text = .ConnString
            End If
            ckbSerNum.Checked = .SynchSerNum
            ckbVec.Checked = .SynchVec
            ' Set last, so the property changes made above do not enable Apply through
            ' object_Changed.
            modMain.OpenedSynchForm = True
        End With
    End Sub

    Private Sub ckbLocal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbLocal.CheckedChanged
        txtLocal.Enabled = ckbLocal.Checked
        chkAttach.Enabled = ckbLocal.Checked
        ' Ticking local backup with no path prompts for one at once.
        If ckbLocal.Checked And txtLocal.Text = "" Then
            proAskForPath()
        End If
    End Sub

    Private Sub txtLocal_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtLocal.MouseClick
        proAskForPath()
    End Sub

    Private Sub proAskForPath()
        Dim dlg As New FolderBrowserDialog
        dlg.Description = "Vyberte složku, kam se databáze bude zálohovat:"
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Rejects a folder equal to GetPath of the database path, because a backup cannot
            ' target the folder it backs up. On rejection the previous text is kept.
            If dlg.SelectedPath = modMain.GetPath(modMain.SDFpath) Then
                MessageBox.Show("Nemůžete zálohovat databázi do umístění zálohované databáze.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                txtLocal.Text = dlg.SelectedPath
            End If
        End If
    End Sub

    Private Sub ckbNetwork_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbNetwork.CheckedChanged
        txtNetwork.Enabled = ckbNetwork.Checked
        txtUser.Enabled = ckbNetwork.Checked
        mtbPass.Enabled = ckbNetwork.Checked
        txtFTP.Enabled = ckbNetwork.Checked
        cbxType.Enabled = ckbNetwork.Checked
        nudPort.Enabled = ckbNetwork.Checked
        ckbSerNum.Enabled = ckbNetwork.Checked
        ckbVec.Enabled = ckbNetwork.Checked
        ' Repeats the Load restriction, because enabling the network group would otherwise unlock
        ' the mode selector.
        If modMain.WinName = "7" Or modMain.WinName = "Vista" Or modMain.WinName = "" Then
            cbxType.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Locks or unlocks the network controls and Apply around the FTP test and shows the test state
    ''' in the title. DoEvents repaints before the blocking FTP calls run.
    ''' </summary>
    Private Sub onoff(ByVal SetOn As Boolean)
        txtNetwork.Enabled = SetOn
        txtUser.Enabled = SetOn
        mtbPass.Enabled = SetOn
        txtFTP.Enabled = SetOn
        cbxType.Enabled = SetOn
        nudPort.Enabled = SetOn
        ckbSerNum.Enabled = SetOn
        ckbVec.Enabled = SetOn
        If modMain.WinName = "7" Or modMain.WinName = "Vista" Or modMain.WinName = "" Then
            cbxType.Enabled = False
        End If
        btnApply.Enabled = SetOn
        Text = If(SetOn, "Ukládání", "Ukládání - probíhá test")
        Application.DoEvents()
    End Sub

    Private Sub txtNetwork_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNetwork.LostFocus
        ' Normalizes the remote file name: "ftp.abc.cz/dir/data.zip" becomes
        ' "ftp.abc.cz/dir/dataRem.zip", while "ftp.abc.cz/dir" gets "/" and RemoteXmlName
        ' appended. The check is case-insensitive, so "xREM.ZIP" is left as it is.
        If txtNetwork.Text.ToLower().EndsWith(".zip") Then
            If Not txtNetwork.Text.ToLower().EndsWith("rem.zip") Then
                txtNetwork.Text = txtNetwork.Text.Substring(0, txtNetwork.Text.Length - 4) & "Rem.zip"
            End If
        Else
            txtNetwork.Text &= If(txtNetwork.Text.EndsWith("/") Or txtNetwork.Text.EndsWith("\"), "", "/")
            txtNetwork.Text &= modMain.RemoteXmlName
        End If
    End Sub

    Private Sub txtFTP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFTP.LostFocus
        If txtFTP.Text <> "" Then
            txtNetwork.Text = txtNetwork.Text.Replace("\", "/")
            ' Swaps the leading host segment for the new server: "old.cz/dir/f.zip" with server
            ' "ftp.abc.cz" gives "ftp.abc.cz/dir/f.zip". A path with no slash, or one starting
            ' with a slash, is left unchanged.
            Dim pos As Integer = txtNetwork.Text.IndexOf("/")
            If pos > 0 Then
                Dim rest As String = txtNetwork.Text.Substring(pos, txtNetwork.Text.Length - pos)
                txtNetwork.Text = txtFTP.Text & rest
            End If
            ' Proposes a user name from the text after the first dot, e.g. "ftp.abc.cz" gives
            ' "abc.cz". Nothing is proposed when there is no dot, or when the dot is first or
            ' last.
            pos = txtFTP.Text.IndexOf(".")
            If pos > 0 And txtFTP.Text.Length > pos + 1 Then
                txtUser.Text = txtFTP.Text.Substring(pos + 1, txtFTP.Text.Length - pos - 1)
            End If
        End If
    End Sub

    Private Sub ckbSerNum_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbSerNum.CheckedChanged
        ' These two handlers ensure that at least one of the serial-number and vector options
        ' stays checked. Clearing one while the other is already clear re-checks the other.
        If Not ckbSerNum.Checked And Not ckbVec.Checked Then
            ckbVec.Checked = True
        End If
    End Sub

    Private Sub ckbVec_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbVec.CheckedChanged
        If Not ckbSerNum.Checked And Not ckbVec.Checked Then
            ckbSerNum.Checked = True
        End If
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim failed As Boolean = False
        Dim parts() As String
        Dim ftp As KFTP
        Dim enc As StringEncryption
        Dim found As Boolean
        Dim msg As String
        Dim folder As String
        Dim info As KFTP.SouborInfo
        Dim tempFile As String
        With modMain.dsSet.Setting(0)
            If ckbNetwork.Checked Then
                ' All four network fields are required; leaving early saves nothing, including the
                ' local settings.
                If txtNetwork.Text = "" Or txtUser.Text = "" Or mtbPass.Text = "" Or txtFTP.Text = "" Then
                    MessageBox.Show("Žádná pole nastavení synchronizace nesmí zůstat prázdná.", "Nastavení synchronizace", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                txtNetwork.Text = txtNetwork.Text.Replace("\", "/")
                parts = Split(txtNetwork.Text, "/")
                ' The last path segment becomes the remote file name for this session, e.g.
                ' "ftp.abc.cz/data/sub/f.zip" gives "f.zip".
                modMain.RemoteXmlName = parts(UBound(parts))
                onoff(False)
                ftp = New KFTP
                Try
                    If ftp.ConnectToServer(txtFTP.Text, Convert.ToInt32(nudPort.Value), If(cbxType.SelectedIndex = 1, KFTP.ConnectionModes.Active, KFTP.ConnectionModes.Passive), txtUser.Text, mtbPass.Text) Then
                        ' Walks the folders in order, skipping the host and the file name. The
                        ' example path enters "data" and then "sub", so each folder must exist
                        ' under the previous one.
                        For Each folder In parts
                            If folder <> txtFTP.Text And folder <> modMain.RemoteXmlName Then
                                If Not ftp.SetWorkingDir(folder) Then
                                    ftp.CloseConnection()
                                    onoff(True)
                                    MessageBox.Show("Adresář ´" & folder & "´ na FTP serveru neexistuje.", "Test připojení", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Sub
                                End If
                            End If
                        Next
                    Else
                        ftp.CloseConnection()
                        onoff(True)
                        MessageBox.Show("Nepodařilo se připojit k FTP serveru.", "Test připojení", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' The file is found only by an exact, case-sensitive name match in the listing
                    ' of the final working folder.
                    found = False
                    If ftp.GetFileList() IsNot Nothing Then
                        For Each info In ftp.GetFileList()
                            If info.Cesta = modMain.RemoteXmlName Then
                                found = True
                            End If
                        Next
                    End If
                    ' The network values are stored in the row only after a successful connection
                    ' and folder walk. Any exception skips them but still falls through to save
                    ' the local settings.
                    .UseNetwork = True
                    .FTPserver = txtFTP.Text
                    .Username = txtUser.Text
                    ' The password is kept encrypted with the same key that Load uses to decrypt
                    ' it.
                    enc = New StringEncryption("InstZarukyTrial.exe")
                    .Password = enc.Encrypt(mtbPass.Text)
                    .ConnType = cbxType.SelectedIndex
                    .ConnPort = Convert.ToInt32(nudPort.Value)
                    .ConnString = txtNetwork.Text
                    .SynchSerNum = ckbSerNum.Checked
                    .SynchVec = ckbVec.Checked
                    msg = "Test připojení byl úspěšný."
                    If found Then
                        If MessageBox.Show(msg & vbCrLf & vbCrLf & "Umístění již obsahuje databázi." & vbCrLf & "Provézt synchronizaci?", "Test připojení", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' The download goes to a fixed temp name. If the old copy cannot be
                            ' deleted, the test stops before it overwrites that copy or saves
                            ' anything.
                            tempFile = My.Computer.FileSystem.SpecialDirectories.Temp & "/ZarukyRem.sdf.zip"
                            If Not modMain.KillFile(tempFile, True) Then
                                ftp.CloseConnection()
                                onoff(True)
                                Exit Sub
                            End If
                            If ftp.GetFile(tempFile, modMain.RemoteXmlName) Then
                                ' The archive is unpacked into REMpath before the main form's
                                ' synchronization runs, and the temp archive is deleted in
                                ' between.
                                modMain.DecompressFile(tempFile, modMain.REMpath)
                                modMain.KillFile(tempFile, True)
                                My.Forms.frmMain.proSynchronize()
                            Else
                                MessageBox.Show("Databázi se nepodařilo stáhnout.", "Test připojení", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        End If
                    Else
                        MessageBox.Show(msg, "Test připojení", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        ' When no remote database exists yet, these flags are set instead of
                        ' synchronizing.
                        modMain.Synchronized = True
                        modMain.SaveCompleted = False
                    End If
                    ftp.CloseConnection()
                    onoff(True)
                Catch ex As Exception
                    ftp.CloseConnection()
                    onoff(True)
                    failed = True
                    MessageBox.Show(ex.Message, "Test připojení", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                End Try
            Else
                .UseNetwork = False
                ' Turning network sync off also discards the stored and typed password.
                .Password = ""
                mtbPass.Text = ""
            End If
            .UseLocal = ckbLocal.Checked
            .LocalPath = txtLocal.Text
            .BackupAttach = chkAttach.Checked
            Try
                ' The whole data set is written, so local and network changes are persisted
                ' together. Apply stays enabled after any failure so that the user can retry.
                modMain.dsSet.WriteXml(modMain.INIpath)
            Catch ex As Exception
                failed = True
                MessageBox.Show("Nastavení se nepodařilo uložit.", "Test ukládání", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End With
        If Not failed Then
            btnApply.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Any edit to a saved field re-enables Apply, but only after Load has finished, which the
    ''' OpenedSynchForm flag signals.
    ''' </summary>
    Private Sub object_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbLocal.CheckStateChanged, ckbNetwork.CheckStateChanged, txtLocal.TextChanged, txtNetwork.TextChanged, txtFTP.TextChanged, txtUser.TextChanged, cbxType.SelectedIndexChanged, nudPort.ValueChanged, ckbVec.CheckStateChanged, ckbSerNum.CheckStateChanged, chkAttach.CheckStateChanged
        If modMain.OpenedSynchForm Then
            btnApply.Enabled = True
        End If
    End Sub

End Class
