''' <summary>
''' The program's jobs, run through frmMain as a user runs them: the form is shown, a look is
''' picked and the buttons are clicked, while MessageBoxAnswerer answers the message boxes.
''' </summary>
Public Class frmMainTests
    Implements IDisposable

    ''' <summary>
    ''' Drives frmMain through its preview, install and remove jobs against real machine state: the
    ''' Snowmobile key under either MapSource families path in HKEY_LOCAL_MACHINE, the MapSource and
    ''' BaseCamp tile cache folders, and a temporary install folder. The constructor wipes the keys
    ''' and caches and creates the temporary folder, and Dispose removes it again, so xUnit's fresh
    ''' instance per test starts each test from the same state. Buttons are clicked inside a
    ''' MessageBoxAnswerer block so that modal message boxes get answered by its timer instead of
    ''' blocking the test. Written files are compared with the look's embedded TYP resource.
    ''' </summary>
    Private Const cFamilies64 As String = "SOFTWARE\Wow6432Node\Garmin\MapSource\Families"
    Private Const cFamilies32 As String = "SOFTWARE\Garmin\MapSource\Families"
    ''' <summary>
    ''' A random name under the temp folder gives each test instance its own InstallDir, which
    ''' RegisterMap writes and Dispose deletes.
    ''' </summary>
    Private ReadOnly m_InstallDir As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)
    Private ReadOnly m_MapSourceCache As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "/GARMIN/MapSource/TileCache"
    Private ReadOnly m_BasecampCache As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "/GARMIN/Basecamp/TileCache"
    Private ReadOnly m_Form As New frmMain

    Public Sub New()
        ' Each test starts with no map registered and no tile cache.
        Registry.LocalMachine.DeleteSubKeyTree(cFamilies64, False)
        ' The False argument makes a missing key no error, so a clean machine passes too. Writing
        ' to this hive needs the test process to have rights to it.
        Registry.LocalMachine.DeleteSubKeyTree(cFamilies32, False)
        If Directory.Exists(m_MapSourceCache) Then Directory.Delete(m_MapSourceCache, True)
        If Directory.Exists(m_BasecampCache) Then Directory.Delete(m_BasecampCache, True)
        Directory.CreateDirectory(m_InstallDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Dispose()
        Directory.Delete(m_InstallDir, True)
    End Sub

    Private Sub RegisterMap(strFamilies As String)
        ' Only InstallDir is registered. Any TYP value the tests later find must come from the
        ' form.
        Registry.LocalMachine.CreateSubKey(strFamilies & "\Snowmobile").SetValue("InstallDir", m_InstallDir)
    End Sub

    Private Sub Pick(strLook As String)
        ' FindStringExact matches the item's ToString, which is its Text. An unknown look gives
        ' -1, which clears the selection.
        m_Form.cbImgTyp.SelectedIndex = m_Form.cbImgTyp.FindStringExact(strLook)
    End Sub

    Private Function LookBytes(strLook As String) As Byte()
        ' The resource name is "TYP_Hantering." plus the look plus ".TYP".
        ' GetManifestResourceStream returns Nothing for an unknown name, so CopyTo then throws.
        Using Look As Stream = GetType(frmMain).Assembly.GetManifestResourceStream("TYP_Hantering." & strLook & ".TYP"),
            Bytes As New MemoryStream
            Look.CopyTo(Bytes)
            Return Bytes.ToArray
        End Using
    End Function

    <Fact>
    Public Sub Start_ShowsVersionAndEveryLookWithItsPreview()
        m_Form.Show()
        ' The caption must end in " v" and at least two dotted numbers. " v1.2.3" matches, " v1"
        ' does not.
        Assert.Matches(" v\d+(\.\d+)+$", m_Form.Text)
        Dim Looks As List(Of ComboBoxIconItem) = m_Form.cbImgTyp.Items.Cast(Of ComboBoxIconItem).ToList
        Assert.Equal({"Blue", "Red"}, Looks.Select(Function(Item) Item.ToString))
        For Each Item As ComboBoxIconItem In Looks
            Assert.InRange(Item.ImageIndex, 0, m_Form.imTYP.Images.Count - 1)
            ' The index must equal the index of the image keyed by the look's own name, so each
            ' look shows its own preview.
            Assert.Equal(Item.ImageIndex, m_Form.imTYP.Images.IndexOfKey(Item.ToString))
        Next
    End Sub

    <Fact>
    Public Sub Pick_DrawsThePickedLooksPreview()
        m_Form.Show()
        Pick("Red")
        Dim Drawn As New List(Of Integer)
        ' The closed box is painted into a bitmap, and every pixel is collected for the colour
        ' checks below.
        Using Box As New Bitmap(m_Form.cbImgTyp.Width, m_Form.cbImgTyp.Height)
            m_Form.cbImgTyp.DrawToBitmap(Box, New Rectangle(Point.Empty, Box.Size))
            For x As Integer = 0 To Box.Width - 1
                For y As Integer = 0 To Box.Height - 1
                    Drawn.Add(Box.GetPixel(x, y).ToArgb)
                Next
            Next
        End Using
        Assert.Contains(Color.Red.ToArgb, Drawn)
        Assert.DoesNotContain(Color.Blue.ToArgb, Drawn)
    End Sub

    <Theory>
    <InlineData(cFamilies64)>
    <InlineData(cFamilies32)>
    Public Sub Install_WritesTheLookIntoTheRegisteredFolderAndClearsTheCaches(strFamilies As String)
        RegisterMap(strFamilies)
        Directory.CreateDirectory(m_MapSourceCache)
        Directory.CreateDirectory(m_BasecampCache)
        m_Form.Show()
        Pick("Blue")
        Using Answerer As New MessageBoxAnswerer()
            m_Form.btnInstall.PerformClick()
            ' One answered form means the click showed exactly one message box. It is reached
            ' because the modal box pumps messages, which lets the timer tick.
            Assert.Single(Answerer.Answered)
        End Using
        Assert.Equal(LookBytes("Blue"), File.ReadAllBytes(m_InstallDir & "/00000001.TYP"))
        ' The registry value is expected with a backslash, while the file above is read through
        ' "/". On Windows both name the same file.
        Assert.Equal(m_InstallDir & "\00000001.TYP", Registry.LocalMachine.OpenSubKey(strFamilies & "\Snowmobile").GetValue("TYP"))
        Assert.False(Directory.Exists(m_MapSourceCache))
        Assert.False(Directory.Exists(m_BasecampCache))
    End Sub

    <Fact>
    Public Sub Install_WithNothingChosen_SaysSoAndWritesNothing()
        RegisterMap(cFamilies64)
        m_Form.Show()
        Using Answerer As New MessageBoxAnswerer()
            m_Form.btnInstall.PerformClick()
            ' With no look selected, the click still shows exactly one message box, and no file
            ' may appear.
            Assert.Single(Answerer.Answered)
        End Using
        Assert.False(File.Exists(m_InstallDir & "/00000001.TYP"))
    End Sub

    <Fact>
    Public Sub Install_WithoutRegistryEntry_ReplacesTheTYPInTheGmapFolder()
        ' With no family key, the install is expected to target this .gmap folder under the common
        ' application data folder.
        Dim Gmap As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/GARMIN/Maps/Snowmobile.gmap"
        Directory.CreateDirectory(Gmap)
        File.WriteAllText(Gmap & "/00000001.TYP", "old")
        ' Only BaseCamp's tile cache is there, and it is cleared all the same.
        Directory.CreateDirectory(m_BasecampCache)
        Try
            m_Form.Show()
            Pick("Red")
            Using New MessageBoxAnswerer()
                m_Form.btnInstall.PerformClick()
            End Using
            Assert.Equal(LookBytes("Red"), File.ReadAllBytes(Gmap & "/00000001.TYP"))
            Assert.False(Directory.Exists(m_BasecampCache))
        Finally
            ' Dispose only removes the temporary folder, so this folder is deleted here even if an
            ' assertion fails.
            Directory.Delete(Gmap, True)
        End Try
    End Sub

    <Fact>
    Public Sub AdvancedBox_EnablesTheAdvancedGroupWhileTicked()
        m_Form.Show()
        Assert.False(m_Form.grpAdv.Enabled)
        m_Form.chkAdvanced.Checked = True
        Assert.True(m_Form.grpAdv.Enabled)
        m_Form.chkAdvanced.Checked = False
        Assert.False(m_Form.grpAdv.Enabled)
    End Sub

    <Fact>
    Public Sub Remove_AfterTwoConfirmations_DeletesOnlyTheMapsKey()
        RegisterMap(cFamilies64)
        ' The sibling key proves that only Snowmobile's key is deleted.
        Registry.LocalMachine.CreateSubKey(cFamilies64 & "\Other").Close()
        m_Form.Show()
        ' The button does nothing until the box is ticked.
        Using Answerer As New MessageBoxAnswerer()
            m_Form.btnRemoveKarta.PerformClick()
            ' With the box unticked, no message box appears at all.
            Assert.Empty(Answerer.Answered)
        End Using
        m_Form.chkAdvanced.Checked = True
        ' The first pass refuses the first question, and the second pass refuses the second. The
        ' key survives both passes. Any boxes beyond the queued answers get OK.
        For Each Answers As DialogResult() In {({DialogResult.No}), ({DialogResult.Yes, DialogResult.No})}
            Using New MessageBoxAnswerer(Answers)
                m_Form.btnRemoveKarta.PerformClick()
            End Using
            Assert.NotNull(Registry.LocalMachine.OpenSubKey(cFamilies64 & "\Snowmobile"))
        Next
        Using New MessageBoxAnswerer(DialogResult.Yes, DialogResult.Yes)
            m_Form.btnRemoveKarta.PerformClick()
        End Using
        Assert.Null(Registry.LocalMachine.OpenSubKey(cFamilies64 & "\Snowmobile"))
        Assert.NotNull(Registry.LocalMachine.OpenSubKey(cFamilies64 & "\Other"))
    End Sub
End Class
