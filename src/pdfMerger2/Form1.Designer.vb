Namespace pdfMerger2
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.gbFolders = New System.Windows.Forms.GroupBox
        Me.btnFolderRemove = New System.Windows.Forms.Button
        Me.btnFolderAdd = New System.Windows.Forms.Button
        Me.lbFolders = New System.Windows.Forms.ListBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.gbFolder = New System.Windows.Forms.GroupBox
        Me.lblDestFileSize = New System.Windows.Forms.Label
        Me.lblSourceFilesCount = New System.Windows.Forms.Label
        Me.rbAppend = New System.Windows.Forms.RadioButton
        Me.rbInsert = New System.Windows.Forms.RadioButton
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnPdf = New System.Windows.Forms.Button
        Me.lblMessageProcessedItemCounter = New System.Windows.Forms.Label
        Me.lblMessageProcessedFile = New System.Windows.Forms.Label
        Me.btnProcessStart = New System.Windows.Forms.Button
        Me.txtSourceFolder = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.nudDestFileMaxSize = New System.Windows.Forms.NumericUpDown
        Me.cbSourceFileDelete = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnMergeDestination = New System.Windows.Forms.Button
        Me.txtDestFileName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.lblAddItemLastSelectedFolder = New System.Windows.Forms.Label
        Me.gbFolders.SuspendLayout()
        Me.gbFolder.SuspendLayout()
        CType(Me.nudDestFileMaxSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbFolders
        '
        Me.gbFolders.Controls.Add(Me.btnFolderRemove)
        Me.gbFolders.Controls.Add(Me.btnFolderAdd)
        Me.gbFolders.Controls.Add(Me.lbFolders)
        Me.gbFolders.Location = New System.Drawing.Point(12, 12)
        Me.gbFolders.Name = "gbFolders"
        Me.gbFolders.Size = New System.Drawing.Size(284, 654)
        Me.gbFolders.TabIndex = 0
        Me.gbFolders.TabStop = False
        Me.gbFolders.Text = "Ordnerliste"
        '
        'btnFolderRemove
        '
        Me.btnFolderRemove.Location = New System.Drawing.Point(36, 619)
        Me.btnFolderRemove.Name = "btnFolderRemove"
        Me.btnFolderRemove.Size = New System.Drawing.Size(25, 23)
        Me.btnFolderRemove.TabIndex = 2
        Me.btnFolderRemove.TabStop = False
        Me.btnFolderRemove.Text = "-"
        Me.btnFolderRemove.UseVisualStyleBackColor = True
        '
        'btnFolderAdd
        '
        Me.btnFolderAdd.Location = New System.Drawing.Point(12, 619)
        Me.btnFolderAdd.Name = "btnFolderAdd"
        Me.btnFolderAdd.Size = New System.Drawing.Size(25, 23)
        Me.btnFolderAdd.TabIndex = 1
        Me.btnFolderAdd.Text = "+"
        Me.btnFolderAdd.UseVisualStyleBackColor = True
        '
        'lbFolders
        '
        Me.lbFolders.FormattingEnabled = True
        Me.lbFolders.Location = New System.Drawing.Point(12, 24)
        Me.lbFolders.Name = "lbFolders"
        Me.lbFolders.Size = New System.Drawing.Size(260, 589)
        Me.lbFolders.TabIndex = 0
        '
        'gbFolder
        '
        Me.gbFolder.Controls.Add(Me.lblAddItemLastSelectedFolder)
        Me.gbFolder.Controls.Add(Me.lblDestFileSize)
        Me.gbFolder.Controls.Add(Me.lblSourceFilesCount)
        Me.gbFolder.Controls.Add(Me.rbAppend)
        Me.gbFolder.Controls.Add(Me.rbInsert)
        Me.gbFolder.Controls.Add(Me.CheckBox1)
        Me.gbFolder.Controls.Add(Me.Label1)
        Me.gbFolder.Controls.Add(Me.btnPdf)
        Me.gbFolder.Controls.Add(Me.lblMessageProcessedItemCounter)
        Me.gbFolder.Controls.Add(Me.lblMessageProcessedFile)
        Me.gbFolder.Controls.Add(Me.btnProcessStart)
        Me.gbFolder.Controls.Add(Me.txtSourceFolder)
        Me.gbFolder.Controls.Add(Me.Label6)
        Me.gbFolder.Controls.Add(Me.ProgressBar1)
        Me.gbFolder.Controls.Add(Me.nudDestFileMaxSize)
        Me.gbFolder.Controls.Add(Me.cbSourceFileDelete)
        Me.gbFolder.Controls.Add(Me.Label5)
        Me.gbFolder.Controls.Add(Me.btnMergeDestination)
        Me.gbFolder.Controls.Add(Me.txtDestFileName)
        Me.gbFolder.Controls.Add(Me.Label4)
        Me.gbFolder.Controls.Add(Me.txtDescription)
        Me.gbFolder.Controls.Add(Me.Label3)
        Me.gbFolder.Controls.Add(Me.Label2)
        Me.gbFolder.Controls.Add(Me.txtName)
        Me.gbFolder.Location = New System.Drawing.Point(308, 12)
        Me.gbFolder.Name = "gbFolder"
        Me.gbFolder.Size = New System.Drawing.Size(460, 654)
        Me.gbFolder.TabIndex = 1
        Me.gbFolder.TabStop = False
        Me.gbFolder.Text = "Ordner"
        '
        'lblDestFileSize
        '
        Me.lblDestFileSize.AutoSize = True
        Me.lblDestFileSize.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblDestFileSize.Location = New System.Drawing.Point(190, 288)
        Me.lblDestFileSize.Name = "lblDestFileSize"
        Me.lblDestFileSize.Size = New System.Drawing.Size(13, 13)
        Me.lblDestFileSize.TabIndex = 27
        Me.lblDestFileSize.Text = "0"
        '
        'lblSourceFilesCount
        '
        Me.lblSourceFilesCount.AutoSize = True
        Me.lblSourceFilesCount.Location = New System.Drawing.Point(15, 170)
        Me.lblSourceFilesCount.Name = "lblSourceFilesCount"
        Me.lblSourceFilesCount.Size = New System.Drawing.Size(13, 13)
        Me.lblSourceFilesCount.TabIndex = 26
        Me.lblSourceFilesCount.Text = "0"
        Me.lblSourceFilesCount.Visible = False
        '
        'rbAppend
        '
        Me.rbAppend.AutoSize = True
        Me.rbAppend.Checked = True
        Me.rbAppend.Location = New System.Drawing.Point(103, 341)
        Me.rbAppend.Name = "rbAppend"
        Me.rbAppend.Size = New System.Drawing.Size(155, 17)
        Me.rbAppend.TabIndex = 25
        Me.rbAppend.TabStop = True
        Me.rbAppend.Text = "Quell-Pdf am Ende anfügen"
        Me.rbAppend.UseVisualStyleBackColor = True
        '
        'rbInsert
        '
        Me.rbInsert.AutoSize = True
        Me.rbInsert.Location = New System.Drawing.Point(103, 318)
        Me.rbInsert.Name = "rbInsert"
        Me.rbInsert.Size = New System.Drawing.Size(166, 17)
        Me.rbInsert.TabIndex = 24
        Me.rbInsert.Text = "Quell-Pdf am Anfang einfügen"
        Me.rbInsert.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Location = New System.Drawing.Point(103, 370)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(204, 17)
        Me.CheckBox1.TabIndex = 22
        Me.CheckBox1.Text = "Trennblatt für jedes Quell-Pdf zufügen"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 322)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Optionen:"
        '
        'btnPdf
        '
        Me.btnPdf.Location = New System.Drawing.Point(356, 286)
        Me.btnPdf.Name = "btnPdf"
        Me.btnPdf.Size = New System.Drawing.Size(90, 23)
        Me.btnPdf.TabIndex = 18
        Me.btnPdf.Text = "Pdf"
        Me.btnPdf.UseVisualStyleBackColor = True
        Me.btnPdf.Visible = False
        '
        'lblMessageProcessedItemCounter
        '
        Me.lblMessageProcessedItemCounter.AutoSize = True
        Me.lblMessageProcessedItemCounter.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblMessageProcessedItemCounter.Location = New System.Drawing.Point(12, 533)
        Me.lblMessageProcessedItemCounter.Name = "lblMessageProcessedItemCounter"
        Me.lblMessageProcessedItemCounter.Size = New System.Drawing.Size(114, 13)
        Me.lblMessageProcessedItemCounter.TabIndex = 17
        Me.lblMessageProcessedItemCounter.Text = "ProcessedItemCounter"
        Me.lblMessageProcessedItemCounter.Visible = False
        '
        'lblMessageProcessedFile
        '
        Me.lblMessageProcessedFile.AutoSize = True
        Me.lblMessageProcessedFile.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblMessageProcessedFile.Location = New System.Drawing.Point(15, 575)
        Me.lblMessageProcessedFile.Name = "lblMessageProcessedFile"
        Me.lblMessageProcessedFile.Size = New System.Drawing.Size(73, 13)
        Me.lblMessageProcessedFile.TabIndex = 16
        Me.lblMessageProcessedFile.Text = "ProcessedFile"
        Me.lblMessageProcessedFile.Visible = False
        '
        'btnProcessStart
        '
        Me.btnProcessStart.Location = New System.Drawing.Point(356, 619)
        Me.btnProcessStart.Name = "btnProcessStart"
        Me.btnProcessStart.Size = New System.Drawing.Size(90, 23)
        Me.btnProcessStart.TabIndex = 15
        Me.btnProcessStart.Text = "Starten"
        Me.btnProcessStart.UseVisualStyleBackColor = True
        '
        'txtSourceFolder
        '
        Me.txtSourceFolder.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtSourceFolder.Location = New System.Drawing.Point(103, 154)
        Me.txtSourceFolder.Multiline = True
        Me.txtSourceFolder.Name = "txtSourceFolder"
        Me.txtSourceFolder.ReadOnly = True
        Me.txtSourceFolder.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSourceFolder.Size = New System.Drawing.Size(343, 88)
        Me.txtSourceFolder.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 157)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Quellordner:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 549)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(431, 23)
        Me.ProgressBar1.TabIndex = 12
        Me.ProgressBar1.Visible = False
        '
        'nudDestFileMaxSize
        '
        Me.nudDestFileMaxSize.Location = New System.Drawing.Point(103, 286)
        Me.nudDestFileMaxSize.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudDestFileMaxSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDestFileMaxSize.Name = "nudDestFileMaxSize"
        Me.nudDestFileMaxSize.Size = New System.Drawing.Size(75, 20)
        Me.nudDestFileMaxSize.TabIndex = 11
        Me.nudDestFileMaxSize.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'cbSourceFileDelete
        '
        Me.cbSourceFileDelete.AutoSize = True
        Me.cbSourceFileDelete.Location = New System.Drawing.Point(103, 393)
        Me.cbSourceFileDelete.Name = "cbSourceFileDelete"
        Me.cbSourceFileDelete.Size = New System.Drawing.Size(199, 17)
        Me.cbSourceFileDelete.TabIndex = 10
        Me.cbSourceFileDelete.Text = "Quell-Pdf nach Verarbeitung löschen"
        Me.cbSourceFileDelete.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 288)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Max. Größe (MB):"
        '
        'btnMergeDestination
        '
        Me.btnMergeDestination.Location = New System.Drawing.Point(417, 260)
        Me.btnMergeDestination.Name = "btnMergeDestination"
        Me.btnMergeDestination.Size = New System.Drawing.Size(29, 20)
        Me.btnMergeDestination.TabIndex = 7
        Me.btnMergeDestination.Text = "..."
        Me.btnMergeDestination.UseVisualStyleBackColor = True
        '
        'txtDestFileName
        '
        Me.txtDestFileName.Location = New System.Drawing.Point(103, 260)
        Me.txtDestFileName.Name = "txtDestFileName"
        Me.txtDestFileName.ReadOnly = True
        Me.txtDestFileName.Size = New System.Drawing.Size(310, 20)
        Me.txtDestFileName.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 264)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Archiv-Pdf:"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(103, 50)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(343, 88)
        Me.txtDescription.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Beschreibung:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Bezeichnung:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(103, 24)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(343, 20)
        Me.txtName.TabIndex = 1
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lblAddItemLastSelectedFolder
        '
        Me.lblAddItemLastSelectedFolder.AutoSize = True
        Me.lblAddItemLastSelectedFolder.Location = New System.Drawing.Point(15, 144)
        Me.lblAddItemLastSelectedFolder.Name = "lblAddItemLastSelectedFolder"
        Me.lblAddItemLastSelectedFolder.Size = New System.Drawing.Size(13, 13)
        Me.lblAddItemLastSelectedFolder.TabIndex = 28
        Me.lblAddItemLastSelectedFolder.Text = "0"
        Me.lblAddItemLastSelectedFolder.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 679)
        Me.Controls.Add(Me.gbFolder)
        Me.Controls.Add(Me.gbFolders)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pdf-Merger - BETA"
        Me.gbFolders.ResumeLayout(False)
        Me.gbFolder.ResumeLayout(False)
        Me.gbFolder.PerformLayout()
        CType(Me.nudDestFileMaxSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbFolders As System.Windows.Forms.GroupBox
    Friend WithEvents lbFolders As System.Windows.Forms.ListBox
    Friend WithEvents btnFolderRemove As System.Windows.Forms.Button
    Friend WithEvents btnFolderAdd As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents gbFolder As System.Windows.Forms.GroupBox
    Friend WithEvents btnMergeDestination As System.Windows.Forms.Button
    Friend WithEvents txtDestFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents nudDestFileMaxSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbSourceFileDelete As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSourceFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnProcessStart As System.Windows.Forms.Button
    Friend WithEvents lblMessageProcessedFile As System.Windows.Forms.Label
    Friend WithEvents lblMessageProcessedItemCounter As System.Windows.Forms.Label
    Friend WithEvents btnPdf As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents rbAppend As System.Windows.Forms.RadioButton
    Friend WithEvents rbInsert As System.Windows.Forms.RadioButton
    Friend WithEvents lblSourceFilesCount As System.Windows.Forms.Label
    Friend WithEvents lblDestFileSize As System.Windows.Forms.Label
    Friend WithEvents lblAddItemLastSelectedFolder As System.Windows.Forms.Label

End Class
End Namespace
