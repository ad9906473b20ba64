''' <summary>
''' Installs or updates a Lisp add-on for AutoCAD or ZWCAD, driven by settings and message strings
''' read from the "install" section through INI.Read. On load, the form picks install or update mode
''' depending on whether a registry path points at an existing folder, and it gathers candidate CAD
''' executables from three registry sources into ListBox1. The user fills TextBox1 with a CAD
''' executable, either from the list or through the file dialog, and sets the target folder in
''' TextBox3. Button2 then unpacks the data file, writes install.scr, launches the CAD with it, and
''' becomes a close button. When a license file exists, Button2 stays disabled until CheckBox1 is
''' ticked; license_file is shared with Button4.
''' </summary>
Public Class Form1
    Public license_file As String

    Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' The filter accepts only files named exactly acad.exe or zwcad.exe.
        OpenFileDialog1.Filter = "acad(zwcad)|acad.exe;zwcad.exe"
        OpenFileDialog1.FileName = ""

        Dim ret = OpenFileDialog1.ShowDialog
        If ret = Windows.Forms.DialogResult.OK Or ret = Windows.Forms.DialogResult.Yes Then
            TextBox1.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim info(9) As String
        Dim text_info As String
        Dim product_web As String
        Dim rgKey, rgKey1, rgKey2 As Microsoft.Win32.RegistryKey
        Dim sk1(), sk2() As String
        Dim itm, itm1 As String
        Dim display_name As String
        Dim install_path As String
        Dim target_folder As String = ""
        Dim installpath_value
        'читаем строковые ресурсы для сообщения
        info(0) = INI.Read("install", "string1")
        info(1) = INI.Read("install", "string2")
        info(2) = INI.Read("install", "string3")
        info(3) = INI.Read("install", "string4")
        info(4) = INI.Read("install", "string5")
        info(5) = INI.Read("install", "string6")
        info(6) = INI.Read("install", "string7")
        info(7) = INI.Read("install", "string8")
        info(8) = INI.Read("install", "string9")
        info(9) = INI.Read("install", "string10")
        license_file = INI.Read("install", "license_file")
        ' If a license file exists, installing is blocked until CheckBox1 is ticked; otherwise the
        ' license button and checkbox are hidden, and Button2 keeps its designer state.
        If System.IO.File.Exists(license_file) Then
            Button2.Enabled = False
        Else
            Button4.Visible = False
            CheckBox1.Visible = False
        End If

        ' string1 always starts the text, even when empty; each later non-empty string goes on its
        ' own line, so blank entries leave no empty lines.
        text_info = info(0)
        For i = 1 To 9
            If info(i) <> "" Then text_info = text_info & vbCrLf & info(i)
        Next i
        Try
            ' The INI value must be a full key path including its root hive. A missing INSTALLPATH
            ' value yields "", a missing key yields Nothing, and a malformed key path throws; all
            ' of these fall back to install mode.
            installpath_value = My.Computer.Registry.GetValue(INI.Read("install", "target_folder_reg"), "INSTALLPATH", "")
            If Not (installpath_value = Nothing) Then
                'путь для установки или обновления
                target_folder = installpath_value.ToString
                ' A recorded path whose folder no longer exists is treated as a fresh install.
                If Not System.IO.Directory.Exists(target_folder) Then
                    target_folder = ""
                End If
            End If
        Catch ex As Exception
        End Try
        ' An empty target_folder means install mode with the INI default path; otherwise the form
        ' shows update mode and keeps the existing folder.
        If target_folder = "" Then
            Label2.Text = "путь для установки"
            Me.Text = "Установка " & INI.Read("install", "product_name")
            Button2.Text = "Установить " & INI.Read("install", "product_name")
            TextBox3.Text = INI.Read("install", "target_folder")
        Else
            Label2.Text = "путь для обновления"
            Me.Text = "Обновление " & INI.Read("install", "product_name")
            Button2.Text = "Обновить " & INI.Read("install", "product_name")
            TextBox3.Text = target_folder
        End If


        TextBox2.Text = text_info
        product_web = INI.Read("install", "web")
        If product_web <> "" Then
            LinkLabel1.Text = product_web
        Else
            LinkLabel1.Visible = False
        End If
        'ищем CAD программы 
        'способ 1 - по проводнику (работает только в 32-разрядных CAD и Windows XP!)
        Try
            rgKey = My.Computer.Registry.ClassesRoot
            rgKey1 = rgKey.OpenSubKey("Local Settings\Software\Microsoft\Windows\Shell\MuiCache")
            sk1 = rgKey1.GetValueNames
            ' Each MuiCache value name is treated as a file path; only names containing zwcad.exe
            ' that exist on disk are listed.
            For Each itm1 In sk1
                If InStr(itm1.ToLower, "zwcad.exe") > 0 Then
                    If FileIO.FileSystem.FileExists(itm1) Then
                        If Not ListBox1.Items.Contains(itm1) Then ListBox1.Items.Add(itm1.ToLower)
                    End If
                End If
            Next itm1
        Catch ex As Exception
            'поиск в проводнике не удался, читаем раздел Classes\ ... 
        End Try
        'способ 2 - по ассоциации .lsp файлов
        Try
            rgKey = My.Computer.Registry.ClassesRoot
            rgKey1 = rgKey.OpenSubKey("LispFile\DefaultIcon")
            itm = rgKey1.GetValue(Nothing).ToString.ToLower
            If InStr(itm, "zwcad.exe") > 0 Then
                ' This cuts off the icon index after the executable. For "c:\z\zwcad.exe,0", InStr
                ' returns 6, and 6 + 8 = 14 characters gives "c:\z\zwcad.exe".
                If InStr(itm, "zwcad.exe,") > 0 Then itm = itm.Substring(0, InStr(itm, "zwcad.exe,") + 8)
                If FileIO.FileSystem.FileExists(itm) Then
                    If Not ListBox1.Items.Contains(itm) Then ListBox1.Items.Add(itm)
                End If
            End If
        Catch ex As Exception
            'поиск не удался, читаем следующий раздел
        End Try
        'способ 3 - из реестра
        rgKey = My.Computer.Registry.LocalMachine
        rgKey1 = rgKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products")
        sk1 = rgKey1.GetSubKeyNames
        For Each itm In sk1
            ' S-1-5-18 is the LocalSystem account, under which machine-wide Windows Installer
            ' products are recorded.
            rgKey2 = rgKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\" & itm & "\InstallProperties")
            Try
                sk2 = rgKey2.GetValueNames
                display_name = ""
                install_path = ""
                For Each itm1 In sk2
                    ' Name matching ignores case; a product lacking either value is skipped by the
                    ' check below.
                    If itm1.ToLower = "displayname" Then
                        display_name = rgKey2.GetValue(itm1)
                    End If
                    If itm1.ToLower = "installlocation" Then
                        install_path = rgKey2.GetValue(itm1).ToString.ToLower
                    End If

                Next itm1
                If display_name <> "" And install_path <> "" Then
                    If InStr(display_name.ToLower, "autocad") > 0 Then
                        ' The executable name is appended directly, so a match needs
                        ' InstallLocation to end with a backslash.
                        If FileIO.FileSystem.FileExists(install_path & "acad.exe") Then
                            If Not ListBox1.Items.Contains(install_path & "acad.exe") Then ListBox1.Items.Add(install_path & "acad.exe")
                        End If
                    End If
                    If InStr(display_name.ToLower, "zwcad") > 0 Then
                        If FileIO.FileSystem.FileExists(install_path & "zwcad.exe") Then
                            If Not ListBox1.Items.Contains(install_path & "zwcad.exe") Then ListBox1.Items.Add(install_path & "zwcad.exe")
                        End If
                    End If
                End If
                rgKey2.Close()
            Catch ex As Exception
                'поиск не увенчался успехом
            End Try
        Next itm
    End Sub

    
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' Choosing a detected CAD copies its path into TextBox1, which Button2 later validates and
        ' launches.
        TextBox1.Text = ListBox1.SelectedItem
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim copy_from_path As String
        Dim script As String
        copy_from_path = Application.StartupPath
        ' After a successful run this button reads "Закрыть", and End terminates the whole
        ' application.
        If Button2.Text = "Закрыть" Then
            End
        End If
        If TextBox1.Text = "" Then
            MsgBox("Не задан путь к CAD")
            Exit Sub
        End If
        If Not FileIO.FileSystem.FileExists(TextBox1.Text) Then
            MsgBox("Ошибка! Не найден исполняемый файл " & TextBox1.Text & " по указанному пути.")
            Exit Sub
        End If
        ' Trims one trailing backslash, so "C:\bridanex\" becomes "C:\bridanex" before paths are
        ' built from it.
        If TextBox3.Text <> "" AndAlso TextBox3.Text.Substring(TextBox3.Text.Length - 1) = "\" Then
            TextBox3.Text = TextBox3.Text.Substring(0, TextBox3.Text.Length - 1)
        End If
        'готовим к распаковке
        If FileIO.FileSystem.FileExists(copy_from_path & "\" & INI.Read("install", "data")) Then
            'файл с данными для установки найден
            If TextBox3.Text = "" Then
                MsgBox("Не задан путь для установки.")
                Exit Sub
            End If
            Try
                ' CreateDirectory also creates missing parent folders and does nothing if the
                ' folder already exists.
                FileIO.FileSystem.CreateDirectory(TextBox3.Text)
            Catch ex As Exception
                MsgBox("Ошибка! Не удалось создать папку " & TextBox3.Text)
                Exit Sub
            End Try
            If FileIO.FileSystem.DirectoryExists(TextBox3.Text) Then
                'распаковка файлов
                Dim put_installer As New installer_lisp_lib.files_to_file
                ' The data file next to the installer executable is passed with the target folder
                ' to the library's extract_pack_file.
                put_installer.extract_pack_file(copy_from_path & "\" & INI.Read("install", "data"), TextBox3.Text)
            End If
        Else
            MsgBox("Ошибка! Не найден файл " & INI.Read("install", "data"))
            Exit Sub
        End If
        If copy_from_path.Substring(copy_from_path.Length) <> "\" Then copy_from_path = copy_from_path & "\"
        'делаем файл (install.scr)
        FileOpen(1, TextBox3.Text & "\install.scr", OpenMode.Output)
        script = "(load """ & TextBox3.Text & "\" & INI.Read("install", "load_lsp") & """)"
        ' Lisp strings treat "\" as an escape, so it is doubled. For example, (load
        ' "C:\bridanex\main.lsp") becomes (load "C:\\bridanex\\main.lsp").
        script = script.Replace("\", "\\")
        PrintLine(1, script)
        ' This calls the configured Lisp function with the target folder. With run_lsp "setup" and
        ' folder C:\bridanex, the line becomes (setup "C:\\bridanex").
        script = "(" & INI.Read("install", "run_lsp") & " """ & TextBox3.Text & """)"
        script = script.Replace("\", "\\")
        PrintLine(1, script)
        FileClose(1)

        ' The chosen CAD executable is started with the /b switch and the quoted script path, so
        ' the CAD loads the Lisp file and runs the function written above.
        System.Diagnostics.Process.Start(TextBox1.Text, "/b """ & TextBox3.Text & "\install.scr""")
        ' Locking the inputs stops the paths from being changed after the CAD has been launched
        ' with them.
        Button1.Enabled = False
        Button3.Enabled = False
        TextBox1.Enabled = False
        TextBox3.Enabled = False
        ListBox1.Enabled = False
        Button2.Text = "Закрыть"

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim path_diag As New FolderBrowserDialog
        ' Cancelling the dialog leaves the current target path unchanged.
        Dim ret = path_diag.ShowDialog
        If ret = Windows.Forms.DialogResult.OK Then
            TextBox3.Text = path_diag.SelectedPath
            ' A bridanex subfolder is always appended to the chosen folder.
            TextBox3.Text = TextBox3.Text & "\bridanex"
            ' Choosing a drive root gives "C:\" & "\bridanex". The replacement collapses that to
            ' "C:\bridanex", and leaves the leading "\\" of a network path as it is.
            TextBox3.Text = TextBox3.Text.Replace("\\bridanex", "\bridanex")
        End If

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The shell opens the web text with its default handler.
        System.Diagnostics.Process.Start(LinkLabel1.Text)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The shell opens the license file with the application associated with its type.
        System.Diagnostics.Process.Start(license_file)
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Ticking the checkbox accepts the license and enables Button2, and unticking disables it
        ' again.
        If CheckBox1.Checked Then
            Button2.Enabled = True
        Else
            Button2.Enabled = False
        End If
    End Sub

End Class
