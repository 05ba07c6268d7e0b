' Shows the directories under RootPath as a tree, with the matching files too when ShowFiles is
' on, and supports cut, copy-on-delete, paste and new-folder actions on it. LoadTree builds the
' first two levels, and the expand and check handlers add deeper levels as they are needed.
' FoundInParent and FoundFileInParent keep repeated loads from adding duplicate nodes. Every
' node's FullPath is relative and joined with mSeparator, and GetFullPath turns it into a disk
' path by prefixing RootPath. Cut and delete record a pending path in mCuttedString, and OnPaste
' then copies it, and also removes the source if it was cut.
Imports System.IO

Namespace FileBrowser
Public Class FolderTree

    ''' <summary>
    ''' True when the pending path came from OnCut, so that OnPaste deletes the source after
    ''' copying; OnDelete sets it False, so its paste only copies.
    ''' </summary>
    Private mbCutted As Boolean
    ''' <summary>
    ''' Backs CheckBoxes; when True, CheckedPaths is rebuilt from the checked nodes instead of from
    ''' the last selection.
    ''' </summary>
    Private mbMultiSelectEnabled As Boolean
    ''' <summary>
    ''' Backs ShowFiles; while False, InitializeNodes returns at once, so no file nodes are ever
    ''' added.
    ''' </summary>
    Private mbEnhancedExplorer As Boolean
    ''' <summary>
    ''' Holds the full paths that CheckedPaths returns: the single selected node in single-select
    ''' mode, or all checked nodes in multi-select mode.
    ''' </summary>
    Private mSelectedFileArray As ArrayList
    ''' <summary>
    ''' Full disk path waiting to be pasted, set by OnCut and OnDelete.
    ''' </summary>
    Private mCuttedString As String
    ''' <summary>
    ''' The platform directory separator as a string; it is also the tree's PathSeparator, so node
    ''' FullPath segments are joined with it.
    ''' </summary>
    Private mSeparator As String

    ''' <summary>
    ''' Search pattern passed to GetFiles when file nodes are built; changing it through FileFilter
    ''' reloads the tree.
    ''' </summary>
    Private mFilterPattern As String
    Public ExpandOnLoad As Boolean
    ''' <summary>
    ''' Node paths are appended to this with no separator in between, so it must end with one:
    ''' RootPath "\data\" and node path "docs\a" give "\data\docs\a".
    ''' </summary>
    Public RootPath As String

    <System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError:=True)> _
    Private Shared Function ExtractIconEx(ByVal lpszFile As String, _
     ByVal nIconIndex As Int32, ByVal phiconLarge As Int32, ByRef phiconSmall As IntPtr, _
      ByVal nIcons As UInt32) As IntPtr

    End Function

    Shared Sub New()
    End Sub
    Public Sub New()
        mbMultiSelectEnabled = False
        mbEnhancedExplorer = False
        ' Set before InitializeComponent, but it can only be given to the tree after that call,
        ' because the tree control is created inside it.
        mSeparator = Path.DirectorySeparatorChar.ToString()
        mFilterPattern = TextDecoder.StringDecoder.da("KgAuACoA")

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.treeDirectories.PathSeparator = mSeparator
        ' Created last; AfterSelect and CheckedPaths use it without checking for Nothing.
        mSelectedFileArray = New ArrayList()

    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from RootPath, with the root's subdirectories sorted by name, each
    ''' already holding its own files and subdirectories one level down, so each top node can show
    ''' an expand mark before it is opened.
    ''' </summary>
    Public Sub LoadTree()

        Try
            ' Cleared before BeginUpdate, so the empty tree can be painted once before the batch
            ' of additions.
            treeDirectories.Nodes.Clear()
            treeDirectories.BeginUpdate()
            Dim _iLoop As Integer
            Dim _di As New DirectoryInfo(RootPath)
            Dim _diArray As DirectoryInfo() = _di.GetDirectories()
            Dim _saFirstLevelSorted As New ArrayList
            For _iLoop = 0 To _diArray.GetUpperBound(0)
                _saFirstLevelSorted.Add(_diArray(_iLoop).Name)
            Next _iLoop

            ' ArrayList.Sort uses the default string comparer, so top-level folders appear in
            ' culture-aware alphabetical order; deeper levels are not sorted.
            _saFirstLevelSorted.Sort()

            For _iLoop = 0 To _saFirstLevelSorted.Count - 1
                Dim _tnChildNode As New TreeNode(_saFirstLevelSorted(_iLoop).ToString())
                ' Image 0 for a folder and image 1 when it is selected; file nodes use image 2 in
                ' both cases.
                _tnChildNode.ImageIndex = 0
                _tnChildNode.SelectedImageIndex = 1
                treeDirectories.Nodes.Add(_tnChildNode)

                ' Files are added before subdirectories, so under each top node the file entries
                ' come first.
                InitializeNodes(New DirectoryInfo(RootPath + _saFirstLevelSorted(_iLoop).ToString() + _
                 TextDecoder.StringDecoder.da("XAA=")), _tnChildNode)
                ExpandDirectories(New DirectoryInfo(RootPath + _saFirstLevelSorted(_iLoop).ToString() + _
                 TextDecoder.StringDecoder.da("XAA=")), _tnChildNode)

            Next _iLoop

            treeDirectories.EndUpdate()

        Catch _ex As Exception
            ' Also ends the update on failure, so the control keeps repainting; the nodes added
            ' before the error stay in the tree.
            treeDirectories.EndUpdate()
            MessageBox.Show(_ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, it calls itself for every child directory, so it loads every level below
    ''' tnParent, not just one. Any exception is swallowed, which leaves the subtree only partly
    ''' filled.
    ''' </summary>
    Private Sub ExpandFirstLevelNodes(ByVal diPath As DirectoryInfo, ByVal tnParent As TreeNode)
        Try
            For Lp As Integer = 0 To tnParent.Nodes.Count - 1
                ' Skips file nodes, so only directories are descended into.
                If (Directory.Exists(GetFullPath(tnParent.Nodes(Lp).FullPath))) Then

                    Dim diChildDirInfo As New DirectoryInfo(GetFullPath((tnParent.Nodes(Lp).FullPath)))
                    InitializeNodes(diChildDirInfo, tnParent.Nodes(Lp))
                    ExpandDirectories(diChildDirInfo, tnParent.Nodes(Lp))
                    ExpandFirstLevelNodes(diChildDirInfo, tnParent.Nodes(Lp))

                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Adds one node for each subdirectory of diPath that tnParent does not already hold by name,
    ''' in the order GetDirectories returns them. Read errors, such as access denied, are ignored
    ''' and leave tnParent unchanged from that point on.
    ''' </summary>
    Private Sub ExpandDirectories(ByVal diPath As DirectoryInfo, ByVal tnParent As TreeNode)
        Dim saLoop As New ArrayList
        Try
            Dim diArray As DirectoryInfo() = diPath.GetDirectories()
            Dim iLoop As Integer
            For iLoop = 0 To diArray.GetUpperBound(0)
                If Not FoundInParent(diArray(iLoop).Name, tnParent) Then
                    saLoop.Add(diArray(iLoop).Name)
                    Dim _tnChild As New TreeNode(diArray(iLoop).Name)
                    _tnChild.ImageIndex = 0
                    _tnChild.SelectedImageIndex = 1

                    tnParent.Nodes.Add(_tnChild)
                End If

            Next iLoop
            saLoop.Sort()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds file nodes matching mFilterPattern under tnParent, sorted by name and placed after any
    ''' existing children. It does nothing while ShowFiles is off, and it skips names already
    ''' present, so calling it again on the same node is harmless.
    ''' </summary>
    Private Sub InitializeNodes(ByVal diPath As DirectoryInfo, ByVal tnParent As TreeNode)
        If mbEnhancedExplorer = False Then Return
        Dim saLoop As New ArrayList

        Try
            Dim diArray As FileInfo() = diPath.GetFiles(mFilterPattern)
            Dim iLoop As Integer
            For iLoop = 0 To diArray.GetUpperBound(0)
                If Not FoundFileInParent(diArray(iLoop).Name, tnParent) Then
                    saLoop.Add(diArray(iLoop).Name)
                End If

            Next iLoop

            saLoop.Sort()
            Dim _iLoopFileName As Integer
            For _iLoopFileName = 0 To saLoop.Count - 1
                Dim _tnChild As New TreeNode(saLoop(_iLoopFileName).ToString())

                _tnChild.ImageIndex = 2
                _tnChild.SelectedImageIndex = 2
                tnParent.Nodes.Add(_tnChild)

            Next _iLoopFileName

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets every descendant, not only direct children, to the same checked state by depth-first
    ''' recursion.
    ''' </summary>
    Private Sub CheckChildren(ByVal tnParentNode As TreeNode, ByVal bCheck As Boolean)
        Dim Lp As Integer
        For Lp = 0 To tnParentNode.Nodes.Count - 1
            tnParentNode.Nodes(Lp).Checked = bCheck
            CheckChildren(tnParentNode.Nodes(Lp), bCheck)
        Next
    End Sub

    ''' <summary>
    ''' Clears attributes on every file under the directory and its subdirectories; it does not
    ''' delete anything itself. With bCheck, a file whose attributes are exactly Normal or Archive
    ''' is reset silently, and any other file prompts the user. Cancel returns False, and that
    ''' result passes back up through each recursive level. Any exception also returns False.
    ''' </summary>
    Private Function RemoveFilesInDir(ByVal _DirToRemove As String, ByVal bCheck As Boolean) As Boolean
        Try
            Dim _di As New IO.DirectoryInfo(_DirToRemove)
            For Each _loopFile As IO.FileInfo In _di.GetFiles
                If bCheck = True Then
                    ' Equals compares the whole flag value: a file with only Archive is reset
                    ' without a prompt, but ReadOnly plus Archive matches neither case and goes to
                    ' the prompt.
                    If _loopFile.Attributes.Equals(FileAttributes.Normal) OrElse _
                     _loopFile.Attributes.Equals(FileAttributes.Archive) Then

                        If Not _loopFile.Attributes.Equals(FileAttributes.Hidden) AndAlso Not _
                         _loopFile.Attributes.Equals(FileAttributes.ReadOnly) AndAlso Not _
                         _loopFile.Attributes.Equals(FileAttributes.System) Then
                            _loopFile.Attributes = FileAttributes.Normal
                            Continue For
                        End If

                    End If
                    If MessageBox.Show(_loopFile.Name & TextDecoder.StringDecoder.da("IABpAHMAIABhACAA") & _loopFile.Attributes.ToString() & _
                     TextDecoder.StringDecoder.da("IABmAGkAbABlACAACgAgAEMAbwBuAHQAaQBuAHUAZQA/AA=="), TextDecoder.StringDecoder.da(""), MessageBoxButtons.OKCancel, _
                     MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                        _loopFile.Attributes = FileAttributes.Normal
                        Continue For
                    Else
                        Return (False)
                    End If
                Else
                    ' Without bCheck, every file is reset to Normal with no prompt.
                    _loopFile.Attributes = FileAttributes.Normal
                End If
            Next

            Dim _dirLoop As IO.DirectoryInfo
            For Each _dirLoop In _di.GetDirectories
                If Not RemoveFilesInDir(GetFullPath(_dirLoop.FullName), bCheck) Then Return (False)
            Next

        Catch
            Return (False)
        End Try
        Return (True)
    End Function

    ''' <summary>
    ''' Single-file form of RemoveFilesInDir: it returns True after resetting the attributes to
    ''' Normal, and False if the user cancels or an exception occurs.
    ''' </summary>
    Private Function RemoveFile(ByVal _FileToRemove As String, ByVal bCheck As Boolean) As Boolean
        Try

            Dim _loopFile As New IO.FileInfo(_FileToRemove)
            If Not bCheck Then
                _loopFile.Attributes = FileAttributes.Normal
                Return (True)
            End If

            If _loopFile.Attributes.Equals(FileAttributes.Normal) OrElse _
             _loopFile.Attributes.Equals(FileAttributes.Archive) Then
                If Not _loopFile.Attributes.Equals(FileAttributes.Hidden) AndAlso Not _
                 _loopFile.Attributes.Equals(FileAttributes.ReadOnly) AndAlso Not _
                 _loopFile.Attributes.Equals(FileAttributes.System) Then
                    _loopFile.Attributes = FileAttributes.Normal
                    Return (True)
                End If
            End If
            If MessageBox.Show(_loopFile.Name & TextDecoder.StringDecoder.da("IABpAHMAIABhACAA") & _loopFile.Attributes.ToString() & _
             TextDecoder.StringDecoder.da("IABmAGkAbABlACAACgAgAEMAbwBuAHQAaQBuAHUAZQA/AA=="), TextDecoder.StringDecoder.da(""), MessageBoxButtons.OKCancel, _
             MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                _loopFile.Attributes = FileAttributes.Normal
                Return (True)
            Else
                Return (False)
            End If

        Catch ex As Exception
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Appends, depth first and parent before child, the full path of each checked node under
    ''' tnParent. It never clears the list, so the caller must clear it first, as CheckedPaths does.
    ''' </summary>
    Private Sub AddSelectedNodesToArray(ByVal tnParent As TreeNode)
        Dim tvNode As TreeNode
        For Each tvNode In tnParent.Nodes
            If tvNode.Checked Then
                mSelectedFileArray.Add(GetFullPath(tvNode.FullPath))
            End If
            AddSelectedNodesToArray(tvNode)
        Next
    End Sub

    ''' <summary>
    ''' Copies the contents of SourceDir into DestinationDirectory, creating it if needed and
    ''' overwriting existing files. With bCheck it recurses into subdirectories; without it, only
    ''' the top-level files are copied and subfolders are skipped.
    ''' </summary>
    Private Sub CopyDirectory(ByVal SourceDir As String, ByVal DestinationDirectory As String, ByVal bCheck As Boolean)
        Dim _sItem As String
        Dim _sDirSeparator As Char = CChar(DestinationDirectory.Chars(DestinationDirectory.Length - 1))
        If Not _sDirSeparator.Equals(mSeparator) Then
            DestinationDirectory = DestinationDirectory & mSeparator
        End If
        If Not Directory.Exists(DestinationDirectory) Then
            Directory.CreateDirectory(DestinationDirectory)
        End If
        Dim _sArrayItems() As String = Directory.GetFileSystemEntries(SourceDir)
        For Each _sItem In _sArrayItems
            If bCheck Then
                If Directory.Exists(_sItem) Then
                    CopyDirectory(_sItem, DestinationDirectory & Path.GetFileName(_sItem), bCheck)
                Else
                    File.Copy(_sItem, DestinationDirectory & Path.GetFileName(_sItem), True)
                End If
            Else
                If Not Directory.Exists(_sItem) Then
                    File.Copy(_sItem, DestinationDirectory & Path.GetFileName(_sItem), True)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Case-sensitive, ordinal match against the text of direct children only; the loaders use it
    ''' to avoid adding a node twice.
    ''' </summary>
    Private Function FoundInParent(ByVal sTextToSearch As String, ByVal tnParent As TreeNode) As Boolean
        Dim Lp As Integer
        For Lp = 0 To tnParent.Nodes.Count - 1
            If sTextToSearch.Equals(tnParent.Nodes(Lp).Text) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same test as FoundInParent, used by InitializeNodes for file names.
    ''' </summary>
    Private Function FoundFileInParent(ByVal sTextToSearch As String, ByVal tnParent As TreeNode) As Boolean
        Dim Lp As Integer
        For Lp = 0 To tnParent.Nodes.Count - 1
            If sTextToSearch.Equals(tnParent.Nodes(Lp).Text) Then
                Return (True)
            End If
        Next
        Return (False)
    End Function

    ''' <summary>
    ''' When a folder is checked or unchecked, first loads its whole subtree, so that every
    ''' descendant node exists, then copies the check state down to all of them. File nodes are left
    ''' unchanged here.
    ''' </summary>
    Private Sub treeDirectories_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If Directory.Exists(GetFullPath(e.Node.FullPath)) Then
            Cursor.Current = Cursors.WaitCursor
            treeDirectories.BeginUpdate()
            Dim diChildDirInfo As New DirectoryInfo(GetFullPath((e.Node.FullPath)))
            InitializeNodes(diChildDirInfo, e.Node)
            ExpandFirstLevelNodes(diChildDirInfo, e.Node)
            CheckChildren(e.Node, e.Node.Checked)
            treeDirectories.EndUpdate()
            Cursor.Current = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' In single-select mode, replaces the selection list with the new node's full path. It also
    ''' shows the path and enables Properties only when the node is a file.
    ''' </summary>
    Private Sub treeDirectories_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Try
            ' Ignores the event when the node is no longer selected.
            If Not e.Node.IsSelected Then Exit Sub
            treeDirectories.BeginUpdate()
            If Not mbMultiSelectEnabled Then
                mSelectedFileArray.Clear()
                mSelectedFileArray.Add(GetFullPath(e.Node.FullPath))
            End If

            txtPath.Text = RootPath & e.Node.FullPath
            mnuFileProperties.Enabled = File.Exists(GetFullPath(e.Node.FullPath))
            treeDirectories.EndUpdate()
        Catch _ex As Exception
            MessageBox.Show(_ex.Message, TextDecoder.StringDecoder.da("QQBmAHQAZQByAFMAZQBsAGUAYwB0AA=="))
        End Try
    End Sub

    ''' <summary>
    ''' Before a folder opens, fills each child folder one level deeper, so those children can show
    ''' expand marks, and adds file nodes for the folder itself.
    ''' </summary>
    Private Sub treeDirectories_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        Cursor.Current = Cursors.WaitCursor
        treeDirectories.BeginUpdate()

        For Lp As Integer = 0 To e.Node.Nodes.Count - 1

            If (Directory.Exists(GetFullPath(e.Node.Nodes(Lp).FullPath))) Then
                ExpandDirectories(New DirectoryInfo(GetFullPath((e.Node.Nodes(Lp).FullPath))), e.Node.Nodes(Lp))
                InitializeNodes(New DirectoryInfo(GetFullPath((e.Node.Nodes(Lp).FullPath))), e.Node.Nodes(Lp))
            End If

        Next

        ' Runs after the child loop, so the folder's own file nodes come after any it already had;
        ' names that are already present are skipped.
        InitializeNodes(New DirectoryInfo(GetFullPath((e.Node.FullPath))), e.Node)
        treeDirectories.EndUpdate()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Asks for a name and creates a folder. If the selected node is a file, the folder goes beside
    ''' it under the file's parent; otherwise it goes inside the selected folder. The new node is
    ''' then selected through LastNode, which relies on Nodes.Add appending at the end. Any
    ''' exception shows a generic message.
    ''' </summary>
    Private Sub OnNewFile(ByVal sender As Object, ByVal e As EventArgs)
        Dim _Dlg As New Dialogs.InputDialog
        _Dlg.TitleText = TextDecoder.StringDecoder.da("")
        _Dlg.InputText = TextDecoder.StringDecoder.da("")

        Try
            If _Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                If _Dlg.InputText.Length > 0 Then
                    If File.Exists(GetFullPath(treeDirectories.SelectedNode.FullPath)) Then
                        Directory.CreateDirectory(GetFullPath(treeDirectories.SelectedNode.Parent.FullPath & _
                         mSeparator & _Dlg.InputText))
                        treeDirectories.SelectedNode.Parent.Nodes.Add(_Dlg.InputText)
                        treeDirectories.SelectedNode = treeDirectories.SelectedNode.Parent.LastNode
                    Else
                        If Not (treeDirectories.SelectedNode Is Nothing) Then
                            Directory.CreateDirectory(GetFullPath(treeDirectories.SelectedNode.FullPath) & _
                             mSeparator & _Dlg.InputText)
                        Else
                            Directory.CreateDirectory(mSeparator & _Dlg.InputText)
                        End If

                        treeDirectories.SelectedNode.Nodes.Add(_Dlg.InputText)
                        treeDirectories.SelectedNode = treeDirectories.SelectedNode.LastNode
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(TextDecoder.StringDecoder.da("VQBuAGEAYgBsAGUAIAB0AG8AIABjAHIAZQBhAHQAZQA="), TextDecoder.StringDecoder.da(""))

        End Try
    End Sub
    ''' <summary>
    ''' Removes the node only from the tree and keeps its path pending for paste with mbCutted
    ''' False, so the files on disk are not touched here.
    ''' </summary>
    Private Sub OnDelete(ByVal sender As Object, ByVal e As EventArgs)
        mCuttedString = GetFullPath(treeDirectories.SelectedNode.FullPath)
        mbCutted = False
        mnuFilePaste.Enabled = True

        treeDirectories.SelectedNode.Remove()
    End Sub
    ''' <summary>
    ''' Records the selected path for a move: OnPaste copies it and then deletes the source.
    ''' </summary>
    Private Sub OnCut(ByVal sender As Object, ByVal e As EventArgs)
        mCuttedString = GetFullPath(treeDirectories.SelectedNode.FullPath)
        mbCutted = True
        mnuFilePaste.Enabled = True
    End Sub
    ''' <summary>
    ''' Copies the pending path into the selected folder, or into the selected file's folder, using
    ''' a name that ValidDestination has made free. It adds and fills the matching node, and deletes
    ''' the source if it was cut. Paste is then disabled, so each cut or delete allows one paste.
    ''' </summary>
    Private Sub OnPaste(ByVal sender As Object, ByVal e As EventArgs)
        Dim _strDest As String
        Dim _bFile As Boolean = True

        _strDest = ValidDestination(mCuttedString, GetFullPath(treeDirectories.SelectedNode.FullPath))

        ' Stops a folder from being pasted onto itself, when the source is not a file and is the
        ' same path as the target.
        If File.Exists(_strDest) = False AndAlso File.Exists(mCuttedString) = False _
        AndAlso mCuttedString.Equals(GetFullPath(treeDirectories.SelectedNode.FullPath)) Then
            MessageBox.Show(TextDecoder.StringDecoder.da("UwBvAHUAcgBjAGUAIABhAG4AZAAgAEQAZQBzAHQAaQBuAGEAdABpAG8AbgAgAGEAcgBlACAAdABoAGUAIABzAGEAbQBlAA=="), TextDecoder.StringDecoder.da(""), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

            Exit Sub
        End If

        If File.Exists(mCuttedString) Then
            File.Copy(mCuttedString, _strDest, True)
        ElseIf Directory.Exists(mCuttedString) Then
            CopyDirectory(mCuttedString, _strDest, True)
            _bFile = False
        End If

        ' Named from the destination, so any prefix that ValidDestination added shows in the tree.
        Dim _newNode As New TreeNode(Path.GetFileName(_strDest))
        If _bFile Then

            _newNode.ImageIndex = 2
            _newNode.SelectedImageIndex = 2

        Else
            _newNode.ImageIndex = 0
            _newNode.SelectedImageIndex = 1

        End If

        ' When the target is a file, the node goes beside it, and its children are not loaded
        ' here.
        If File.Exists(GetFullPath(treeDirectories.SelectedNode.FullPath)) Then

            treeDirectories.SelectedNode.Parent.Nodes.Add(_newNode)
        Else

            treeDirectories.SelectedNode.Nodes.Add(_newNode)

            If File.Exists(mCuttedString) Then

                ' A pasted file only needs the parent's file list refreshed; a pasted folder needs
                ' the parent's folder list and its own files loaded.
                InitializeNodes(New DirectoryInfo(GetFullPath(_newNode.Parent.FullPath)), _newNode.Parent)
            Else
                ExpandDirectories(New DirectoryInfo(GetFullPath(_newNode.Parent.FullPath)), _newNode.Parent)
                InitializeNodes(New DirectoryInfo(GetFullPath(_newNode.FullPath)), _newNode)

            End If

        End If
        ' Deletion happens only after the copy, so a failed copy throws before the source is
        ' removed.
        If mbCutted Then
            If _bFile Then
                File.Delete(mCuttedString)
            Else
                Directory.Delete(mCuttedString, True)
            End If
        End If

        mnuFilePaste.Enabled = False

    End Sub

    ''' <summary>
    ''' Turns a relative node path into a disk path by prefixing RootPath, and leaves a path that
    ''' already starts with the separator as it is: with RootPath "\data\", "docs\a" becomes
    ''' "\data\docs\a".
    ''' </summary>
    Private Function GetFullPath(ByVal sPath As String) As String
        If Not sPath.StartsWith(mSeparator.ToString()) Then Return RootPath & sPath
        Return sPath
    End Function

    ''' <summary>
    ''' Builds the paste target from the source file name and the new path's folder, which is
    ''' newPathName itself if it is a directory and otherwise its parent. If the name is taken, it
    ''' prepends the decoder's result repeatedly and returns the first name that does not exist.
    ''' </summary>
    Private Function ValidDestination(ByVal oldPathName As String, ByVal newPathName As String) As String
        Dim filename As String = ""
        Dim newpath As String = ""

        filename = Path.GetFileName(oldPathName)

        If Directory.Exists(newPathName) Then
            newpath = newPathName & mSeparator
        Else
            newpath = Path.GetDirectoryName(newPathName) & mSeparator
        End If

        If File.Exists(newpath & filename) Then
            While (File.Exists(newpath & filename))
                filename = TextDecoder.StringDecoder.da("") & filename
                If File.Exists(newpath & filename) = False Then
                    Return newpath & filename
                End If
            End While
        ElseIf Directory.Exists(newpath & filename) Then
            While (Directory.Exists(newpath & filename))
                filename = TextDecoder.StringDecoder.da("") & filename
                If Directory.Exists(newpath & filename) = False Then
                    Return newpath & filename
                End If
            End While
        End If
        Return newpath & filename

    End Function

    ''' <summary>
    ''' Looks up a file type's icon in the registry under ClassesRoot. It goes from the extension
    ''' key to a second key named by its value, then to a subkey's value, and splits "path,index" at
    ''' the first comma. For "x.dll,3" it extracts small icon 3 from x.dll, adds it to lstImages and
    ''' returns it. Any missing key or other exception returns Nothing.
    ''' </summary>
    Private Function GetIconHandle(ByVal sFileName As String) As Icon

        Try

            Dim _extension As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(Path.GetExtension(sFileName))
            Dim _applicationTypeKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(_extension.GetValue(TextDecoder.StringDecoder.da("RABlAGYAYQB1AGwAdAA=")).ToString())
            Dim _fileDefaultIconKey As Microsoft.Win32.RegistryKey = _applicationTypeKey.OpenSubKey(TextDecoder.StringDecoder.da("RABlAGYAYQB1AGwAdABJAGMAbwBuAA=="))
            Dim _defaultIconStr As String = _fileDefaultIconKey.GetValue(TextDecoder.StringDecoder.da("RABlAGYAYQB1AGwAdAA=")).ToString()
            If Not _defaultIconStr Is Nothing Then

                If _defaultIconStr.IndexOfAny(New Char() {","c}) > -1 Then
                    sFileName = _defaultIconStr.Substring(0, _defaultIconStr.IndexOf(","c))
                    If Not sFileName.StartsWith(mSeparator) Then
                        sFileName = TextDecoder.StringDecoder.da("") & sFileName
                    End If
                    Dim _iSysIcon As Int32
                    _iSysIcon = _
                     Convert.ToInt32(_defaultIconStr.Substring(_defaultIconStr.IndexOf(","c) + 1, _
                     _defaultIconStr.Length - _defaultIconStr.IndexOf(","c) - 1))
                    Dim _responseHandle As IntPtr = IntPtr.Zero
                    ' Asks for a single small icon; passing 0 for the large-icon argument means no
                    ' large icon is wanted.
                    ExtractIconEx(sFileName, _iSysIcon, 0, _responseHandle, 1)

                    lstImages.Images.Add(System.Drawing.Icon.FromHandle(_responseHandle))
                    Return (System.Drawing.Icon.FromHandle(_responseHandle))
                End If
            End If

        Catch _ex As Exception

        End Try
        Return (Nothing)

    End Function

    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Public Property PathText() As String
        Get
            Return txtPath.Text
        End Get

        Set(ByVal Value As String)
            txtPath.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' In multi-select mode, each read rebuilds the list from every checked node in the tree.
    ''' Otherwise it returns the path stored by the last AfterSelect. The same ArrayList instance is
    ''' always returned, and the setter ignores its value.
    ''' </summary>
    Public Property CheckedPaths() As ArrayList
        Get
            If mbMultiSelectEnabled Then
                Dim _tv As TreeNode
                mSelectedFileArray.Clear()
                For Each _tv In treeDirectories.Nodes
                    If _tv.Checked Then
                        mSelectedFileArray.Add(GetFullPath(_tv.FullPath))
                    End If
                    AddSelectedNodesToArray(_tv)
                Next
            End If
            Return mSelectedFileArray
        End Get

        Set(ByVal Value As ArrayList)
        End Set
    End Property
    ''' <summary>
    ''' Collapses the tree when check boxes are turned on or off; nothing happens if the value is
    ''' unchanged.
    ''' </summary>
    Public Property CheckBoxes() As Boolean
        Get
            Return mbMultiSelectEnabled
        End Get

        Set(ByVal Value As Boolean)
            'Only do stuff if it actually changed
            If Not (mbMultiSelectEnabled.Equals(Value)) Then
                mbMultiSelectEnabled = Value

                treeDirectories.BeginUpdate()

                treeDirectories.CollapseAll()

                treeDirectories.CheckBoxes = mbMultiSelectEnabled

                treeDirectories.EndUpdate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The tree is reloaded only when files are shown, because the filter affects only file nodes.
    ''' </summary>
    Public Property FileFilter() As String
        Get
            Return mFilterPattern
        End Get

        Set(ByVal Value As String)
            'Only do something if the string has ACTUALLY changed

            If Not mFilterPattern.Equals(Value) Then
                mFilterPattern = Value
                If mbEnhancedExplorer Then LoadTree()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Turning files on shifts the tree down 27 pixels and shrinks it by the same amount; turning
    ''' them off gives it the full control area back. Either change reloads the whole tree, because
    ''' file nodes must be added or dropped.
    ''' </summary>
    Public Property ShowFiles() As Boolean
        Get
            Return mbEnhancedExplorer
        End Get

        Set(ByVal Value As Boolean)
            If Not (mbEnhancedExplorer.Equals(Value)) Then
                treeDirectories.BeginUpdate()
                ' Set before LoadTree, because InitializeNodes reads this flag to decide whether
                ' to add file nodes.
                mbEnhancedExplorer = Value
                If mbEnhancedExplorer Then
                    treeDirectories.Location = New Point(0, 27)
                    treeDirectories.Size = New Size(Width, Height - 27)
                Else

                    treeDirectories.Location = New Point(0, 0)
                    treeDirectories.Size = New Size(Width, Height)
                End If

                LoadTree()
                treeDirectories.EndUpdate()

            End If

        End Set

    End Property
End Class

End Namespace
