Namespace FileBrowser
Partial Public Class FolderTree
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Note: the following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.treeDirectories = New System.Windows.Forms.TreeView()
        Me.ctxDirList = New System.Windows.Forms.ContextMenu()
        Me.mnuFileCut = New System.Windows.Forms.MenuItem()
        Me.mnuFileCopy = New System.Windows.Forms.MenuItem()
        Me.mnuFilePaste = New System.Windows.Forms.MenuItem()
        Me.mnuFileDelete = New System.Windows.Forms.MenuItem()
        Me.mnuFileNew = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuFileRename = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuFileProperties = New System.Windows.Forms.MenuItem()
        Me.lstImages = New System.Windows.Forms.ImageList()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'treeDirectories
        '
        Me.treeDirectories.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeDirectories.CheckBoxes = False
        Me.treeDirectories.ContextMenu = Me.ctxDirList
        Me.treeDirectories.ImageIndex = 0
        Me.treeDirectories.ImageList = Me.lstImages
        Me.treeDirectories.Indent = 16
        Me.treeDirectories.Location = New System.Drawing.Point(0, 27)
        Me.treeDirectories.Name = TextDecoder.StringDecoder.da("dAB2AA==")
        Me.treeDirectories.PathSeparator = TextDecoder.StringDecoder.da("XABcAA==")
        Me.treeDirectories.SelectedImageIndex = 0
        Me.treeDirectories.Size = New System.Drawing.Size(188, 129)
        Me.treeDirectories.TabIndex = 1
        AddHandler Me.treeDirectories.AfterCheck, AddressOf Me.treeDirectories_AfterCheck
        AddHandler Me.treeDirectories.BeforeExpand, AddressOf Me.treeDirectories_BeforeExpand
        AddHandler Me.treeDirectories.AfterSelect, AddressOf Me.treeDirectories_AfterSelect
        '
        'ctxDirList
        '
        Me.ctxDirList.MenuItems.Add(Me.mnuFileCut)
        Me.ctxDirList.MenuItems.Add(Me.mnuFileCopy)
        Me.ctxDirList.MenuItems.Add(Me.mnuFilePaste)
        Me.ctxDirList.MenuItems.Add(Me.mnuFileDelete)
        Me.ctxDirList.MenuItems.Add(Me.mnuFileNew)
        Me.ctxDirList.MenuItems.Add(Me.MenuItem1)
        Me.ctxDirList.MenuItems.Add(Me.mnuFileRename)
        Me.ctxDirList.MenuItems.Add(Me.MenuItem3)
        Me.ctxDirList.MenuItems.Add(Me.mnuFileProperties)
        '
        'mnuFileCut
        '
        Me.mnuFileCut.Text = TextDecoder.StringDecoder.da("QwB1AHQA")
        AddHandler Me.mnuFileCut.Click, AddressOf Me.OnCut
        '
        'mnuFileCopy
        '
        Me.mnuFileCopy.Text = TextDecoder.StringDecoder.da("QwBvAHAAeQA=")
        '
        'mnuFilePaste
        '
        Me.mnuFilePaste.Enabled = False
        Me.mnuFilePaste.Text = ""
        AddHandler Me.mnuFilePaste.Click, AddressOf Me.OnPaste
        '
        'mnuFileDelete
        '
        AddHandler Me.mnuFileDelete.Click, AddressOf Me.OnDelete
        '
        'mnuFileNew
        '
        AddHandler Me.mnuFileNew.Click, AddressOf Me.OnNewFile
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = TextDecoder.StringDecoder.da("LQA=")
        '
        'mnuFileProperties
        '
        Me.mnuFileProperties.Enabled = False
        Me.mnuFileProperties.Text = TextDecoder.StringDecoder.da("UAByAG8AcABlAHIAdABpAGUAcwA=")
        '
        'mnuFileRename
        '
        Me.mnuFileRename.Text = ""
        '
        'lstImages
        '
        Me.lstImages.Images.Clear()
        Me.lstImages.Images.Add(My.Forms.ChatForm.FolderClose.Image)
        Me.lstImages.Images.Add(My.Forms.ChatForm.FolderOpen.Image)
        Me.lstImages.Images.Add(My.Forms.ChatForm.File.Image)
        '
        'txtPath
        '
        Me.txtPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.Location = New System.Drawing.Point(65, 3)
        Me.txtPath.Name = ""
        Me.txtPath.Size = New System.Drawing.Size(120, 21)
        Me.txtPath.TabIndex = 4
        '
        'lblPath
        '
        Me.lblPath.Location = New System.Drawing.Point(1, 5)
        Me.lblPath.Name = ""
        Me.lblPath.Size = New System.Drawing.Size(63, 16)
        Me.lblPath.Text = ""
        '
        'FolderTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.treeDirectories)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.txtPath)
        Me.Name = TextDecoder.StringDecoder.da("RQB4AHAAbABvAHIAZQByAA==")
        Me.Size = New System.Drawing.Size(188, 156)
        Me.ResumeLayout(False)

    End Sub

    Private treeDirectories As System.Windows.Forms.TreeView
    Private txtPath As System.Windows.Forms.TextBox
    Private lblPath As System.Windows.Forms.Label
    Private ctxDirList As System.Windows.Forms.ContextMenu
    Private mnuFileCut As System.Windows.Forms.MenuItem
    Private mnuFileCopy As System.Windows.Forms.MenuItem
    Private mnuFilePaste As System.Windows.Forms.MenuItem
    Private mnuFileDelete As System.Windows.Forms.MenuItem
    Private mnuFileNew As System.Windows.Forms.MenuItem
    Private mnuFileRename As System.Windows.Forms.MenuItem
    Private lstImages As System.Windows.Forms.ImageList
    Private MenuItem1 As System.Windows.Forms.MenuItem
    Private mnuFileProperties As System.Windows.Forms.MenuItem
    Private MenuItem3 As System.Windows.Forms.MenuItem

End Class
End Namespace
