<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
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
        Me.Label_SavedFtp = New System.Windows.Forms.Label()
        Me.ComboBox_SavedFtp = New System.Windows.Forms.ComboBox()
        Me.Button_Save = New System.Windows.Forms.Button()
        Me.Button_Delete = New System.Windows.Forms.Button()
        Me.Button_ClearPrivateData = New System.Windows.Forms.Button()
        Me.Label_FtpFolder = New System.Windows.Forms.Label()
        Me.txtFtpFolder = New System.Windows.Forms.TextBox()
        Me.Label_UserName = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.Label_Password = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label_HttpFolder = New System.Windows.Forms.Label()
        Me.txtHttpFolder = New System.Windows.Forms.TextBox()
        Me.CheckBox_AutoHttp = New System.Windows.Forms.CheckBox()
        Me.GroupBox_Advancement = New System.Windows.Forms.GroupBox()
        Me.Button_List = New System.Windows.Forms.Button()
        Me.Button_Up = New System.Windows.Forms.Button()
        Me.ListView_Files = New System.Windows.Forms.ListView()
        Me.ColumnHeader_Name = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader_Size = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader_Type = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader_Modified = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip_Files = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem_NewFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Rename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList_Icons = New System.Windows.Forms.ImageList(Me.components)
        Me.ProgressBar_Download = New System.Windows.Forms.ProgressBar()
        Me.Label_Progress = New System.Windows.Forms.Label()
        Me.Button_Abort = New System.Windows.Forms.Button()
        Me.ContextMenuStrip_Files.SuspendLayout()
        Me.GroupBox_Advancement.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label_SavedFtp
        '
        Me.Label_SavedFtp.AutoSize = True
        Me.Label_SavedFtp.Location = New System.Drawing.Point(12, 15)
        Me.Label_SavedFtp.Name = "Label_SavedFtp"
        Me.Label_SavedFtp.Size = New System.Drawing.Size(62, 13)
        Me.Label_SavedFtp.TabIndex = 0
        Me.Label_SavedFtp.Text = "Saved sites"
        '
        'ComboBox_SavedFtp
        '
        Me.ComboBox_SavedFtp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_SavedFtp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_SavedFtp.FormattingEnabled = True
        Me.ComboBox_SavedFtp.Location = New System.Drawing.Point(90, 12)
        Me.ComboBox_SavedFtp.Name = "ComboBox_SavedFtp"
        Me.ComboBox_SavedFtp.Size = New System.Drawing.Size(426, 21)
        Me.ComboBox_SavedFtp.TabIndex = 1
        '
        'Button_Save
        '
        Me.Button_Save.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Save.Location = New System.Drawing.Point(522, 10)
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.Size = New System.Drawing.Size(60, 24)
        Me.Button_Save.TabIndex = 2
        Me.Button_Save.Text = "Save"
        Me.Button_Save.UseVisualStyleBackColor = True
        '
        'Button_Delete
        '
        Me.Button_Delete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Delete.Location = New System.Drawing.Point(588, 10)
        Me.Button_Delete.Name = "Button_Delete"
        Me.Button_Delete.Size = New System.Drawing.Size(60, 24)
        Me.Button_Delete.TabIndex = 3
        Me.Button_Delete.Text = "Delete"
        Me.Button_Delete.UseVisualStyleBackColor = True
        '
        'Button_ClearPrivateData
        '
        Me.Button_ClearPrivateData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_ClearPrivateData.Location = New System.Drawing.Point(654, 10)
        Me.Button_ClearPrivateData.Name = "Button_ClearPrivateData"
        Me.Button_ClearPrivateData.Size = New System.Drawing.Size(118, 24)
        Me.Button_ClearPrivateData.TabIndex = 4
        Me.Button_ClearPrivateData.Text = "Clear passwords"
        Me.Button_ClearPrivateData.UseVisualStyleBackColor = True
        '
        'Label_FtpFolder
        '
        Me.Label_FtpFolder.AutoSize = True
        Me.Label_FtpFolder.Location = New System.Drawing.Point(12, 45)
        Me.Label_FtpFolder.Name = "Label_FtpFolder"
        Me.Label_FtpFolder.Size = New System.Drawing.Size(59, 13)
        Me.Label_FtpFolder.TabIndex = 5
        Me.Label_FtpFolder.Text = "FTP folder"
        '
        'txtFtpFolder
        '
        Me.txtFtpFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFtpFolder.Location = New System.Drawing.Point(90, 42)
        Me.txtFtpFolder.Name = "txtFtpFolder"
        Me.txtFtpFolder.Size = New System.Drawing.Size(682, 20)
        Me.txtFtpFolder.TabIndex = 6
        '
        'Label_UserName
        '
        Me.Label_UserName.AutoSize = True
        Me.Label_UserName.Location = New System.Drawing.Point(12, 73)
        Me.Label_UserName.Name = "Label_UserName"
        Me.Label_UserName.Size = New System.Drawing.Size(58, 13)
        Me.Label_UserName.TabIndex = 7
        Me.Label_UserName.Text = "User name"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(90, 70)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(160, 20)
        Me.txtUserName.TabIndex = 8
        '
        'Label_Password
        '
        Me.Label_Password.AutoSize = True
        Me.Label_Password.Location = New System.Drawing.Point(262, 73)
        Me.Label_Password.Name = "Label_Password"
        Me.Label_Password.Size = New System.Drawing.Size(53, 13)
        Me.Label_Password.TabIndex = 9
        Me.Label_Password.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(320, 70)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(160, 20)
        Me.txtPassword.TabIndex = 10
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'Label_HttpFolder
        '
        Me.Label_HttpFolder.AutoSize = True
        Me.Label_HttpFolder.Location = New System.Drawing.Point(12, 101)
        Me.Label_HttpFolder.Name = "Label_HttpFolder"
        Me.Label_HttpFolder.Size = New System.Drawing.Size(62, 13)
        Me.Label_HttpFolder.TabIndex = 11
        Me.Label_HttpFolder.Text = "Web folder"
        '
        'txtHttpFolder
        '
        Me.txtHttpFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHttpFolder.Location = New System.Drawing.Point(90, 98)
        Me.txtHttpFolder.Name = "txtHttpFolder"
        Me.txtHttpFolder.Size = New System.Drawing.Size(580, 20)
        Me.txtHttpFolder.TabIndex = 12
        '
        'CheckBox_AutoHttp
        '
        Me.CheckBox_AutoHttp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_AutoHttp.AutoSize = True
        Me.CheckBox_AutoHttp.Location = New System.Drawing.Point(680, 100)
        Me.CheckBox_AutoHttp.Name = "CheckBox_AutoHttp"
        Me.CheckBox_AutoHttp.Size = New System.Drawing.Size(73, 17)
        Me.CheckBox_AutoHttp.TabIndex = 13
        Me.CheckBox_AutoHttp.Text = "Automatic"
        Me.CheckBox_AutoHttp.UseVisualStyleBackColor = True
        '
        'Button_List
        '
        Me.Button_List.Location = New System.Drawing.Point(90, 126)
        Me.Button_List.Name = "Button_List"
        Me.Button_List.Size = New System.Drawing.Size(60, 24)
        Me.Button_List.TabIndex = 14
        Me.Button_List.Text = "List"
        Me.Button_List.UseVisualStyleBackColor = True
        '
        'Button_Up
        '
        Me.Button_Up.Location = New System.Drawing.Point(156, 126)
        Me.Button_Up.Name = "Button_Up"
        Me.Button_Up.Size = New System.Drawing.Size(60, 24)
        Me.Button_Up.TabIndex = 15
        Me.Button_Up.Text = "Up"
        Me.Button_Up.UseVisualStyleBackColor = True
        '
        'ListView_Files
        '
        Me.ListView_Files.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Files.AllowDrop = True
        Me.ListView_Files.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader_Name, Me.ColumnHeader_Size, Me.ColumnHeader_Type, Me.ColumnHeader_Modified})
        Me.ListView_Files.ContextMenuStrip = Me.ContextMenuStrip_Files
        Me.ListView_Files.FullRowSelect = True
        Me.ListView_Files.HideSelection = False
        Me.ListView_Files.LabelEdit = True
        Me.ListView_Files.Location = New System.Drawing.Point(12, 158)
        Me.ListView_Files.Name = "ListView_Files"
        Me.ListView_Files.Size = New System.Drawing.Size(760, 330)
        Me.ListView_Files.SmallImageList = Me.ImageList_Icons
        Me.ListView_Files.TabIndex = 16
        Me.ListView_Files.UseCompatibleStateImageBehavior = False
        Me.ListView_Files.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader_Name
        '
        Me.ColumnHeader_Name.Text = "Name"
        Me.ColumnHeader_Name.Width = 340
        '
        'ColumnHeader_Size
        '
        Me.ColumnHeader_Size.Text = "Size"
        Me.ColumnHeader_Size.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader_Size.Width = 110
        '
        'ColumnHeader_Type
        '
        Me.ColumnHeader_Type.Text = "Type"
        Me.ColumnHeader_Type.Width = 80
        '
        'ColumnHeader_Modified
        '
        Me.ColumnHeader_Modified.Text = "Modified"
        Me.ColumnHeader_Modified.Width = 200
        '
        'ContextMenuStrip_Files
        '
        Me.ContextMenuStrip_Files.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_NewFolder, Me.ToolStripMenuItem_Rename, Me.ToolStripMenuItem_Delete})
        Me.ContextMenuStrip_Files.Name = "ContextMenuStrip_Files"
        Me.ContextMenuStrip_Files.Size = New System.Drawing.Size(136, 70)
        '
        'ToolStripMenuItem_NewFolder
        '
        Me.ToolStripMenuItem_NewFolder.Name = "ToolStripMenuItem_NewFolder"
        Me.ToolStripMenuItem_NewFolder.Size = New System.Drawing.Size(135, 22)
        Me.ToolStripMenuItem_NewFolder.Text = "New folder"
        '
        'ToolStripMenuItem_Rename
        '
        Me.ToolStripMenuItem_Rename.Name = "ToolStripMenuItem_Rename"
        Me.ToolStripMenuItem_Rename.Size = New System.Drawing.Size(135, 22)
        Me.ToolStripMenuItem_Rename.Text = "Rename"
        '
        'ToolStripMenuItem_Delete
        '
        Me.ToolStripMenuItem_Delete.Name = "ToolStripMenuItem_Delete"
        Me.ToolStripMenuItem_Delete.Size = New System.Drawing.Size(135, 22)
        Me.ToolStripMenuItem_Delete.Text = "Delete"
        '
        'ImageList_Icons
        '
        Me.ImageList_Icons.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList_Icons.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList_Icons.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox_Advancement
        '
        Me.GroupBox_Advancement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_Advancement.Controls.Add(Me.Button_Abort)
        Me.GroupBox_Advancement.Controls.Add(Me.Label_Progress)
        Me.GroupBox_Advancement.Controls.Add(Me.ProgressBar_Download)
        Me.GroupBox_Advancement.Location = New System.Drawing.Point(12, 495)
        Me.GroupBox_Advancement.Name = "GroupBox_Advancement"
        Me.GroupBox_Advancement.Size = New System.Drawing.Size(760, 54)
        Me.GroupBox_Advancement.TabIndex = 17
        Me.GroupBox_Advancement.TabStop = False
        '
        'ProgressBar_Download
        '
        Me.ProgressBar_Download.Location = New System.Drawing.Point(10, 20)
        Me.ProgressBar_Download.Name = "ProgressBar_Download"
        Me.ProgressBar_Download.Size = New System.Drawing.Size(300, 22)
        Me.ProgressBar_Download.TabIndex = 0
        '
        'Label_Progress
        '
        Me.Label_Progress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Progress.Location = New System.Drawing.Point(320, 24)
        Me.Label_Progress.Name = "Label_Progress"
        Me.Label_Progress.Size = New System.Drawing.Size(344, 18)
        Me.Label_Progress.TabIndex = 1
        '
        'Button_Abort
        '
        Me.Button_Abort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abort.Location = New System.Drawing.Point(674, 19)
        Me.Button_Abort.Name = "Button_Abort"
        Me.Button_Abort.Size = New System.Drawing.Size(76, 24)
        Me.Button_Abort.TabIndex = 2
        Me.Button_Abort.Text = "Abort"
        Me.Button_Abort.UseVisualStyleBackColor = True
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.GroupBox_Advancement)
        Me.Controls.Add(Me.ListView_Files)
        Me.Controls.Add(Me.Button_Up)
        Me.Controls.Add(Me.Button_List)
        Me.Controls.Add(Me.CheckBox_AutoHttp)
        Me.Controls.Add(Me.txtHttpFolder)
        Me.Controls.Add(Me.Label_HttpFolder)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.Label_Password)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.Label_UserName)
        Me.Controls.Add(Me.txtFtpFolder)
        Me.Controls.Add(Me.Label_FtpFolder)
        Me.Controls.Add(Me.Button_ClearPrivateData)
        Me.Controls.Add(Me.Button_Delete)
        Me.Controls.Add(Me.Button_Save)
        Me.Controls.Add(Me.ComboBox_SavedFtp)
        Me.Controls.Add(Me.Label_SavedFtp)
        Me.Name = "Form_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MelreVel"
        Me.ContextMenuStrip_Files.ResumeLayout(False)
        Me.GroupBox_Advancement.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label_SavedFtp As System.Windows.Forms.Label
    Friend WithEvents ComboBox_SavedFtp As System.Windows.Forms.ComboBox
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_Delete As System.Windows.Forms.Button
    Friend WithEvents Button_ClearPrivateData As System.Windows.Forms.Button
    Friend WithEvents Label_FtpFolder As System.Windows.Forms.Label
    Friend WithEvents txtFtpFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label_UserName As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label_Password As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label_HttpFolder As System.Windows.Forms.Label
    Friend WithEvents txtHttpFolder As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_AutoHttp As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox_Advancement As System.Windows.Forms.GroupBox
    Friend WithEvents Button_List As System.Windows.Forms.Button
    Friend WithEvents Button_Up As System.Windows.Forms.Button
    Friend WithEvents ListView_Files As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader_Name As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader_Size As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader_Type As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader_Modified As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip_Files As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem_NewFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_Rename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList_Icons As System.Windows.Forms.ImageList
    Friend WithEvents ProgressBar_Download As System.Windows.Forms.ProgressBar
    Friend WithEvents Label_Progress As System.Windows.Forms.Label
    Friend WithEvents Button_Abort As System.Windows.Forms.Button
End Class
