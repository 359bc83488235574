' What OzDirTreeView does, each through the control on a shown form, on folders made under the
' "C:" folder of the working directory, which stands in for drive C (MONO_IOMAP=all).
Imports System.Reflection
Imports OzDirTV

''' <summary>
''' Each test builds real folders with _MkTree, shows a control through _Show, and then drives it
''' either through its public properties or by calling the protected event methods of the inner tree
''' through _Invoke. The OzDirectoryChanged and OzNodeClicked arguments are recorded into _Dirs and
''' _Clicks so that the assertions can read the last or only event. Forms pile up in _Forms and are
''' disposed together in Dispose. The constructor removes the history file, so no test sees entries
''' left by another.
''' </summary>
Public Class OzDirTreeViewTests
    Implements IDisposable

    Private _Forms As New List(Of Form)
    Private _Dirs As New List(Of OzDirectoryChangedEventArgs)
    Private _Clicks As New List(Of OzDirectoryChangedEventArgs)
    ''' <summary>
    ''' The history file lies beside the control's assembly, and the tests read it directly to check
    ''' what the menu writes.
    ''' </summary>
    Private _Hist As String = Path.Combine(Path.GetDirectoryName(GetType(OzDirTreeView).Assembly.Location), "Hist.txt")

    Public Sub New()
        ' File.Delete does nothing when the file is absent, so the first run needs no setup.
        File.Delete(_Hist)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each _Frm In _Forms
            _Frm.Dispose()
        Next
    End Sub

    ' An OzDirTreeView filling a shown form, its events recorded
    Private Function _Show() As OzDirTreeView
        Dim _Frm As New Form
        Dim _DTV As New OzDirTreeView
        _DTV.Dock = DockStyle.Fill
        AddHandler _DTV.OzDirectoryChanged, Sub(s, e) _Dirs.Add(e)
        AddHandler _DTV.OzNodeClicked, Sub(s, e) _Clicks.Add(e)
        _Frm.Controls.Add(_DTV)
        _Frm.Show()
        _Forms.Add(_Frm)
        ' Pumping messages lets the shown form create handles and lay out its nodes before a test
        ' reads node bounds or selects anything.
        Application.DoEvents()
        Return _DTV
    End Function

    Private Shared Function _Inner(ByVal _DTV As OzDirTreeView) As OzDirTreeViewBase
        ' Takes the first control named "_TV" found at any depth, and the index throws if none is
        ' found.
        Return CType(_DTV.Controls.Find("_TV", True)(0), OzDirTreeViewBase)
    End Function

    ' Makes the folder afresh with the given subfolders ("a\b" nests)
    Private Shared Sub _MkTree(ByVal _Root As String, ByVal ParamArray _Subs As String())
        ' Backslashes become '/' so that "C:\x" maps to a folder named "C:" under the working
        ' directory, and the recursive delete keeps leftovers from an earlier run out of the
        ' listings.
        Dim _Dir As String = _Root.Replace("\", "/")
        If Directory.Exists(_Dir) Then Directory.Delete(_Dir, True)
        Directory.CreateDirectory(_Dir)
        For Each _Sub In _Subs
            Directory.CreateDirectory(_Dir & "/" & _Sub.Replace("\", "/"))
        Next
    End Sub

    Private Shared Function _Child(ByVal _Node As TreeNode, ByVal _Text As String) As TreeNode
        For Each _Nd As TreeNode In _Node.Nodes
            If _Nd.Text = _Text Then Return _Nd
        Next
        Return Nothing
    End Function

    Private Shared Function _Texts(ByVal _Node As TreeNode) As String()
        ' Keeps the order the tree holds, so comparing arrays checks sorting as well as contents.
        Return (From _Nd As TreeNode In _Node.Nodes Select _Nd.Text).ToArray()
    End Function

    Private Shared Sub _Invoke(ByVal _Target As Object, ByVal _Type As Type, ByVal _Method As String, ByVal _Arg As Object)
        ' MethodInfo.Invoke dispatches virtually, so an override of the handler in the control
        ' runs, and DoEvents then lets any posted work finish.
        _Type.GetMethod(_Method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_Target, New Object() {_Arg})
        Application.DoEvents()
    End Sub

    Private Shared Sub _Click(ByVal _TV As OzDirTreeViewBase, ByVal _Node As TreeNode)
        Dim _B As Rectangle = _Node.Bounds
        ' The click point is 2 pixels inside the node's bounds, so bounds at (40, 18) give (42,
        ' 20), which falls on the node itself.
        _Invoke(_TV, GetType(TreeView), "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(_Node, MouseButtons.Left, 1, _B.X + 2, _B.Y + 2))
    End Sub

    ' Opens the tree's right-click menu and returns its items
    Private Shared Function _Menu(ByVal _DTV As OzDirTreeView) As ToolStripItemCollection
        Dim _CMS As ContextMenuStrip = _Inner(_DTV).ContextMenuStrip
        ' Raising OnOpening runs whatever fills the menu without showing the menu, after which the
        ' items can be read straight from the strip.
        _Invoke(_CMS, GetType(ToolStripDropDown), "OnOpening", New ComponentModel.CancelEventArgs())
        Return _CMS.Items
    End Function

    ' Writes a .lnk file in the Shell Link binary format whose LinkInfo names the target
    Private Shared Sub _MkLink(ByVal _Lnk As String, ByVal _Target As String)
        Dim _Base As Byte() = Text.Encoding.ASCII.GetBytes(_Target & ChrW(0))
        Using _W As New BinaryWriter(File.Create(_Lnk.Replace("\", "/")))
            ' Writes the ShellLinkHeader: HeaderSize 0x4C, a zeroed 16-byte CLSID, LinkFlags 2
            ' (LinkInfo only, no ID list), and 52 zero bytes, giving 4+16+4+52 = 0x4C bytes in
            ' all.
            _W.Write(&H4C) : _W.Write(New Byte(15) {}) : _W.Write(&H2) : _W.Write(New Byte(51) {})
            ' LinkInfoSize, then a header size of 0x1C, which is under 0x24, so the reader takes
            ' the one-byte offsets, then the flag for VolumeIDAndLocalBasePath. For
            ' "C:\lnk\target" the base is 14 bytes, which gives a size of 28+14+1 = 43.
            _W.Write(&H1C + _Base.Length + 1) : _W.Write(&H1C) : _W.Write(&H1)
            ' The offsets give no VolumeID, a base path right after the 0x1C-byte header, no
            ' network link, and a suffix just past the base, which is offset 42 in the example.
            _W.Write(0) : _W.Write(&H1C) : _W.Write(0) : _W.Write(&H1C + _Base.Length)
            ' The last zero byte is an empty CommonPathSuffix, so the reader's base plus suffix is
            ' the target alone.
            _W.Write(_Base) : _W.Write(CByte(0))
        End Using
    End Sub

    '****** Features ******

    <Fact> Public Sub FolderTreeListsSubfoldersSortedWithPlusOnlyWhereThereAreSome()
        ' The subfolders are made out of order to show that the listing is sorted.
        _MkTree("C:\tree", "c", "a\x", "b")
        Dim _DTV = _Show()
        _DTV.OzSelectedDirectory = "C:\tree"
        Dim _Node = _DTV.SelectedNode
        Assert.Equal(New String() {"a", "b", "c"}, _Texts(_Node))
        ' Before it is opened, "a" holds one node and so shows a plus, while "b" with no
        ' subfolders holds none.
        Assert.Equal(1, _Child(_Node, "a").Nodes.Count)
        Assert.Equal(0, _Child(_Node, "b").Nodes.Count)
        _Child(_Node, "a").Expand()
        Assert.Equal(New String() {"x"}, _Texts(_Child(_Node, "a")))
    End Sub

    <Fact> Public Sub NavigateFromCodeExpandsDownToTheFolderAndSelectsIt()
        _MkTree("C:\nav", "p\q\r")
        Dim _DTV = _Show()
        _DTV.OzSelectedDrive = "C"
        _DTV.OzSelectedDirectory = "C:\nav\p\q"
        Assert.Equal("C", _DTV.OzSelectedDrive)
        Assert.Equal("C:\nav\p\q", _DTV.OzSelectedDirectory)
        Assert.Equal("C:\nav\p\q", _DTV.SelectedNode.FullPath)
        Assert.Equal("C:\nav\p\q", _Dirs.Last().SelectedDirectory)
    End Sub

    <Fact> Public Sub SelectingANodeRaisesOzDirectoryChanged()
        _MkTree("C:\sel", "one")
        Dim _DTV = _Show()
        _DTV.OzSelectedDirectory = "C:\sel\one"
        ' Clearing leaves only the event from the next selection to check.
        _Dirs.Clear()
        _DTV.SelectedNode = _DTV.SelectedNode.Parent
        Assert.Equal("C:\sel", _Dirs.Single().SelectedDirectory)
        ' A plain folder reports no link and an empty LinkDirectory.
        Assert.False(_Dirs.Single().DirectoryLink)
        Assert.Equal("", _Dirs.Single().LinkDirectory)
    End Sub

    <Fact> Public Sub ClickingExpandsCollapsesAndRaisesOzNodeClickedOnTheSelectedNode()
        _MkTree("C:\click", "k\k1")
        Dim _DTV = _Show()
        _DTV.OzSelectedDirectory = "C:\click"
        Dim _TV = _Inner(_DTV)
        Dim _K = _Child(_DTV.SelectedNode, "k")
        ' The first click on an unselected node selects and expands it, and it raises no
        ' OzNodeClicked.
        _Click(_TV, _K)
        Assert.Empty(_Clicks)
        Assert.Equal("C:\click\k", _Dirs.Last().SelectedDirectory)
        Assert.True(_K.IsExpanded)
        ' A second click on the now selected node raises OzNodeClicked and collapses the node.
        _Click(_TV, _K)
        Assert.Equal("C:\click\k", _Clicks.Single().SelectedDirectory)
        Assert.False(_K.IsExpanded)
        ' An open node clicked again after another node stays open.
        _Click(_TV, _K)
        _Click(_TV, _K.Parent)
        _Click(_TV, _K)
        Assert.True(_K.IsExpanded)
    End Sub

    <Fact> Public Sub FolderShortcutShowsExpandsAndReportsItsTarget()
        _MkTree("C:\lnk", "target\t1", "only")
        ' Shortcuts to a file, to a missing path, and to a folder from inside "only" check which
        ' shortcuts count as folders.
        File.WriteAllText("C:/lnk/file.txt", "")
        _MkLink("C:\lnk\link.lnk", "C:\lnk\target")
        _MkLink("C:\lnk\file.lnk", "C:\lnk\file.txt")
        _MkLink("C:\lnk\none.lnk", "C:\lnk\nothing")
        _MkLink("C:\lnk\only\in.lnk", "C:\lnk\target")
        Dim _DTV = _Show()
        _DTV.OzSelectedDirectory = "C:\lnk"
        Dim _Node = _DTV.SelectedNode
        ' Only the shortcut to an existing folder is listed, bracketed, and the folder "only" gets
        ' a plus from the shortcut it holds.
        Assert.Equal(New String() {"[link.lnk]", "only", "target"}, _Texts(_Node))
        Assert.Equal(1, _Child(_Node, "only").Nodes.Count)
        Dim _Link = _Child(_Node, "[link.lnk]")
        _Link.Expand()
        Assert.Equal(New String() {"t1"}, _Texts(_Link))
        _DTV.SelectedNode = _Link
        Assert.True(_Dirs.Last().DirectoryLink)
        ' The reported target uses this system's separator, since the shortcut reader turns
        ' backslashes into it.
        Assert.Equal("C:\lnk\target".Replace("\"c, Path.DirectorySeparatorChar), _Dirs.Last().LinkDirectory)
    End Sub

    <Fact> Public Sub ZipArchiveShowsItsFolderTreeWhenEnabled()
        _MkTree("C:\zip", "z")
        Using _Zip As New Ionic.Zip.ZipFile
            _Zip.AddDirectoryByName("docs")
            _Zip.AddDirectoryByName("docs/img")
            _Zip.Save("C:/zip/a.zip")
        End Using
        ' An archive with no entry for a parent folder, and one that is not a zip at all
        Using _Zip As New Ionic.Zip.ZipFile
            _Zip.AddDirectoryByName("top/sub")
            _Zip.Save("C:/zip/b.zip")
        End Using
        File.WriteAllText("C:/zip/bad.zip", "not a zip")
        ' Without OzEnableZip the archives are not listed.
        Dim _Off = _Show()
        _Off.OzSelectedDirectory = "C:\zip"
        Assert.Equal(New String() {"z"}, _Texts(_Off.SelectedNode))

        Dim _DTV = _Show()
        _DTV.OzEnableZip = True
        _DTV.OzSelectedDirectory = "C:\zip"
        ' The corrupt archive leaves its siblings listed, and each archive is closed once read.
        Assert.Equal(New String() {"[a.zip]", "[b.zip]", "[bad.zip]", "z"}, _Texts(_DTV.SelectedNode))
        ' Opening with FileShare.None succeeds only when no handle to a.zip is still open.
        File.Open("C:/zip/a.zip", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()
        ' "top" is shown though b.zip holds only the entry "top/sub".
        Dim _Top = _Child(_Child(_DTV.SelectedNode, "[b.zip]"), "top")
        _Top.Expand()
        Assert.Equal(New String() {"sub"}, _Texts(_Top))
        Dim _Arc = _Child(_DTV.SelectedNode, "[a.zip]")
        Dim _Img = _Child(_Child(_Arc, "docs"), "img")
        _DTV.SelectedNode = _Arc
        ' An archive node reports "::\" after the archive path, and a folder inside it reports its
        ' path after that mark.
        Assert.EndsWith("a.zip::\", _Dirs.Last().LinkDirectory)
        _DTV.SelectedNode = _Img
        Assert.True(_Dirs.Last().DirectoryLink)
        Assert.EndsWith("a.zip::\docs\img", _Dirs.Last().LinkDirectory)
    End Sub

    <Fact> Public Sub HoverExpandsAndCollapsesANodeAfterTheRest()
        _MkTree("C:\hover", "h\h1")
        Dim _DTV = _Show()
        _DTV.OzEnableHover = True
        _DTV.OzSelectedDirectory = "C:\hover"
        Dim _H = _Child(_DTV.SelectedNode, "h")
        For Each _Open In New Boolean() {True, False}
            Dim _B As Rectangle = _H.Bounds
            ' Moves the mouse to the middle of the node's row. The loop then pumps messages for
            ' 1.6 seconds so that delayed work can run; the first pass opens the node and the
            ' second closes it.
            _Invoke(_Inner(_DTV), GetType(Control), "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, _B.X + 2, _B.Y + _B.Height \ 2, 0))
            Dim _Until As Date = Now.AddSeconds(1.6)
            Do While Now < _Until
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Assert.Equal(_Open, _H.IsExpanded)
        Next
    End Sub

    <Fact> Public Sub DroppedFolderBecomesTheSelectedFolder()
        _MkTree("C:\drop", "d1\d2")
        _MkLink("C:\drop\to.lnk", "C:\drop\d1")
        Dim _DTV = _Show()
        _DTV.OzSelectedDirectory = "C:\drop"
        Dim _Data As New DataObject(DataFormats.FileDrop, New String() {"C:\drop\d1"})
        ' A FileDrop carrying a folder path navigates there as if it had been chosen.
        _Invoke(_Inner(_DTV), GetType(Control), "OnDragDrop", New DragEventArgs(_Data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal("C:\drop\d1", _DTV.SelectedNode.FullPath)
        Assert.Equal("C:\drop\d1", _DTV.OzSelectedDirectory)
        Assert.Equal("C:\drop\d1", _Dirs.Last().SelectedDirectory)
        ' A dropped folder shortcut reports its target.
        _Data = New DataObject(DataFormats.FileDrop, New String() {"C:\drop\to.lnk"})
        _Invoke(_Inner(_DTV), GetType(Control), "OnDragDrop", New DragEventArgs(_Data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        ' For a dropped shortcut the event names the .lnk itself, and LinkDirectory gives its
        ' target.
        Assert.Equal("C:\drop\to.lnk", _Dirs.Last().SelectedDirectory)
        Assert.True(_Dirs.Last().DirectoryLink)
        Assert.Equal("C:\drop\d1".Replace("\"c, Path.DirectorySeparatorChar), _Dirs.Last().LinkDirectory)
    End Sub

    <Fact> Public Sub HistoryMenuRecordsCountsAndGoesToFolders()
        _MkTree("C:\hist", "a", "b")
        Dim _DTV = _Show()
        _DTV.OzSelectedDirectory = "C:\hist\a"
        ' The first menu item records the current folder with a count of 1.
        _Menu(_DTV)(0).PerformClick()
        Assert.Equal(New String() {"1,C:\hist\a"}, File.ReadAllLines(_Hist))
        _DTV.OzSelectedDirectory = "C:\hist\b"
        Dim _Items = _Menu(_DTV)
        ' The recorded folder is listed by its last name from the second item on, and clicking it
        ' raises its count to 2 and goes there.
        Assert.Equal("a", _Items(1).Text)
        _Items(1).PerformClick()
        Assert.Equal(New String() {"2,C:\hist\a"}, File.ReadAllLines(_Hist))
        Assert.Equal("C:\hist\a", _DTV.SelectedNode.FullPath)
        Assert.Equal("C:\hist\a", _Dirs.Last().SelectedDirectory)
        ' A new control reads the same file, so the history outlives the control.
        Assert.Equal("a", _Menu(_Show())(1).Text)
    End Sub

    <Fact> Public Sub LookAndTreeViewMembersActOnTheInnerTree()
        Dim _DTV = _Show()
        Dim _TV = _Inner(_DTV)
        _DTV.BackColor = Color.Navy
        _DTV.ForeColor = Color.Yellow
        _DTV.Font = New Font(FontFamily.GenericSansSerif, 14)
        _DTV.CheckBoxes = True
        Assert.Equal(Color.Navy, _TV.BackColor)
        Assert.Equal(Color.Yellow, _TV.ForeColor)
        Assert.Equal(14, _TV.Font.Size)
        Assert.True(_TV.CheckBoxes)
        Assert.Equal(8, _DTV.ImageList.Images.Count)
        _MkTree("C:\look", "l\l1\l2")
        _DTV.OzSelectedDirectory = "C:\look"
        _DTV.ExpandAll()
        Assert.True(_Child(_Child(_DTV.SelectedNode, "l"), "l1").IsExpanded)
        Assert.Same(_TV.Nodes, _DTV.Nodes)
        Assert.Equal(_TV.GetNodeCount(True), _DTV.GetNodeCount(True))
        _DTV.Width += 50
        ' After widening, the panel named "_FLP" still has a height of 20.
        Assert.Equal(20, _DTV.Controls.Find("_FLP", True)(0).Height)
    End Sub

    '****** Rules the features rest on ******

    <Fact> Public Sub SelectedDirectoryIgnoresEmptyInputAndEachDriveKeepsItsFolder()
        _MkTree("C:\navr", "n")
        Dim _DTV = _Show()
        _DTV.OzSelectedDirectory = "C:\navr\n"
        ' Nothing and "" both leave the selection as it was.
        _DTV.OzSelectedDirectory = Nothing
        _DTV.OzSelectedDirectory = ""
        Assert.Equal("C:\navr\n", _DTV.OzSelectedDirectory)
        Assert.Equal("C:\navr\n", _DTV.SelectedNode.FullPath)
        ' A drive with no folder chosen yet opens at its root.
        _DTV.OzSelectedDrive = "D"
        Assert.Equal("D:", _DTV.Nodes(0).Text)
        ' A drive that has not been used yet starts at its root, "D:\".
        Assert.Equal("D:\", _Inner(_DTV)._OzSelectedDirectory)
        _DTV.OzSelectedDrive = "C"
        Assert.Equal("C:\navr\n", _DTV.SelectedNode.FullPath)
    End Sub

    <Fact> Public Sub HistoryKeepsTwentyMostUsedFirstInCodePage932AndSkipsShortPaths()
        Dim _Enc As Text.Encoding = Text.Encoding.GetEncoding(932)
        _MkTree("C:\histr", "日本")
        ' Writes twenty entries with counts 2 to 21, where f1 has 2 and f20 has 21, in code page
        ' 932.
        File.WriteAllLines(_Hist, (From _N In Enumerable.Range(1, 20) Select (_N + 1) & ",C:\histr\f" & _N).ToArray(), _Enc)
        Dim _DTV = _Show()
        _DTV.OzSelectedDirectory = "C:\histr\日本"
        _Menu(_DTV)(0).PerformClick()
        Dim _Lines = File.ReadAllLines(_Hist, _Enc)
        ' Adding the new folder with a count of 1 would make 21 entries; the file keeps 20, most
        ' used first, with the new folder last and f1 dropped.
        Assert.Equal(20, _Lines.Length)
        Assert.Equal("21,C:\histr\f20", _Lines(0))
        Assert.Equal("1,C:\histr\日本", _Lines(19))
        Assert.DoesNotContain("2,C:\histr\f1", _Lines)
        ' The root node "C:" is too short to record, so the file stays unchanged.
        _DTV.SelectedNode = _DTV.Nodes(0)
        _Menu(_DTV)(0).PerformClick()
        Assert.Equal(_Lines, File.ReadAllLines(_Hist, _Enc))
    End Sub

End Class
