' Lets the user pick one of several trail styles embedded in the executable and install it as the
' map's TYP file. On load, the form reads the install folder from the registry, trying the 64-bit
' view key before the 32-bit one. Only when that fails does it look for a .gmap folder. It then
' fills the combo box from the embedded PNG and TYP resources. Installing writes the chosen TYP
' into whichever folder was found, records it in the registry only for the registry install, and
' then clears both tile caches.
Option Compare Text
Option Explicit On
Imports Microsoft.Win32

Public Class frmMain
    ''' <summary>
    ''' The value these keys are checked against is "InstallDir", and "TYP" is written under them;
    ''' the removal handler deletes the last path segment.
    ''' </summary>
    Private Const cRegPath64 As String = "SOFTWARE\Wow6432Node\Garmin\MapSource\Families\Snowmobile"
    Private Const cRegPath32 As String = "SOFTWARE\Garmin\MapSource\Families\Snowmobile"
    Private Const cTYPfile As String = "00000001.TYP"
    ''' <summary>
    ''' Set only by GetInstallPath and later reused by the registry write and the removal handler,
    ''' so the load handler must run first.
    ''' </summary>
    Private strRegPath As String
    Private m_InstallPath As String
    Private m_GMAPpath As String


    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Me.Text & " v" & System.Reflection.Assembly.GetEntryAssembly.GetName.Version.ToString
        ' Only one of the two paths is ever non-empty, so only one save runs per install click.
        m_InstallPath = GetInstallPath()
        If m_InstallPath = "" Then
            m_GMAPpath = GetGMAPPath()
        End If
        LoadTYPFromResource()
    End Sub

    Private Function GetGMAPPath() As String
        Dim strPath As String = ""
        Dim path_gmap As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GARMIN\Maps\Snowmobile.gmap"
        ' The folder counts only if it already holds a TYP file.
        If System.IO.File.Exists(path_gmap & "\" & cTYPfile) Then
            strPath = path_gmap
        End If
        Return strPath
    End Function
    Private Function GetInstallPath() As String
        Dim key As RegistryKey
        Dim strPath As String = ""
        key = Registry.LocalMachine
        strRegPath = cRegPath64
        ' If neither key opens, strRegPath stays on the 32-bit path and key stays Nothing.
        key = key.OpenSubKey(strRegPath)
        If key Is Nothing Then
            key = Registry.LocalMachine
            strRegPath = cRegPath32
            key = key.OpenSubKey(strRegPath)
        End If

        Try
            ' Both a missing key (Nothing) and a missing InstallDir value raise an exception here,
            ' so either case yields "".
            strPath = key.GetValue("InstallDir").ToString
        Catch ex As Exception
            strPath = ""
        Finally
            If key IsNot Nothing Then key.Close()
        End Try
        Return strPath
    End Function


    Private Sub SaveResourceAsFile(strName As String, strPath As String, RegPatch As Boolean)
        If strName.Length = 0 Then
            MessageBox.Show("You must choose the look of the trail")
            Exit Sub
        End If

        Try
            Dim Buffer(500) As Byte
            ' FileMode.Create truncates any existing TYP before the matching resource is searched
            ' for.
            Dim FS As New IO.FileStream(strPath & "\" & cTYPfile, IO.FileMode.Create)
            Dim CurrentStream As IO.Stream
            Dim CurrentAssembly As System.Reflection.Assembly
            CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim TYPFiles As String() = CurrentAssembly.GetManifestResourceNames()
            Dim ResourceName As String = ""
            ' For an assembly named "MyApp", FullName starts "MyApp, Version=...", giving 6. A
            ' resource "MyApp.Blue.TYP" then yields a substring of length 14-4-6=4, "Blue", which
            ' assumes the resource prefix has the same length as the assembly name.
            Dim HowMuchToSkip As Integer = CurrentAssembly.FullName.IndexOf(",") + 1

            For Each ResourceName In TYPFiles
                If ResourceName.ToUpper.EndsWith("TYP") Then
                    ' Option Compare Text makes this match case-insensitive.
                    If ResourceName.Substring(
                        HowMuchToSkip, ResourceName.Length - 4 - HowMuchToSkip) = strName Then
                        CurrentStream = CurrentAssembly.GetManifestResourceStream(ResourceName)
                        ReDim Buffer(CurrentStream.Length)
                        CurrentStream.Read(Buffer, 0, CurrentStream.Length)
                        FS.Write(Buffer, 0, CurrentStream.Length)
                        CurrentStream.Close()
                    End If
                End If
            Next
            FS.Close()
            ' The registry value is always built from m_InstallPath, which matches strPath because
            ' only the install-path call passes True.
            If RegPatch Then
                Dim key As RegistryKey  'Namespace 'Microsoft.Win32'
                key = Registry.LocalMachine
                Try
                    key = key.OpenSubKey(strRegPath, True)
                    key.SetValue("TYP", m_InstallPath & "\" & cTYPfile)
                Catch ex As Exception
                    MessageBox.Show("Unable to change value in the registry" & vbCrLf & ex.Message)
                End Try
            End If
            ' The cache mention relies on btnInstall_Click calling ClearCache right after this
            ' returns.
            MessageBox.Show("New trail-look installed. You can now start Basecamp/Mapsource." & vbCrLf & "Cache is also cleared.")
        Catch ex As Exception
            MessageBox.Show("Unable to save TYP-fil in " & m_InstallPath & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub ClearCache()
        Try
            ' Exceptions are swallowed, so a missing cache folder is not reported.
            System.IO.Directory.Delete(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\GARMIN\MapSource\TileCache", True)
        Catch ex As Exception
        End Try
        ' Each cache is cleared on its own, so a missing MapSource cache does not keep BaseCamp's.
        Try
            System.IO.Directory.Delete(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\GARMIN\Basecamp\TileCache", True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadTYPFromResource()
        ' Get the embedded file.
        Dim CurrentAssembly As System.Reflection.Assembly
        Dim ExportName As String
        Dim CurrentStream As IO.Stream
        CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        Dim TYPFiles As String() = CurrentAssembly.GetManifestResourceNames()
        Dim ResourceName As String = ""
        Dim HowMuchToSkip As Integer = CurrentAssembly.FullName.IndexOf(",") + 1
        For Each ResourceName In TYPFiles
            ' PNG resources are trimmed the same way as TYP names, so an image's key equals the
            ' name of the TYP it illustrates.
            If ResourceName.ToUpper.EndsWith("PNG") Then
                Dim Buffer(500) As Byte
                CurrentStream = CurrentAssembly.GetManifestResourceStream(ResourceName)
                ' Length is read before Read, and the buffer is resized to hold the whole
                ' resource.
                ReDim Buffer(CurrentStream.Length)
                CurrentStream.Read(Buffer, 0, CurrentStream.Length)
                imTYP.Images.Add(
                    ResourceName.Substring(HowMuchToSkip, ResourceName.Length - 4 - HowMuchToSkip),
                    Image.FromStream(New IO.MemoryStream(Buffer)))
                CurrentStream.Close()
            End If
        Next
        cbImgTyp.ImageList = imTYP
        For Each ResourceName In TYPFiles 'Add all TYP file to the combobox
            If ResourceName.ToUpper.EndsWith("TYP") Then
                ExportName = ResourceName.Substring(
                    HowMuchToSkip, ResourceName.Length - 4 - HowMuchToSkip)
                ' IndexOfKey returns -1 when a TYP has no PNG of the same name.
                Dim index As Integer = imTYP.Images.IndexOfKey(ExportName)
                cbImgTyp.Items.Add(New ComboBoxIconItem(ExportName, index))
            End If
        Next
    End Sub

    Private Sub btnInstall_Click(sender As Object, e As EventArgs) Handles btnInstall.Click
        If m_InstallPath <> "" Then
            ' SelectedItem.ToString is the name matched against trimmed resource names; having no
            ' selection passes "", which SaveResourceAsFile rejects with a message.
            SaveResourceAsFile(If(cbImgTyp.SelectedItem Is Nothing, "", cbImgTyp.SelectedItem.ToString), m_InstallPath, True)
        End If
        If m_GMAPpath <> "" Then
            SaveResourceAsFile(If(cbImgTyp.SelectedItem Is Nothing, "", cbImgTyp.SelectedItem.ToString), m_GMAPpath, False)
        End If
        ClearCache()
    End Sub

    Private Sub btnRemoveKarta_Click(sender As Object, e As EventArgs) Handles btnRemoveKarta.Click
        'Tar bort kartan från registret!
        If MessageBox.Show("Detta kommer ta bort skoterledskartan från datorn 'registry' så att den försvinner från Mapsource. Filerna kommer vara kvar" & vbCrLf &
                           "Vill du fortsätta?",
                           "Rensa", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            ' A second Yes is required before anything is deleted.
            If MessageBox.Show("Är du helt säker? För att få tillbaka kartan måste du köra installationsprogrammet igen",
                                      "Rensa", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                Dim key As RegistryKey  'Namespace 'Microsoft.Win32'
                key = Registry.LocalMachine
                Try
                    ' Stripping the last segment gives the parent Families key, opened writable so
                    ' that the child tree can be deleted.
                    Dim strFamiliesPath As String = strRegPath.Replace("\Snowmobile", "")
                    key = key.OpenSubKey(strFamiliesPath, True)
                    ' Opening a missing parent leaves key as Nothing, and the resulting exception
                    ' is shown in the message below.
                    key.DeleteSubKeyTree("Snowmobile")
                Catch ex As Exception
                    MessageBox.Show("Unable to remove settings in registry" & vbCrLf & ex.Message)
                End Try
                ' This prompt appears even when the deletion failed.
                MessageBox.Show("Restart Basecamp/Mapsource")
            End If
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        ClearCache()
    End Sub

    Private Sub chkAdvanced_CheckedChanged(sender As Object, e As EventArgs) Handles chkAdvanced.CheckedChanged
        ' The advanced group is usable only while the box is checked.
        Me.grpAdv.Enabled = Me.chkAdvanced.Checked
    End Sub
End Class
