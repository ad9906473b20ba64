Imports System.IO
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

' Each test writes setup.ini beside the test's program (Application.StartupPath), as the program
' reads it, and shows Form1 so that Form1_Load runs.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Per-product keys go below this path through Product and are removed in the CAD-list test's
    ''' Finally block. The constructor only makes sure the path itself exists.
    ''' </summary>
    Const Products = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products"
    ''' <summary>
    ''' This path sits under HKEY_CURRENT_USER. Its INSTALLPATH value is what setup.ini's
    ''' target_folder_reg points the form at, and the update-mode test deletes it when done.
    ''' </summary>
    Const UpdateKey = "Software\WindowsApplication1Tests"
    ''' <summary>
    ''' Each test-class instance gets its own random folder, so folders made by Folder never collide
    ''' between tests. Dispose deletes it recursively.
    ''' </summary>
    Private ReadOnly temp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Every form made by Shown or Started is kept here so Dispose can release it.
    ''' </summary>
    Private ReadOnly forms As New List(Of Form)

    ' The start as My.Application makes it: OnCreateMainForm names the main form, which Run shows.
    Private Class Started
        Inherits Global.WindowsApplication1.My.MyApplication
        ''' <summary>
        ''' OnCreateMainForm assigns MainForm, and Show raises Form1_Load as Run would, but without
        ''' entering a message loop that would block the test.
        ''' </summary>
        Function MainFormShown() As Form
            OnCreateMainForm()
            MainForm.Show()
            Return MainForm
        End Function
    End Class

    Public Sub New()
        Directory.CreateDirectory(temp)
        ' Every Windows machine has this key, which Form1_Load reads outside any Try.
        Registry.LocalMachine.CreateSubKey(Products).Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form In forms
            form.Dispose()
        Next
        ' setup.ini and pack.zip lie beside the test program rather than in temp, so they are
        ' deleted one by one.
        File.Delete(Beside("setup.ini"))
        File.Delete(Beside("pack.zip"))
        Directory.Delete(temp, True)
    End Sub

    Private Shared Function Beside(name As String) As String
        Return Path.Combine(Application.StartupPath, name)
    End Function

    ''' <summary>
    ''' CallerFilePath fills source with this source file's path at compile time, so the stubs
    ''' folder is found beside the tests folder wherever the build output runs.
    ''' </summary>
    Private Shared Function StubsFolder(<CallerFilePath> Optional source As String = "") As String
        Return Path.Combine(Path.GetDirectoryName(source), "..", "stubs")
    End Function

    Private Shared Sub WriteSettings(ParamArray settings() As String)
        ' Settings are written under [Install]. A header passed among them, such as "[other]",
        ' ends that section for INI.Read, so keys after it are not found.
        File.WriteAllLines(Beside("setup.ini"), {"[Install]"}.Concat(settings))
    End Sub

    ''' <summary>
    ''' The settings file is written before the form is built, because Form1_Load reads it when Show
    ''' runs.
    ''' </summary>
    Private Function Shown(ParamArray settings() As String) As Form1
        WriteSettings(settings)
        Dim form As New Form1
        forms.Add(form)
        form.Show()
        Return form
    End Function

    Private Function Folder(name As String, ParamArray files() As String) As String
        ' The trailing "/" lets callers append a file name by plain concatenation. The expected
        ' list items below are built the same way.
        Dim made = Path.Combine(temp, name) & "/"
        Directory.CreateDirectory(made)
        For Each file_name In files
            File.WriteAllText(made & file_name, "")
        Next
        Return made
    End Function

    Private Shared Sub Product(id As String, name As String, location As String)
        ' CreateSubKey also creates the missing id key. DisplayName and InstallLocation are the
        ' two values the form's CAD list is checked against.
        Using key = Registry.LocalMachine.CreateSubKey(Products & "\" & id & "\InstallProperties")
            key.SetValue("DisplayName", name)
            key.SetValue("InstallLocation", location)
        End Using
    End Sub

    <Fact>
    Public Sub Start_shows_Form1_with_the_icon_of_its_resources()
        WriteSettings("product_name=P")
        Dim form = New Started().MainFormShown()
        forms.Add(form)
        Assert.IsType(Of Form1)(form)
        Assert.Equal("Установка P", form.Text)
        Dim own As System.Drawing.Icon = New System.ComponentModel.ComponentResourceManager(GetType(Form1)).GetObject("$this.Icon")
        Assert.Equal(own.Size, form.Icon.Size)
    End Sub

    <Fact>
    Public Sub Notes_names_and_link_come_from_the_install_section()
        Dim form = Shown("string1=first", "string2=", " String3 = third ", "string10=last",
                         "product_name=P", "web=http://example.com/", "[other]", "string4=not a note")
        ' The empty string2 is dropped, " String3 = third " matches despite case and spaces, and
        ' string10 is read. string4 after [other] is ignored, and the kept notes are joined with
        ' CRLF.
        Assert.Equal("first" & vbCrLf & "third" & vbCrLf & "last", form.TextBox2.Text)
        Assert.Equal("Установка P", form.Text)
        Assert.Equal("Установить P", form.Button2.Text)
        Assert.Equal("http://example.com/", form.LinkLabel1.Text)
        Assert.True(form.LinkLabel1.Visible)
        ' Without a web setting the link is hidden.
        Assert.False(Shown("string1=first").LinkLabel1.Visible)
    End Sub

    <Fact>
    Public Sub An_earlier_install_that_still_exists_switches_to_update_mode()
        Dim settings = {"product_name=P", "target_folder=/new", "target_folder_reg=HKEY_CURRENT_USER\" & UpdateKey}
        ' INSTALLPATH names an existing folder, so the form switches to update mode and offers
        ' that folder.
        Registry.SetValue("HKEY_CURRENT_USER\" & UpdateKey, "INSTALLPATH", temp)
        Dim form = Shown(settings)
        Assert.Equal("путь для обновления", form.Label2.Text)
        Assert.Equal("Обновление P", form.Text)
        Assert.Equal("Обновить P", form.Button2.Text)
        Assert.Equal(temp, form.TextBox3.Text)

        ' A stored path whose folder no longer exists falls back to install mode and
        ' target_folder.
        Registry.SetValue("HKEY_CURRENT_USER\" & UpdateKey, "INSTALLPATH", Path.Combine(temp, "gone"))
        form = Shown(settings)
        Assert.Equal("путь для установки", form.Label2.Text)
        Assert.Equal("/new", form.TextBox3.Text)

        ' With the registry key gone, target_folder is offered as well.
        Registry.CurrentUser.DeleteSubKeyTree(UpdateKey)
        Assert.Equal("/new", Shown(settings).TextBox3.Text)
    End Sub

    <Fact>
    Public Sub The_licence_holds_install_until_the_checkbox_is_ticked()
        ' Folder's trailing slash plus the name gives an existing, empty licence file, which makes
        ' the form demand the checkbox.
        Dim licence = Folder("licence", "license.txt") & "license.txt"
        Dim form = Shown("license_file=" & licence)
        Assert.False(form.Button2.Enabled)
        form.CheckBox1.Checked = True
        Assert.True(form.Button2.Enabled)
        form.CheckBox1.Checked = False
        Assert.False(form.Button2.Enabled)

        ' A licence path that does not exist leaves install enabled and hides the licence button
        ' and checkbox.
        form = Shown("license_file=" & Path.Combine(temp, "none.txt"))
        Assert.True(form.Button2.Enabled)
        Assert.False(form.Button4.Visible)
        Assert.False(form.CheckBox1.Visible)
    End Sub

    <Fact>
    Public Sub Installed_CAD_programs_are_listed_once_and_picked_from_the_list()
        Dim acad = Folder("acad", "acad.exe"), zwcad = Folder("zwcad", "zwcad.exe")
        Dim lisp = Folder("lisp", "zwcad.exe"), empty = Folder("empty")
        Product("testacad", "AutoCAD 2020", acad)
        Product("testzwcad", "ZWCAD 2020", zwcad)
        ' A second product with the same location must not add zwcad.exe twice; Assert.Single
        ' checks this.
        Product("testzwcadpack", "ZWCAD 2020 Language Pack", zwcad)
        Product("testempty", "ZWCAD 2021", empty)
        ' The icon value has the form "path,index". The listed item must be the path alone,
        ' without ",1".
        Registry.SetValue("HKEY_CLASSES_ROOT\LispFile\DefaultIcon", "", lisp & "zwcad.exe,1")
        Try
            Dim form = Shown()
            Dim listed = form.ListBox1.Items.Cast(Of String)()
            For Each program In {acad & "acad.exe", zwcad & "zwcad.exe", lisp & "zwcad.exe"}
                Assert.Single(listed, program)
            Next
            Assert.DoesNotContain(listed, Function(item) item.StartsWith(empty))

            form.ListBox1.SelectedItem = zwcad & "zwcad.exe"
            Assert.Equal(zwcad & "zwcad.exe", form.TextBox1.Text)
        Finally
            For Each id In {"testacad", "testzwcad", "testzwcadpack", "testempty"}
                Registry.LocalMachine.DeleteSubKeyTree(Products & "\" & id)
            Next
            Registry.ClassesRoot.DeleteSubKeyTree("LispFile")
        End Try
    End Sub

    ' Installs the pack of the given name and text pairs into target through a fresh window, as
    ' a user does; the CAD program is the stand-in, its output logged to cad.log.
    Private Function Installed(target As String, ParamArray entries() As String) As Form1
        File.Delete(Beside("pack.zip"))
        Using pack = IO.Compression.ZipFile.Open(Beside("pack.zip"), IO.Compression.ZipArchiveMode.Create)
            For i = 0 To entries.Length - 1 Step 2
                Using writer As New StreamWriter(pack.CreateEntry(entries(i)).Open())
                    writer.Write(entries(i + 1))
                End Using
            Next
        End Using
        Dim cad = Folder("cad") & "zwcad.exe"
        ' The file at the CAD path is a shell script that passes its arguments to the stubs'
        ' zwcad.exe and writes that program's output to cad.log. The chmod call makes it
        ' executable.
        File.WriteAllText(cad, "#!/bin/sh" & vbLf & """" & StubsFolder() & "/cad/zwcad.exe"" ""$@"" > " & temp & "/cad.log" & vbLf)
        Process.Start("chmod", "+x " & cad).WaitForExit()
        ' data names pack.zip relative to the program's folder. load_lsp and run_lsp become the
        ' two lines of install.scr.
        Dim form = Shown("data=pack.zip", "load_lsp=main.lsp", "run_lsp=addon_setup",
                         "license_file=" & Folder("licence", "license.txt") & "license.txt")
        form.TextBox1.Text = cad
        form.TextBox3.Text = target
        form.CheckBox1.Checked = True
        ' The existing licence plus the ticked checkbox enable Button2, so the click runs the
        ' install.
        form.Button2.PerformClick()
        Return form
    End Function

    <Fact>
    Public Sub Install_unpacks_the_pack_writes_install_scr_and_starts_CAD()
        ' A space in the folder's path, as under Program Files.
        Dim target = Path.Combine(temp, "my addon")
        ' The entry "lib/util.lsp" checks that a sub-folder inside the pack is created under
        ' target.
        Dim form = Installed(target, "main.lsp", "(defun addon_setup)", "lib/util.lsp", "util")
        Assert.Equal("(defun addon_setup)", File.ReadAllText(Path.Combine(target, "main.lsp")))
        Assert.Equal("util", File.ReadAllText(Path.Combine(target, "lib", "util.lsp")))
        ' The load line carries a doubled backslash inside the Lisp string, while the call passes
        ' target unchanged.
        Dim script = {"(load """ & target & "\\main.lsp"")", "(addon_setup """ & target & """)"}
        Assert.Equal(script, File.ReadAllLines(Path.Combine(target, "install.scr")))
        For Each control As Control In {form.Button1, form.Button3, form.TextBox1, form.TextBox3, form.ListBox1}
            Assert.False(control.Enabled)
        Next
        Assert.Equal("Закрыть", form.Button2.Text)
        Dim log = Path.Combine(temp, "cad.log")
        ' CAD runs on its own, so the test polls up to 100 times at 100 ms, about 10 seconds,
        ' until the log holds more lines than the script: the command line plus the script's
        ' lines.
        For wait = 1 To 100
            If File.Exists(log) AndAlso File.ReadAllLines(log).Length > script.Length Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' The stand-in prints the script's lines only when the script's path reached it whole.
        Assert.Equal({"zwcad.exe /b " & target & "\install.scr"}.Concat(script), File.ReadAllLines(log))

        ' A second install into the same folder must overwrite main.lsp, as an update does.
        Installed(target, "main.lsp", "(defun addon_setup) ; 2")
        Assert.Equal("(defun addon_setup) ; 2", File.ReadAllText(Path.Combine(target, "main.lsp")))
    End Sub
End Class
