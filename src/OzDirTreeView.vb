' Wraps an inner directory tree (_TV) in a user control that adds a row of drive-letter check
' boxes (_B_A to _B_Z) inside a flow panel, and passes most tree properties and methods straight
' through to that tree. The constructor shows a button for each logical drive and then checks C.
' From then on the check boxes act as a single choice: checking one unchecks the previous one and
' moves the tree to the directory remembered for that drive. Directory changes coming up from the
' tree record the path for its drive, move the button selection to match, and are raised again
' with this control as sender. Handlers and setters catch exceptions and hand them to _LogOut.
Imports System.ComponentModel
Partial Public Class OzDirTreeView
#Region "内部変数"
    Private _SelDir As String          '選択したディレクトリ
    Private _SelDrv As String          ''選択したドライブ
    Private _SelNd As String           '選択したノード
    Private _BCol As Color
    ''' <summary>
    ''' Keyed by the upper-case drive letter. The constructor seeds each drive with its logical
    ''' drive string plus a backslash, and _TV_OzDirectoryChanged overwrites the entry with the
    ''' latest directory, so switching back to a drive restores where it was.
    ''' </summary>
    Private _DctDrvDir As Dictionary(Of String, String)    'ドライブをキーとする選択ディレクトリのリスト：
    ''' <summary>
    ''' Must not be Nothing before any drive button becomes checked, because the check handler reads
    ''' its Name; the constructor assigns _B_C before checking that button.
    ''' </summary>
    Private _PrvDrv As CheckBox        '制御用・以前選択されていたドライブのボタン
    ''' <summary>
    ''' Shared by the constructor loop and the drive handler, each of which replaces it before
    ''' reading it.
    ''' </summary>
    Private _DI As IO.DriveInfo
    ''' <summary>
    ''' Set while _FLP_SizeChanged changes the panel height, because that change raises SizeChanged
    ''' again.
    ''' </summary>
    Private _Bsy As Boolean            '制御用・busyフラグ
    ''' <summary>
    ''' Becomes True only at the end of the constructor, so panel resizes during construction are
    ''' ignored.
    ''' </summary>
    Private _Rdy As Boolean            '制御用・レディフラグ
#End Region
#Region "自コントロールイベント"
    ''' <summary>ドライブが替わったときに発生</summary>
    ''' <remarks></remarks>
    Public Event OzDriveChanged As OzDriveChangedEventHandler
    ''' <summary>ディレクトリが選択されたときに発生</summary>
    ''' <remarks></remarks>
    Public Event OzDirectoryChanged As OzDirectoryChangedEventHandler
    ''' <summary>ノードがクリックされたときに発生</summary>
    ''' <remarks></remarks>
    Public Event OzNodeClicked As OzNodeClickedEventHandler
#End Region
#Region "内部コントロールイベント"
    ''' <summary>
    ''' Runs when the inner tree selects a directory. The first character, upper-cased, is the drive
    ''' key, so "d:\work" gives "D". The dictionary is updated before a button is checked because
    ''' checking a different drive's button runs _DriveButton_CheckedChanged, which loads the
    ''' directory stored for that letter. Updating first makes it load this path rather than an
    ''' older one.
    ''' </summary>
    Private Sub _TV_OzDirectoryChanged(ByVal sender As Object, ByVal e As OzDirectoryChangedEventArgs) Handles _TV._OzDirectoryChanged
        Try
            _SelDir = e.SelectedDirectory
            ' An empty path raises nothing. VB string equality also treats Nothing as equal to "",
            ' so Nothing takes this branch too.
            If _SelDir = "" Then
                Return
            Else
                Dim _Str As String = _SelDir.Substring(0, 1).ToUpper
                '選択ディレクトリリストを更新
                _DctDrvDir(_Str) = _SelDir
                ' A first character outside A to Z matches no case, so the buttons stay as they
                ' are, but the event below is still raised.
                If _Str <> _SelDrv Then
                    Select Case _Str
                        Case "A"
                            _B_A.Checked = True
                        Case "B"
                            _B_B.Checked = True
                        Case "C"
                            _B_C.Checked = True
                        Case "D"
                            _B_D.Checked = True
                        Case "E"
                            _B_E.Checked = True
                        Case "F"
                            _B_F.Checked = True
                        Case "G"
                            _B_G.Checked = True
                        Case "H"
                            _B_H.Checked = True
                        Case "I"
                            _B_I.Checked = True
                        Case "J"
                            _B_J.Checked = True
                        Case "K"
                            _B_K.Checked = True
                        Case "L"
                            _B_L.Checked = True
                        Case "M"
                            _B_M.Checked = True
                        Case "N"
                            _B_N.Checked = True
                        Case "O"
                            _B_O.Checked = True
                        Case "P"
                            _B_P.Checked = True
                        Case "Q"
                            _B_Q.Checked = True
                        Case "R"
                            _B_R.Checked = True
                        Case "S"
                            _B_S.Checked = True
                        Case "T"
                            _B_T.Checked = True
                        Case "U"
                            _B_U.Checked = True
                        Case "V"
                            _B_V.Checked = True
                        Case "W"
                            _B_W.Checked = True
                        Case "X"
                            _B_X.Checked = True
                        Case "Y"
                            _B_Y.Checked = True
                        Case "Z"
                            _B_Z.Checked = True
                    End Select
                End If
                ' Fresh arguments are built so listeners see this control, not the inner tree, as
                ' sender.
                Dim er As New OzDirectoryChangedEventArgs
                er.SelectedDirectory = e.SelectedDirectory
                er.DirectoryLink = e.DirectoryLink
                er.LinkDirectory = e.LinkDirectory
                RaiseEvent OzDirectoryChanged(Me, er)
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Forwards node clicks from the inner tree with this control as sender, copying the same three
    ''' values.
    ''' </summary>
    Private Sub _TV_OzNodeClicked(ByVal sender As Object, ByVal e As OzDirectoryChangedEventArgs) Handles _TV._OzNodeClicked
        Try
            'イベント発生
            Dim er As New OzDirectoryChangedEventArgs
            er.SelectedDirectory = e.SelectedDirectory
            er.DirectoryLink = e.DirectoryLink
            er.LinkDirectory = e.LinkDirectory
            RaiseEvent OzNodeClicked(Me, er)
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the inner tree's colour in step with the container when the colour is changed on the
    ''' control; the two handlers below do the same for fore colour and font.
    ''' </summary>
    Private Sub Me_BackColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        Try
            _TV.BackColor = Me.BackColor
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
    Private Sub Me_ForeColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        Try
            _TV.ForeColor = Me.ForeColor
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
    Private Sub Me_FontChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        Try
            _TV.Font = Me.Font
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shared handler for all 26 drive buttons. The letter comes from the button name at index 3,
    ''' so "_B_E" gives "E", and the buttons must keep that naming. Only a button becoming checked
    ''' does work. An uncheck, including the one this handler causes on the previous button, does
    ''' nothing.
    ''' </summary>
    Private Sub _DriveButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _B_C.CheckedChanged, _B_S.CheckedChanged, _B_Z.CheckedChanged, _B_Y.CheckedChanged, _B_X.CheckedChanged, _B_W.CheckedChanged, _B_V.CheckedChanged, _B_U.CheckedChanged, _B_T.CheckedChanged, _B_R.CheckedChanged, _B_Q.CheckedChanged, _B_P.CheckedChanged, _B_O.CheckedChanged, _B_N.CheckedChanged, _B_M.CheckedChanged, _B_L.CheckedChanged, _B_K.CheckedChanged, _B_J.CheckedChanged, _B_I.CheckedChanged, _B_H.CheckedChanged, _B_G.CheckedChanged, _B_F.CheckedChanged, _B_E.CheckedChanged, _B_D.CheckedChanged, _B_B.CheckedChanged, _B_A.CheckedChanged
        Try
            Dim _Chbx As CheckBox = CType(sender, CheckBox)
            Dim _StDrv As String = _Chbx.Name.Substring(3, 1)   '選択されたボタンのドライブ
            _DI = New IO.DriveInfo(_StDrv)
            'ドライブが挿入されているか
            If _Chbx.Checked Then
                ' Fixed drives are accepted without a readiness test. Other drives, such as an
                ' empty card reader or a letter with no drive behind it, must report IsReady.
                ' Otherwise the tree is hidden and _SelDrv keeps its old value.
                If _DI.DriveType = IO.DriveType.Fixed OrElse _DI.IsReady Then
                    _TV.Visible = True
                    _SelDrv = _StDrv
                    '選択ドライブをコントロール側に移す
                    Me.OzSelectedDrive = _SelDrv
                    ' On the first check in the constructor _PrvDrv is the C button itself, so no
                    ' stored directory is loaded. A letter missing from _DctDrvDir throws
                    ' KeyNotFoundException here; it is logged, and OzDriveChanged is not raised.
                    If _PrvDrv.Name.Substring(3, 1) <> _SelDrv Then
                        '前回と違うドライブの時、保存リストからディレクトリを読み出す
                        Me.OzSelectedDirectory = _DctDrvDir(_StDrv)
                    End If
                    Dim e2 As New OzDriveChangedEventArgs
                    e2.SelectedDrive = _SelDrv
                    RaiseEvent OzDriveChanged(Me, e2)
                Else
                    _TV.Visible = False
                End If
                ' Unchecking the previous button is what makes the set a single choice. _PrvDrv
                ' moves to this button even when its drive was not ready.
                If _Chbx IsNot _PrvDrv Then
                    _PrvDrv.Checked = False
                End If
                _PrvDrv = _Chbx
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the panel exactly one button high, plus the horizontal scrollbar height and one pixel
    ''' when the buttons overflow. With 24-pixel buttons and a 17-pixel bar, the height becomes 42.
    ''' </summary>
    Private Sub _FLP_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _FLP.SizeChanged
        Try
            ' Setting Height raises SizeChanged again, and _Bsy stops that nested call from doing
            ' the work twice.
            If _Bsy OrElse (Not _Rdy) Then
                Return
            End If
            _Bsy = True
            If _FLP.HorizontalScroll.Visible Then
                _FLP.Height = _B_A.Height + SystemInformation.HorizontalScrollBarHeight + 1
            Else
                _FLP.Height = _B_A.Height
            End If
            _Bsy = False
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
#End Region
#Region "プロパティ"
    ''' <summary>
    ''' Signatures for the three public events; node clicks reuse the directory-change argument
    ''' type.
    ''' </summary>
    <Browsable(False)> _
    Public Delegate Sub OzDirectoryChangedEventHandler(ByVal sender As Object, ByVal e As OzDirectoryChangedEventArgs)
    Public Delegate Sub OzDriveChangedEventHandler(ByVal sender As Object, ByVal e As OzDriveChangedEventArgs)
    Public Delegate Sub OzNodeClickedEventHandler(ByVal sender As Object, ByVal e As OzDirectoryChangedEventArgs)
    <Description("選択されているドライブ")> _
    Public Property OzSelectedDrive() As String
        Get
            Return _SelDrv
        End Get
        Set(ByVal value As String)
            Try
                ' Nothing and "" are both ignored, since VB string equality treats Nothing as
                ' equal to "".
                If value = "" Then
                    Return
                End If
                _SelDrv = value
                '選択ドライブをコントロール側に移す
                _TV._OzSelectedDrive = _SelDrv
            Catch ex As Exception
                _LogOut(ex)
            End Try
        End Set
    End Property
    <Description("選択されているディレクトリ")> _
    Public Property OzSelectedDirectory() As String
        Get
            Return _SelDir
        End Get
        Set(ByVal value As String)
            ' Failures here, such as a letter with no button or a tree with no selected node, are
            ' logged, and _SelDir is set back to the directory the tree holds.
            Try
                ' Returns without change while the inner tree does not exist, or for Nothing or
                ' empty input.
                If _TV Is Nothing OrElse value Is Nothing OrElse value = "" Then
                    Return
                End If
                _SelDir = value
                ' _Val keeps the requested path. Checking another drive's button below can
                ' re-enter this setter through the drive handler and overwrite _SelDir with that
                ' drive's stored directory. The tree is still set to the path the caller asked
                ' for.
                Dim _Val As String = _SelDir
                ' The first character is compared as given, without upper-casing, against the
                ' letter held in _SelDrv.
                If _SelDir.Substring(0, 1) <> _SelDrv Then
                    Dim _Chk As CheckBox = _GetChkB("_B_" & _SelDir.Substring(0, 1))
                    _Chk.Checked = True
                End If
                _TV._OzSelectedDirectory = _Val
                ' Scrolls the tree so the newly selected node is on screen.
                _TV.SelectedNode.EnsureVisible()
            Catch ex As Exception
                _SelDir = _TV._OzSelectedDirectory
                _LogOut(ex)
            End Try
        End Set
    End Property
    <Description("ホバーテキストを行うか")> _
    Public Property OzEnableHover() As Boolean
        Get
            ' These three flags live only in the inner tree; the control keeps no copy of its own.
            Return _TV._OzEnableHover
        End Get
        Set(ByVal value As Boolean)
            _TV._OzEnableHover = value
        End Set
    End Property
    <Description("ZIPファイルの展開を行うか")> _
    Public Property OzEnableZip() As Boolean
        Get
            Return _TV._OzEnableZip
        End Get
        Set(ByVal value As Boolean)
            _TV._OzEnableZip = value
        End Set
    End Property
    <Description("サムネイルの表示を行うか")> _
    Public Property OzEnableThumb() As Boolean
        Get
            Return _TV._OzEnableThumb
        End Get
        Set(ByVal value As Boolean)
            _TV._OzEnableThumb = value
        End Set
    End Property
    ''' <summary>
    ''' The getter reads the colour back from the inner tree and caches it in _BCol, so callers
    ''' always see the tree's value.
    ''' </summary>
    Public Overrides Property BackColor() As Color
        Get
            _BCol = _TV.BackColor
            Return _BCol
        End Get
        Set(ByVal value As Color)
            _BCol = value
            _TV.BackColor = _BCol
        End Set
    End Property
    ''' <summary>
    ''' This property and those below pass straight through to the member of the inner tree with the
    ''' same name, so that member's rules and defaults apply unchanged.
    ''' </summary>
    Public Property CheckBoxes() As Boolean
        Get
            Return _TV.CheckBoxes
        End Get
        Set(ByVal value As Boolean)
            _TV.CheckBoxes = value
        End Set
    End Property
    Public Property FullRowSelect() As Boolean
        Get
            Return _TV.FullRowSelect
        End Get
        Set(ByVal value As Boolean)
            _TV.FullRowSelect = value
        End Set
    End Property
    Public Property HideSelection() As Boolean
        Get
            Return _TV.HideSelection
        End Get
        Set(ByVal value As Boolean)
            _TV.HideSelection = value
        End Set
    End Property
    Public Property ImageIndex() As Integer
        Get
            Return _TV.ImageIndex
        End Get
        Set(ByVal value As Integer)
            _TV.ImageIndex = value
        End Set
    End Property
    Public Property ImageKey() As String
        Get
            Return _TV.ImageKey
        End Get
        Set(ByVal value As String)
            _TV.ImageKey = value
        End Set
    End Property
    Public Property ImageList() As ImageList
        Get
            Return _TV.ImageList
        End Get
        Set(ByVal value As ImageList)
            _TV.ImageList = value
        End Set
    End Property
    Public Property Indent() As Integer
        Get
            Return _TV.Indent
        End Get
        Set(ByVal value As Integer)
            _TV.Indent = value
        End Set
    End Property
    Public Property ItemHeight() As Integer
        Get
            Return _TV.ItemHeight
        End Get
        Set(ByVal value As Integer)
            _TV.ItemHeight = value
        End Set
    End Property
    Public Property LabelEdit() As Boolean
        Get
            Return _TV.LabelEdit
        End Get
        Set(ByVal value As Boolean)
            _TV.LabelEdit = value
        End Set
    End Property
    Public Property LineColor() As Color
        Get
            Return _TV.LineColor
        End Get
        Set(ByVal value As Color)
            _TV.LineColor = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the inner tree's own collection, so adding or removing nodes through it changes the
    ''' displayed tree directly.
    ''' </summary>
    Public ReadOnly Property Nodes() As TreeNodeCollection
        Get
            Return _TV.Nodes
        End Get
    End Property
    Public Property PathSeparator() As String
        Get
            Return _TV.PathSeparator
        End Get
        Set(ByVal value As String)
            _TV.PathSeparator = value
        End Set
    End Property
    Public Property Scrollable() As Boolean
        Get
            Return _TV.Scrollable
        End Get
        Set(ByVal value As Boolean)
            _TV.Scrollable = value
        End Set
    End Property
    Public Property SelectedImageIndex() As Integer
        Get
            Return _TV.SelectedImageIndex
        End Get
        Set(ByVal value As Integer)
            _TV.SelectedImageIndex = value
        End Set
    End Property
    Public Property SelectedImageKey() As String
        Get
            Return _TV.SelectedImageKey
        End Get
        Set(ByVal value As String)
            _TV.SelectedImageKey = value
        End Set
    End Property
    Public Property SelectedNode() As TreeNode
        Get
            Return _TV.SelectedNode
        End Get
        Set(ByVal value As TreeNode)
            _TV.SelectedNode = value
        End Set
    End Property
    Public Property ShowLines() As Boolean
        Get
            Return _TV.ShowLines
        End Get
        Set(ByVal value As Boolean)
            _TV.ShowLines = value
        End Set
    End Property
    Public Property ShowNodeToolTips() As Boolean
        Get
            Return _TV.ShowNodeToolTips
        End Get
        Set(ByVal value As Boolean)
            _TV.ShowNodeToolTips = value
        End Set
    End Property
    Public Property ShowPlusMinus() As Boolean
        Get
            Return _TV.ShowPlusMinus
        End Get
        Set(ByVal value As Boolean)
            _TV.ShowPlusMinus = value
        End Set
    End Property
    Public Property ShowRootLines() As Boolean
        Get
            Return _TV.ShowRootLines
        End Get
        Set(ByVal value As Boolean)
            _TV.ShowRootLines = value
        End Set
    End Property
    Public Property StateImageList() As ImageList
        Get
            Return _TV.StateImageList
        End Get
        Set(ByVal value As ImageList)
            _TV.StateImageList = value
        End Set
    End Property
    Public ReadOnly Property TopNode() As TreeNode
        Get
            Return _TV.TopNode
        End Get
    End Property
    Public Property TreeViewNodeSorter() As IComparer
        Get
            Return _TV.TreeViewNodeSorter
        End Get
        Set(ByVal value As IComparer)
            _TV.TreeViewNodeSorter = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Creates the dictionary before InitializeComponent so it exists before any handler can touch
    ''' it. It then shows and decorates a button for each logical drive and checks C last.
    ''' </summary>
    Public Sub New()
        '　このコントロール呼び出しは、Windows フォーム デザイナで必要です。
        Dim _Bmp1, _Bmp2, _Bmp3, _Bmp4, _BmpSel As Bitmap
        Dim _DrvNm As String
        _DctDrvDir = New Dictionary(Of String, String)
        Try
            InitializeComponent()
            Me.AllowDrop = True
            Me.BackColor = Color.White
            ' _BmpSel is not reset inside the loop. A drive whose type matches none of the four
            ' cases takes the image chosen for the previous drive, or no image if it comes first.
            _BmpSel = Nothing
            _Bmp1 = My.Resources._DrvImg1
            _Bmp2 = My.Resources._DrvImg2
            _Bmp3 = My.Resources._DrvImg3
            _Bmp4 = My.Resources._DrvImg4
            'ドライブリストボックスにドライブを追加
            Dim _SDid() As String = Environment.GetLogicalDrives
            For _Cnt As Integer = 0 To _SDid.Length - 1
                _DrvNm = _SDid(_Cnt)
                ' Environment.GetLogicalDrives returns strings such as "C:\"; only the upper-cased
                ' letter becomes the dictionary key.
                Dim _Drv As String = _DrvNm.Substring(0, 1).ToUpper  'ドライブ名
                _DctDrvDir.Add(_Drv, _DrvNm & "\") '辞書に追加
                _DI = New IO.DriveInfo(_DrvNm)
                Select Case _DI.DriveType
                    Case IO.DriveType.CDRom
                        _BmpSel = _Bmp2
                    Case IO.DriveType.Fixed
                        _BmpSel = _Bmp1
                    Case IO.DriveType.Network
                        _BmpSel = _Bmp3
                    Case IO.DriveType.Removable
                        _BmpSel = _Bmp4
                End Select
                Select Case _DrvNm.Substring(0, 1)
                    Case "A"
                        _B_A.Visible = True
                        _B_A.BackgroundImage = _BmpSel
                    Case "B"
                        _B_B.Visible = True
                        _B_B.BackgroundImage = _BmpSel
                    Case "C"
                        _B_C.Visible = True
                        _B_C.BackgroundImage = _BmpSel
                    Case "D"
                        _B_D.Visible = True
                        _B_D.BackgroundImage = _BmpSel
                    Case "E"
                        _B_E.Visible = True
                        _B_E.BackgroundImage = _BmpSel
                    Case "F"
                        _B_F.Visible = True
                        _B_F.BackgroundImage = _BmpSel
                    Case "G"
                        _B_G.Visible = True
                        _B_G.BackgroundImage = _BmpSel
                    Case "H"
                        _B_H.Visible = True
                        _B_H.BackgroundImage = _BmpSel
                    Case "I"
                        _B_I.Visible = True
                        _B_I.BackgroundImage = _BmpSel
                    Case "J"
                        _B_J.Visible = True
                        _B_J.BackgroundImage = _BmpSel
                    Case "K"
                        _B_K.Visible = True
                        _B_K.BackgroundImage = _BmpSel
                    Case "L"
                        _B_L.Visible = True
                        _B_L.BackgroundImage = _BmpSel
                    Case "M"
                        _B_M.Visible = True
                        _B_M.BackgroundImage = _BmpSel
                    Case "N"
                        _B_N.Visible = True
                        _B_N.BackgroundImage = _BmpSel
                    Case "O"
                        _B_O.Visible = True
                        _B_O.BackgroundImage = _BmpSel
                    Case "P"
                        _B_P.Visible = True
                        _B_P.BackgroundImage = _BmpSel
                    Case "Q"
                        _B_Q.Visible = True
                        _B_Q.BackgroundImage = _BmpSel
                    Case "R"
                        _B_R.Visible = True
                        _B_R.BackgroundImage = _BmpSel
                    Case "S"
                        _B_S.Visible = True
                        _B_S.BackgroundImage = _BmpSel
                    Case "T"
                        _B_T.Visible = True
                        _B_T.BackgroundImage = _BmpSel
                    Case "U"
                        _B_U.Visible = True
                        _B_U.BackgroundImage = _BmpSel
                    Case "V"
                        _B_V.Visible = True
                        _B_V.BackgroundImage = _BmpSel
                    Case "W"
                        _B_W.Visible = True
                        _B_W.BackgroundImage = _BmpSel
                    Case "X"
                        _B_X.Visible = True
                        _B_X.BackgroundImage = _BmpSel
                    Case "Y"
                        _B_Y.Visible = True
                        _B_Y.BackgroundImage = _BmpSel
                    Case "Z"
                        _B_Z.Visible = True
                        _B_Z.BackgroundImage = _BmpSel
                End Select
            Next
            _SelDrv = ""
            ' _PrvDrv must be assigned before the check below, because the CheckedChanged handler
            ' it triggers reads _PrvDrv.Name. If the machine has no C drive, the handler finds it
            ' not ready and hides the tree.
            _PrvDrv = _B_C
            _B_C.Checked = True
            ' Set last, so _FLP_SizeChanged starts adjusting the panel only once construction has
            ' finished.
            _Rdy = True
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
    Public Sub CollapseAll()
        _TV.CollapseAll()
    End Sub
    Public Sub ExpandAll()
        _TV.ExpandAll()
    End Sub
    Public Function GetNodeAt(ByVal point As System.Drawing.Point) As TreeNode
        Return _TV.GetNodeAt(point)
    End Function
    ''' <summary>
    ''' With include True the count covers every descendant node; with False it covers only the root
    ''' nodes.
    ''' </summary>
    Public Function GetNodeCount(ByVal include As Boolean) As Integer
        Return _TV.GetNodeCount(include)
    End Function
    Public Function HitTest(ByVal point As Point) As TreeViewHitTestInfo
        Return _TV.HitTest(point)
    End Function
#Region "共通処理"
    ''' <summary>
    ''' Searches child controls recursively by name, because the drive buttons sit inside the flow
    ''' panel. Returns the first match cast to CheckBox. Returns Nothing when no control matches or
    ''' the cast fails, and a failed cast is logged first.
    ''' </summary>
    Public Function _GetChkB(ByVal _ChkBName As String) As CheckBox
        Try
            Dim _ArrCont() As Control = Me.Controls.Find(_ChkBName, True)
            If _ArrCont.Length > 0 Then
                Return CType(_ArrCont(0), CheckBox)
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
        Return Nothing
    End Function
    ''' <summary>デバッグ出力にエラーダンプを送る</summary>
    ''' <param name="_OutEx">エラー例外情報</param>
    ''' <remarks></remarks>
    Public Sub _LogOut(ByVal _OutEx As Exception)
        'デバッグ用
#If DEBUG Then
        ' Only DEBUG builds write the exception. In release builds the call does nothing, so
        ' errors caught anywhere in this control leave no trace.
        Debug.WriteLine(_OutEx.ToString)
#End If
    End Sub
#End Region
End Class
