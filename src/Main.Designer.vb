<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.ButtonBuild = New System.Windows.Forms.Button()
        Me.TextBoxXMLfile = New System.Windows.Forms.TextBox()
        Me.ButtonXMLBrowse = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProgressBarBuild = New System.Windows.Forms.ProgressBar()
        Me.TextBoxBuildStatus = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ButtonScnDir = New System.Windows.Forms.Button()
        Me.ButtonResDir = New System.Windows.Forms.Button()
        Me.TextBoxScenarios = New System.Windows.Forms.TextBox()
        Me.TextBoxResource = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonAbout = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonBuild
        '
        Me.ButtonBuild.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonBuild.Image = CType(resources.GetObject("ButtonBuild.Image"), System.Drawing.Image)
        Me.ButtonBuild.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonBuild.Location = New System.Drawing.Point(586, 126)
        Me.ButtonBuild.Name = "ButtonBuild"
        Me.ButtonBuild.Size = New System.Drawing.Size(68, 23)
        Me.ButtonBuild.TabIndex = 0
        Me.ButtonBuild.Text = "Build"
        Me.ButtonBuild.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonBuild.UseVisualStyleBackColor = True
        '
        'TextBoxXMLfile
        '
        Me.TextBoxXMLfile.Location = New System.Drawing.Point(10, 45)
        Me.TextBoxXMLfile.Name = "TextBoxXMLfile"
        Me.TextBoxXMLfile.ReadOnly = True
        Me.TextBoxXMLfile.Size = New System.Drawing.Size(494, 20)
        Me.TextBoxXMLfile.TabIndex = 2
        '
        'ButtonXMLBrowse
        '
        Me.ButtonXMLBrowse.Image = CType(resources.GetObject("ButtonXMLBrowse.Image"), System.Drawing.Image)
        Me.ButtonXMLBrowse.Location = New System.Drawing.Point(522, 43)
        Me.ButtonXMLBrowse.Name = "ButtonXMLBrowse"
        Me.ButtonXMLBrowse.Size = New System.Drawing.Size(28, 23)
        Me.ButtonXMLBrowse.TabIndex = 3
        Me.ButtonXMLBrowse.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ButtonXMLBrowse)
        Me.GroupBox1.Controls.Add(Me.TextBoxXMLfile)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(556, 72)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "XML file"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(334, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Generated XML file by GB Maps. Please look in GB Maps data folder."
        '
        'ProgressBarBuild
        '
        Me.ProgressBarBuild.Location = New System.Drawing.Point(12, 162)
        Me.ProgressBarBuild.Name = "ProgressBarBuild"
        Me.ProgressBarBuild.Size = New System.Drawing.Size(642, 13)
        Me.ProgressBarBuild.TabIndex = 5
        '
        'TextBoxBuildStatus
        '
        Me.TextBoxBuildStatus.Location = New System.Drawing.Point(12, 181)
        Me.TextBoxBuildStatus.Multiline = True
        Me.TextBoxBuildStatus.Name = "TextBoxBuildStatus"
        Me.TextBoxBuildStatus.ReadOnly = True
        Me.TextBoxBuildStatus.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxBuildStatus.Size = New System.Drawing.Size(642, 173)
        Me.TextBoxBuildStatus.TabIndex = 6
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonScnDir)
        Me.GroupBox2.Controls.Add(Me.ButtonResDir)
        Me.GroupBox2.Controls.Add(Me.TextBoxScenarios)
        Me.GroupBox2.Controls.Add(Me.TextBoxResource)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(641, 73)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Folders"
        '
        'ButtonScnDir
        '
        Me.ButtonScnDir.Image = CType(resources.GetObject("ButtonScnDir.Image"), System.Drawing.Image)
        Me.ButtonScnDir.Location = New System.Drawing.Point(607, 42)
        Me.ButtonScnDir.Name = "ButtonScnDir"
        Me.ButtonScnDir.Size = New System.Drawing.Size(28, 23)
        Me.ButtonScnDir.TabIndex = 5
        Me.ButtonScnDir.UseVisualStyleBackColor = True
        '
        'ButtonResDir
        '
        Me.ButtonResDir.Image = CType(resources.GetObject("ButtonResDir.Image"), System.Drawing.Image)
        Me.ButtonResDir.Location = New System.Drawing.Point(607, 15)
        Me.ButtonResDir.Name = "ButtonResDir"
        Me.ButtonResDir.Size = New System.Drawing.Size(28, 23)
        Me.ButtonResDir.TabIndex = 4
        Me.ButtonResDir.UseVisualStyleBackColor = True
        '
        'TextBoxScenarios
        '
        Me.TextBoxScenarios.Location = New System.Drawing.Point(117, 44)
        Me.TextBoxScenarios.Name = "TextBoxScenarios"
        Me.TextBoxScenarios.Size = New System.Drawing.Size(472, 20)
        Me.TextBoxScenarios.TabIndex = 3
        '
        'TextBoxResource
        '
        Me.TextBoxResource.Location = New System.Drawing.Point(117, 17)
        Me.TextBoxResource.Name = "TextBoxResource"
        Me.TextBoxResource.Size = New System.Drawing.Size(472, 20)
        Me.TextBoxResource.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 47)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Scenarios folder"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "GB Maps Resources"
        '
        'ButtonAbout
        '
        Me.ButtonAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAbout.Image = CType(resources.GetObject("ButtonAbout.Image"), System.Drawing.Image)
        Me.ButtonAbout.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonAbout.Location = New System.Drawing.Point(586, 90)
        Me.ButtonAbout.Name = "ButtonAbout"
        Me.ButtonAbout.Size = New System.Drawing.Size(68, 23)
        Me.ButtonAbout.TabIndex = 8
        Me.ButtonAbout.Text = "About"
        Me.ButtonAbout.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonAbout.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "XML file|*.xml|All files|*.*"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(666, 366)
        Me.Controls.Add(Me.ButtonAbout)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TextBoxBuildStatus)
        Me.Controls.Add(Me.ProgressBarBuild)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButtonBuild)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Main"
        Me.Text = "GB Maps ギビマップ - BVE5 XML Parser"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonBuild As System.Windows.Forms.Button
    Friend WithEvents TextBoxXMLfile As System.Windows.Forms.TextBox
    Friend WithEvents ButtonXMLBrowse As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgressBarBuild As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBoxBuildStatus As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonScnDir As System.Windows.Forms.Button
    Friend WithEvents ButtonResDir As System.Windows.Forms.Button
    Friend WithEvents TextBoxScenarios As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxResource As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonAbout As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker

End Class
