Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports System.ComponentModel

''' <summary>
''' Form that keeps the resource and scenario folders in bconfig.xml and builds route data from a
''' chosen XML file. The build writes the text and sound files on the UI thread. It then hands off
''' to two background workers, chained through their completion handlers: the train folder is copied
''' first, then the resource folder.
''' </summary>
Public Class Main
    ''' <summary>
    ''' Resource folder and the source of the second background copy. It is refreshed from the text
    ''' box when a folder is picked, on load, and at the start of each build.
    ''' </summary>
    Dim resdir As String = ""
    ''' <summary>
    ''' Scenario folder, under which the scenario text file and the route data folder are created.
    ''' </summary>
    Dim scndir As String = ""
    ''' <summary>
    ''' The "structures" subfolder of the route data folder. Only the build handler sets it, and
    ''' BackgroundWorker1's completion handler later reads it as the copy destination, so a build
    ''' must run before that worker finishes.
    ''' </summary>
    Dim strDir As String = ""

    Private Sub ButtonAbout_Click(sender As Object, e As EventArgs) Handles ButtonAbout.Click
        AboutBox1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Picks the resource folder, then saves both folders to bconfig.xml only if both text boxes
    ''' name existing directories. If either is missing, the error icon stays on that box and
    ''' nothing is saved, so the scenario folder must already be valid as well.
    ''' </summary>
    Private Sub ButtonResDir_Click(sender As Object, e As EventArgs) Handles ButtonResDir.Click
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

                TextBoxResource.Text = FolderBrowserDialog1.SelectedPath

                ' The field is updated before validation, so it holds the picked folder even when
                ' saving is skipped.
                resdir = FolderBrowserDialog1.SelectedPath

                ' The boxes are checked in order, and the first missing path ends the handler.
                ' While the resource box is invalid, the scenario box is not checked and its
                ' previous icon is left as it was.
                If Not Directory.Exists(TextBoxResource.Text) Then
                    ErrorProvider1.SetError(TextBoxResource, "Sorry! directory not exists.")
                    Exit Sub
                ElseIf ErrorProvider1.GetError(TextBoxResource) IsNot Nothing Then
                    ErrorProvider1.SetError(TextBoxResource, Nothing)
                End If

                If Not Directory.Exists(TextBoxScenarios.Text) Then
                    ErrorProvider1.SetError(TextBoxScenarios, "Sorry! directory not exists.")
                    Exit Sub
                ElseIf ErrorProvider1.GetError(TextBoxScenarios) IsNot Nothing Then
                    ErrorProvider1.SetError(TextBoxScenarios, Nothing)
                End If

                Dim bConfig As XDocument

            ' The relative path resolves against the current working directory, the same one
            ' Main_Load reads from. A new file gets a dir root with gbres and bvedir children. An
            ' existing file has just those two values replaced and keeps the rest of its content.
            ' Save errors are only shown in a message box.
            If Not File.Exists("bconfig.xml") Then
                Try


                    bConfig = New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
                    bConfig.Add(New XElement("dir", New XElement("gbres", TextBoxResource.Text), New XElement("bvedir", TextBoxScenarios.Text)))
                    bConfig.Save("bconfig.xml")
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            Else
                Try
                    Dim bDir As XDocument = XDocument.Load("bconfig.xml")
                    bDir.<dir>.<gbres>.Value = TextBoxResource.Text
                    bDir.<dir>.<bvedir>.Value = TextBoxScenarios.Text
                    bDir.Save("bconfig.xml")
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
            End If


    End Sub

    ''' <summary>
    ''' Mirrors the resource handler for the scenario folder. Both handlers write both current text
    ''' box values, so either button leaves the file holding the pair.
    ''' </summary>
    Private Sub ButtonScnDir_Click(sender As Object, e As EventArgs) Handles ButtonScnDir.Click
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

                TextBoxScenarios.Text = FolderBrowserDialog1.SelectedPath

                scndir = FolderBrowserDialog1.SelectedPath

                If Not Directory.Exists(TextBoxResource.Text) Then
                    ErrorProvider1.SetError(TextBoxResource, "Sorry! directory not exists.")
                    Exit Sub
                ElseIf ErrorProvider1.GetError(TextBoxResource) IsNot Nothing Then
                    ErrorProvider1.SetError(TextBoxResource, Nothing)
                End If

                If Not Directory.Exists(TextBoxScenarios.Text) Then
                    ErrorProvider1.SetError(TextBoxScenarios, "Sorry! directory not exists.")
                    Exit Sub
                ElseIf ErrorProvider1.GetError(TextBoxScenarios) IsNot Nothing Then
                    ErrorProvider1.SetError(TextBoxScenarios, Nothing)
                End If

                Dim bConfig As XDocument
            If Not File.Exists("bconfig.xml") Then
                Try


                    bConfig = New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
                    bConfig.Add(New XElement("dir", New XElement("gbres", TextBoxResource.Text), New XElement("bvedir", TextBoxScenarios.Text)))
                    bConfig.Save("bconfig.xml")
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            Else
                Try
                    Dim bDir As XDocument = XDocument.Load("bconfig.xml")
                    bDir.<dir>.<gbres>.Value = TextBoxResource.Text
                    bDir.<dir>.<bvedir>.Value = TextBoxScenarios.Text
                    bDir.Save("bconfig.xml")
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Restores both folders at startup. If bconfig.xml is absent, the boxes stay empty and the
    ''' fields keep "". A malformed file only shows the exception message.
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
       
        If File.Exists("bconfig.xml") Then
            Try
                Dim dirxml As XDocument = XDocument.Load("bconfig.xml")
                TextBoxResource.Text = dirxml.<dir>.<gbres>.Value
                TextBoxScenarios.Text = dirxml.<dir>.<bvedir>.Value
                resdir = dirxml.<dir>.<gbres>.Value
                scndir = dirxml.<dir>.<bvedir>.Value
                ' The XML picker's start folder; ButtonXMLBrowse_Click replaces it before showing
                ' the dialog.
                OpenFileDialog1.InitialDirectory = scndir
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a route: it reads the chosen XML, writes each non-empty section as a UTF-8 text file,
    ''' copies the sound files listed in the sound sections, then starts the train copy on
    ''' BackgroundWorker1.
    ''' </summary>
    Private Sub ButtonBuild_Click(sender As Object, e As EventArgs) Handles ButtonBuild.Click
        ' Re-reading the boxes picks up paths typed by hand, including resdir, which
        ' BackgroundWorker2 later uses as its source.
        resdir = TextBoxResource.Text
        scndir = TextBoxScenarios.Text

        If File.Exists(TextBoxXMLfile.Text) Then

            Try
                Dim SB As New StringBuilder

                Dim xmldoc As XDocument
                ' DOCTYPE declarations are skipped, no external resources are resolved, and
                ' whitespace-only nodes are dropped.
                Dim readerSettings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing, .IgnoreWhitespace = True}
                Using reader As XmlReader = XmlReader.Create(TextBoxXMLfile.Text, readerSettings)
                    xmldoc = XDocument.Load(reader)
                End Using

                ' Each Value reads the first matching child under the bve root. A missing element
                ' yields Nothing, which equals "" in Visual Basic, so the matching file is not
                ' written.
                Dim dtmp_scenario As String = xmldoc.<bve>.<scenario>.Value
                Dim dtmp_structures As String = xmldoc.<bve>.<structure>.Value
                Dim dtmp_map As String = xmldoc.<bve>.<map>.Value
                Dim dtmp_stations As String = xmldoc.<bve>.<station>.Value
                Dim dtmp_sounds As String = xmldoc.<bve>.<sound>.Value
                Dim dtmp_sounds3d As String = xmldoc.<bve>.<sound3d>.Value
                Dim dtmp_signal As String = xmldoc.<bve>.<signal>.Value

                'read gbmaps xml
                Dim version As String = xmldoc.<bve>.<gbm>.<gver>.Value
                Dim bver As String = xmldoc.<bve>.<gbm>.<bver>.Value
                Dim route_id As String = xmldoc.<bve>.<gbm>.<route_id>.Value
                Dim route_name As String = xmldoc.<bve>.<gbm>.<route_name>.Value
                Dim train_name As String = xmldoc.<bve>.<gbm>.<train>.Value

                ' Named from route_id directly in the scenario folder: route_id "abc" gives
                ' scndir\abc.txt. Text is trimmed, and any existing file is replaced. The success
                ' line below is logged whether or not the file was written.
                If Not dtmp_scenario = "" Then
                    File.WriteAllText(scndir + "\" + route_id & ".txt", dtmp_scenario.Trim, System.Text.Encoding.UTF8)
                End If
                SB.AppendLine("Creating scenario file ..... [success]")
                ' The box is reset from SB each time, so it shows every line this handler has
                ' logged so far.
                TextBoxBuildStatus.Text = SB.ToString


                ' The route data folder is named route_name. CreateDirectory does not fail if the
                ' folder already exists.
                Dim ddir As String = scndir + "\" + route_name
                Directory.CreateDirectory(ddir)
                SB.AppendLine("Creating data folder ..... [success]")
                TextBoxBuildStatus.Text = SB.ToString

                strDir = ddir + "\structures"
                ' stdir is the data folder itself with a trailing separator, so copied sound files
                ' land beside map.txt. Creating it again is a no-op.
                Dim stdir As String = ddir + "\" ' default strucutures path in scnario folder.
                Directory.CreateDirectory(strDir)
                Directory.CreateDirectory(stdir)

                If Not dtmp_structures = "" Then
                    File.WriteAllText(strDir + "\" + "structures.txt", dtmp_structures.Trim, System.Text.Encoding.UTF8)
                End If
                SB.AppendLine("Creating structure file ..... [success]")
                TextBoxBuildStatus.Text = SB.ToString

                If Not dtmp_map = "" Then
                    File.WriteAllText(ddir + "\" + "map.txt", dtmp_map.Trim, System.Text.Encoding.UTF8)
                End If
                SB.AppendLine("Creating map file ..... [success]")
                TextBoxBuildStatus.Text = SB.ToString

                If Not dtmp_stations = "" Then
                    File.WriteAllText(ddir + "\" + "stations.txt", dtmp_stations.Trim, System.Text.Encoding.UTF8)
                End If
                SB.AppendLine("Creating station file ..... [success]")
                TextBoxBuildStatus.Text = SB.ToString

                If Not dtmp_sounds = "" Then
                    File.WriteAllText(ddir + "\" + "sounds.txt", dtmp_sounds.Trim, System.Text.Encoding.UTF8)
                End If
                SB.AppendLine("Creating sound file ..... [success]")
                TextBoxBuildStatus.Text = SB.ToString

              
                If Not dtmp_sounds3d = "" Then
                    File.WriteAllText(ddir + "\" + "sounds3d.txt", dtmp_sounds3d.Trim, System.Text.Encoding.UTF8)
                End If
                SB.AppendLine("Creating 3d sound file ..... [success]")
                TextBoxBuildStatus.Text = SB.ToString
                If Not dtmp_signal = "" Then
                    File.WriteAllText(ddir + "\" + "signals.txt", dtmp_signal.Trim, System.Text.Encoding.UTF8)
                End If
                SB.AppendLine("Creating signals file ..... [success]")
                TextBoxBuildStatus.Text = SB.ToString

                SB.AppendLine("Copying required files to BVE scenario folder .... ")
                SB.AppendLine()
                TextBoxBuildStatus.Text = SB.ToString

                ' The parent of the working directory plus \bve\bve5. For example, X:\tool\bin
                ' gives X:\tool\bve\bve5. With no separator in the path, LastIndexOf returns -1,
                ' Substring throws, and the outer Catch reports it.
                Dim bveDir As String = Environment.CurrentDirectory.Substring(0, Environment.CurrentDirectory.LastIndexOf(Path.DirectorySeparatorChar)) & "\bve\bve5"


                ' Lines are split on LF, and the loop starts at index 1, so the first line is
                ' never treated as an entry. The second comma field is a path relative to bveDir:
                ' the line "k, a\b.wav" followed by CR gives " a\b.wav" plus CR, which Trim
                ' reduces to "a\b.wav". A missing section trims to "", giving one element, so the
                ' loop does not run.
                Dim rsound() As String = Trim(dtmp_sounds).Split(ControlChars.Lf)
                Dim soundFile As String

                For i As Integer = 1 To rsound.Length - 1

                    Dim soundItem() As String = rsound(i).Split(",")
                    ' Lines with fewer than two fields also skip the progress update below.
                    If soundItem.Length < 2 Then Continue For

                    soundFile = bveDir & "\" & soundItem(1).Trim

                    If File.Exists(soundFile) Then
                        Try
                            ' Existing files are overwritten. A failed copy is logged and the loop
                            ' moves on instead of aborting the build.
                            My.Computer.FileSystem.CopyFile(soundFile, stdir & "\" & soundItem(1).Trim, True)
                            SB.AppendLine("Copying : " & soundFile & "..... [Success]")
                            TextBoxBuildStatus.Text = SB.ToString
                        Catch ex As Exception
                            SB.AppendLine("Copying : " & soundFile & "..... [Error : " & ex.Message & "]")
                            TextBoxBuildStatus.Text = SB.ToString

                        End Try
                    Else
                        SB.AppendLine("Copying : " & soundFile & "..... [File not exist]")
                        TextBoxBuildStatus.Text = SB.ToString
                    End If


                    ' Fraction of lines processed. With 4 lines, i = 1 gives 33.33, stored as 33,
                    ' and the last line gives 100.
                    ProgressBarBuild.Value = i / (rsound.Length - 1) * 100

                Next

                ' The same handling for 3D sounds; the progress bar restarts from this loop's own
                ' fraction.
                Dim rsound3d() As String = Trim(dtmp_sounds3d).Split(ControlChars.Lf)
                Dim sound3dFile As String

                For i As Integer = 1 To rsound3d.Length - 1
                    Dim sound3dItem() As String = rsound3d(i).Split(",")
                    If sound3dItem.Length < 2 Then Continue For

                    sound3dFile = bveDir & "\" & sound3dItem(1).Trim

                    If File.Exists(sound3dFile) Then
                        Try
                            My.Computer.FileSystem.CopyFile(sound3dFile, stdir & "\" & sound3dItem(1).Trim, True)
                            SB.AppendLine("Copying : " & sound3dFile & "..... [Success]")
                            TextBoxBuildStatus.Text = SB.ToString
                        Catch ex As Exception
                            SB.AppendLine("Copying : " & sound3dFile & "..... [Error : " & ex.Message & "]")
                            TextBoxBuildStatus.Text = SB.ToString
                        End Try
                    Else
                        SB.AppendLine("Copying : " & sound3dFile & "..... [File not exist]")
                        TextBoxBuildStatus.Text = SB.ToString
                    End If

                    ProgressBarBuild.Value = i / (rsound3d.Length - 1) * 100
                Next


                ' Source train folder under bve\bve5\trains. It is copied into the data folder
                ' under the same train name.
                Dim btrainDir As String = Environment.CurrentDirectory.Substring(0, Environment.CurrentDirectory.LastIndexOf(Path.DirectorySeparatorChar)) & "\bve\bve5\trains\" & train_name


                SB.AppendLine("Copying train data folder .... ")
                TextBoxBuildStatus.Text = SB.ToString
                ' The handler returns at once while the copy runs. If BackgroundWorker1 is still
                ' busy from an earlier build, RunWorkerAsync throws InvalidOperationException,
                ' which is caught below after the text files were already rewritten.
                BackgroundWorker1.RunWorkerAsync(New Object() {btrainDir, ddir & "\" & train_name})

            Catch ex As Exception
                ' Files written before the failure stay on disk.
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            MessageBox.Show("File not exist.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    Private Sub ButtonXMLBrowse_Click(sender As Object, e As EventArgs) Handles ButtonXMLBrowse.Click
        ' Parent of the working directory plus \data: X:\tool\bin gives X:\tool\data.
        Dim gbdir As String = Environment.CurrentDirectory.Substring(0, Environment.CurrentDirectory.LastIndexOf(Path.DirectorySeparatorChar)) & "\data"
        If Not gbdir = "" Then
            OpenFileDialog1.InitialDirectory = gbdir
        End If
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBoxXMLfile.Text = OpenFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread and touches no controls. AllDialogs shows the shell's copy
    ''' dialogs. Any exception, including a user cancel, reaches RunWorkerCompleted as e.Error
    ''' instead of being thrown here.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim arg = DirectCast(e.Argument, Object())

        My.Computer.FileSystem.CopyDirectory(arg(0).ToString, arg(1).ToString, FileIO.UIOption.AllDialogs)
    End Sub

    ''' <summary>
    ''' Runs after BackgroundWorker1 finishes. On error it logs and stops, so the structure copy
    ''' never starts. Otherwise it starts BackgroundWorker2 to copy resdir into strDir. Lines are
    ''' appended to the box directly, not through SB.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            TextBoxBuildStatus.Text &= "Train files not copied ..... [Error : " & e.Error.Message & "]"
            MessageBox.Show(e.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        TextBoxBuildStatus.Text &= "Train files copied." & vbNewLine & vbNewLine & "Copying strcture files ...." & vbNewLine

        BackgroundWorker2.RunWorkerAsync(New Object() {resdir, strDir})

    End Sub

    ''' <summary>
    ''' Copies the whole resource folder into the structures subfolder, with the same dialog and
    ''' error passing as BackgroundWorker1.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Dim arg = DirectCast(e.Argument, Object())
        My.Computer.FileSystem.CopyDirectory(arg(0).ToString, arg(1).ToString, FileIO.UIOption.AllDialogs)
    End Sub

    ''' <summary>
    ''' Last step of the chain. Only this path sets the progress bar to 100 and reports completion.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            TextBoxBuildStatus.Text &= "Structure files not copied ..... [Error : " & e.Error.Message & "]"
            MessageBox.Show(e.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        TextBoxBuildStatus.Text &= "Structure files copied."
        ProgressBarBuild.Value = 100
        MessageBox.Show("BVE 5 Trainsim route created successfully.", "Finish", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

End Class
