Imports System.IO
Imports System.Threading
Imports BVE5_Route_Builder_for_GB_Maps

' Drives the main window as a user would, in an editor folder made for each test:
' <root>/app is the current folder, <root>/data holds the route XML, <root>/bve/bve5 the simulator's files.
Public Class MainTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own random folder under
    ''' the temp path and never shares config or output files with another.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Captured before the constructor changes them, so Dispose can put the process-wide current
    ''' folder and synchronization context back for later tests.
    ''' </summary>
    Private ReadOnly startFolder As String = Environment.CurrentDirectory
    Private ReadOnly startContext As SynchronizationContext = SynchronizationContext.Current
    Private ReadOnly form As Main
    ''' <summary>
    ''' Stays Nothing when a test answers no dialog, hence the null-conditional Dispose.
    ''' </summary>
    Private dialogTimer As Windows.Forms.Timer

    Public Sub New()
        For Each name In {"app", "data", "res", "scn"}
            Directory.CreateDirectory(Path.Combine(root, name))
        Next
        ' The form's relative config file, bconfig.xml, is read and written here, inside the test
        ' folder.
        Environment.CurrentDirectory = Path.Combine(root, "app")
        ' Set before Main is created, so the form is built with a Windows Forms context current on
        ' this thread.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        form = New Main()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        dialogTimer?.Dispose()
        form.Dispose()
        SynchronizationContext.SetSynchronizationContext(startContext)
        Environment.CurrentDirectory = startFolder
        ' Deleted last, after the current folder has moved back out of the tree.
        Directory.Delete(root, True)
    End Sub

    Private Function Folder(name As String) As String
        Return Path.Combine(root, name)
    End Function

    Private Sub WriteConfig(resources As String, scenarios As String)
        ' Call is needed because a statement cannot begin with an XML literal; the resources
        ' folder goes under gbres and the scenarios folder under bvedir.
        Call <dir><gbres><%= resources %></gbres><bvedir><%= scenarios %></bvedir></dir>.Save("bconfig.xml")
    End Sub

    ' Answers the next modal dialog (message box, folder or file dialog, About box) with the given reply.
    Private Sub WhenDialogOpens(reply As Action(Of Form))
        ' ShowDialog blocks the test thread, but this timer still ticks inside the dialog's own
        ' message loop, polling every 100 ms until a modal form appears.
        dialogTimer = New Windows.Forms.Timer With {.Interval = 100}
        AddHandler dialogTimer.Tick,
            Sub()
                ' The main form is shown modelessly, so only the dialog can match.
                Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                If dialog IsNot Nothing Then
                    ' Stopped before replying, so a later tick cannot answer the same dialog
                    ' again; each call answers exactly one dialog.
                    dialogTimer.Stop()
                    reply(dialog)
                End If
            End Sub
        dialogTimer.Start()
    End Sub

    Private Shared Sub Click(dialog As Form, text As String)
        ' First throws if no button carries that caption.
        dialog.Controls.OfType(Of Button).First(Function(b) b.Text = text).PerformClick()
    End Sub

    ' Answers the next message box and hands on its text (Mono keeps it in the field msgbox_text).
    Private Sub WhenMessageShows(read As Action(Of String))
        WhenDialogOpens(Sub(messageBox)
                            read(CStr(messageBox.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(messageBox)))
                            ' Closing the box lets the blocked click handler carry on.
                            messageBox.Close()
                        End Sub)
    End Sub

    ' Clicks Build with the given XML file and waits for the message box that ends it; hands on its text.
    Private Function Build(xmlFile As String) As String
        Dim message As String = Nothing
        ' Armed before the click, because the click may not return until the message box is
        ' answered.
        WhenMessageShows(Sub(text) message = text)
        form.Show()
        form.TextBoxXMLfile.Text = xmlFile
        form.ButtonBuild.PerformClick()
        ' Pumps messages for up to 60 seconds so the build can run; on timeout Nothing is returned
        ' and the caller's assertion fails instead of hanging.
        Dim deadline = Date.Now.AddSeconds(60)
        Do While message Is Nothing AndAlso Date.Now < deadline
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return message
    End Function

    <Fact>
    Public Sub Start_FillsBothFolderBoxesFromConfig()
        WriteConfig(Folder("res"), Folder("scn"))
        form.Show()
        Assert.Equal(Folder("res"), form.TextBoxResource.Text)
        Assert.Equal(Folder("scn"), form.TextBoxScenarios.Text)
    End Sub

    <Theory>
    <InlineData("ButtonResDir", "TextBoxResource", False)>
    <InlineData("ButtonResDir", "TextBoxResource", True)>
    <InlineData("ButtonScnDir", "TextBoxScenarios", False)>
    <InlineData("ButtonScnDir", "TextBoxScenarios", True)>
    Public Sub ChoosingAFolder_FillsItsBoxAndSavesBothFolders(button As String, box As String, configExists As Boolean)
        ' With an old config present, both values must be overwritten, not kept.
        If configExists Then WriteConfig("old", "old")
        form.Show()
        ' Both boxes start on an existing folder so the save is allowed; the clicked button then
        ' replaces one of them with res.
        form.TextBoxResource.Text = Folder("scn")
        form.TextBoxScenarios.Text = Folder("scn")
        ' Preset so that pressing OK returns this path unchanged.
        form.FolderBrowserDialog1.SelectedPath = Folder("res")
        WhenDialogOpens(Sub(dialog) Click(dialog, "OK"))
        CType(form.Controls.Find(button, True)(0), Button).PerformClick()

        Assert.Equal(Folder("res"), form.Controls.Find(box, True)(0).Text)
        Dim saved = XDocument.Load("bconfig.xml")
        ' Read after the click: the chosen box now holds res and the other still holds scn, and
        ' both must be saved.
        Dim expected = {form.TextBoxResource.Text, form.TextBoxScenarios.Text}
        Assert.Equal(expected, {saved.<dir>.<gbres>.Value, saved.<dir>.<bvedir>.Value})
    End Sub

    <Fact>
    Public Sub ChoosingAFolder_WhenTheOtherBoxNamesNoFolder_MarksItAndSavesNothing()
        form.Show()
        ' The other box names a folder that was never created.
        form.TextBoxScenarios.Text = Folder("nowhere")
        form.FolderBrowserDialog1.SelectedPath = Folder("res")
        WhenDialogOpens(Sub(dialog) Click(dialog, "OK"))
        form.ButtonResDir.PerformClick()

        Assert.Equal("Sorry! directory not exists.", form.ErrorProvider1.GetError(form.TextBoxScenarios))
        Assert.False(File.Exists("bconfig.xml"))
    End Sub

    <Fact>
    Public Sub About_ShowsNameAndVersion_AndOkClosesIt()
        Dim shown As String = Nothing
        WhenDialogOpens(Sub(dialog)
                            ' Joins every label's text so name and version can be found wherever
                            ' they appear.
                            shown = String.Join(" ", dialog.Controls.OfType(Of Label).Select(Function(l) l.Text))
                            Click(dialog, "OK")
                        End Sub)
        form.Show()
        form.ButtonAbout.PerformClick()

        Dim program = GetType(Main).Assembly.GetName()
        Assert.Contains(program.Name, shown)
        Assert.Contains(program.Version.ToString(), shown)
    End Sub

    <Fact>
    Public Sub ChoosingTheXmlFile_OpensInTheEditorsDataFolder()
        File.WriteAllText(Path.Combine(Folder("data"), "route.xml"), "<bve/>")
        form.Show()
        WhenDialogOpens(Sub(dialog)
                            ' The empty combo box is the file-name field; a bare file name only
                            ' resolves to data if the dialog opened there.
                            dialog.Controls.OfType(Of ComboBox).First(Function(c) c.Text = "").Text = "route.xml"
                            Click(dialog, "Open")
                        End Sub)
        form.ButtonXMLBrowse.PerformClick()

        ' Separators are normalised because the stored path may use backslashes.
        Assert.Equal(Path.Combine(Folder("data"), "route.xml"), form.TextBoxXMLfile.Text.Replace("\"c, Path.DirectorySeparatorChar))
    End Sub

    <Fact>
    Public Sub Build_WritesTheRouteFiles_CopiesSoundsTrainAndResources()
        Dim bve5 = Path.Combine(root, "bve", "bve5")
        ' Each file's content is its own relative path, so a copy can be matched to its source.
        For Each file In {"sounds/bell.wav", "sounds/horn.wav", "sounds/wind.wav", "trains/T1/vehicle.txt"}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(bve5, file)))
            IO.File.WriteAllText(Path.Combine(bve5, file), file)
        Next
        IO.File.WriteAllText(Path.Combine(Folder("res"), "rail.x"), "rail")
        Dim xmlFile = Path.Combine(Folder("data"), "route.xml")
        ' The asserts below expect each section's text without the line breaks that open and close
        ' it in this literal.
        Call <bve>
                 <gbm><route_id>demo</route_id><route_name>Line</route_name><train>T1</train></gbm>
                 <scenario>
Route = Line\map.txt
                 </scenario>
                 <structure>
rail, rail.x
                 </structure>
                 <map>
0; Track.Put(0);
                 </map>
                 <station>
st1, One
                 </station>
                 <sound>
Sound List

bell, sounds\bell.wav
' Points at a sound that does not exist, to check the build carries on and reports it.
gone, sounds\missing.wav
horn, sounds\horn.wav
                 </sound>
                 <sound3d>
Sound 3D List
wind, sounds\wind.wav
                 </sound3d>
                 <signal>
0, sig0
                 </signal>
             </bve>.Save(xmlFile)
        WriteConfig(Folder("res"), Folder("scn"))

        Assert.Equal("BVE 5 Trainsim route created successfully.", Build(xmlFile))
        ' Route files go in a folder named after route_name, while the scenario file, named after
        ' route_id, sits in the scenarios folder itself.
        Dim route = Path.Combine(Folder("scn"), "Line")
        Dim read = Function(file As String) IO.File.ReadAllText(Path.Combine(route, file))
        Assert.Equal("Route = Line\map.txt", IO.File.ReadAllText(Path.Combine(Folder("scn"), "demo.txt")))
        Assert.Equal("rail, rail.x", read("structures/structures.txt"))
        Assert.Equal("0; Track.Put(0);", read("map.txt"))
        Assert.Equal("st1, One", read("stations.txt"))
        ' Lines come back joined by line feeds, with the blank line kept.
        Assert.Equal("Sound List" & vbLf & vbLf & "bell, sounds\bell.wav" & vbLf & "gone, sounds\missing.wav" & vbLf & "horn, sounds\horn.wav", read("sounds.txt"))
        Assert.Equal("Sound 3D List" & vbLf & "wind, sounds\wind.wav", read("sounds3d.txt"))
        Assert.Equal("0, sig0", read("signals.txt"))
        ' The wav files named in the sound lists are copied into the route folder.
        For Each copied In {"sounds/bell.wav", "sounds/horn.wav", "sounds/wind.wav"}
            Assert.Equal(copied, read(copied))
        Next
        Assert.Contains("missing.wav..... [File not exist]", form.TextBoxBuildStatus.Text)
        Assert.Contains("horn.wav..... [Success]", form.TextBoxBuildStatus.Text)
        ' The train folder named in gbm is copied from the simulator's trains folder.
        Assert.Equal("trains/T1/vehicle.txt", read("T1/vehicle.txt"))
        Assert.Equal("rail", read("structures/rail.x"))
        Assert.Equal(100, form.ProgressBarBuild.Value)
    End Sub

    <Fact>
    Public Sub Build_WhenTheResourcesFolderIsMissing_ShowsTheErrorNotSuccess()
        ' The train exists, so the only failure left is the missing resources folder.
        Directory.CreateDirectory(Path.Combine(root, "bve", "bve5", "trains", "T1"))
        Dim xmlFile = Path.Combine(Folder("data"), "route.xml")
        Call <bve><gbm><route_id>demo</route_id><route_name>Line</route_name><train>T1</train></gbm><sound>List</sound><sound3d>List</sound3d></bve>.Save(xmlFile)
        WriteConfig(Folder("nowhere"), Folder("scn"))

        ' The closing message names the missing folder instead of reporting success.
        Assert.Contains(Folder("nowhere"), Build(xmlFile))
        Assert.Contains("Structure files not copied ..... [Error : ", form.TextBoxBuildStatus.Text)
    End Sub

    <Fact>
    Public Sub Build_WithNoXmlFile_SaysFileNotExistAndWritesNothing()
        WriteConfig(Folder("res"), Folder("scn"))

        ' An empty path ends the build at once, leaving the scenarios folder empty.
        Assert.Equal("File not exist.", Build(""))
        Assert.Empty(Directory.GetFileSystemEntries(Folder("scn")))
    End Sub

End Class
