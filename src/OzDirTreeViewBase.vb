' A TreeView control that shows one drive's folder tree and fills each level only when it is
' opened or clicked. Besides plain folders it lists .lnk shortcuts that point at folders and, when
' enabled, the folder structure inside .zip archives. Node full paths are display paths, so
' _DctRedirect maps shortcut and archive nodes to their real locations, and _ListMake records
' which nodes are already built so they are not scanned twice. Setting the drive rebuilds the
' tree, and setting a directory walks down to it. Clicks, selections and drops raise the control's
' events, a hover timer can open or close nodes, and a context menu lists a use-counted folder
' history kept in Hist.txt.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Collections.ObjectModel
Imports WK = IWshRuntimeLibrary
Imports ZP = Ionic.Zip.ZipFile
Imports OP = Ionic.Zip.ReadOptions
''' <summary>
''' _NoChk is set while the tree is rebuilt or a click is handled, so that selections made by the
''' code raise no _OzDirectoryChanged and the property setters ignore nested calls.
''' </summary>
Public Class OzDirTreeViewBase
    Inherits TreeView

    '****** 変数領域 ******

    Private _SelDrv As String                                 ' 選択ドライブ
    ''' <summary>
    ''' Its first character must match _SelDrv; the drive setter clears it when it does not.
    ''' </summary>
    Private _SelDir As String                                 ' 選択ディレクトリ
    Private _SelNd As String                                  ' 選択ノード
    ''' <summary>
    ''' Compared with _SelDrv to decide whether the tree must be rebuilt; it starts empty, so the
    ''' first drive set always builds a tree.
    ''' </summary>
    Private _PrvDrv As String                                 ' 前回の選択ドライブ
    ''' <summary>
    ''' Lower-cased full path of the last clicked node; a click on an open node collapses it only
    ''' when it matches. _MakTree resets it.
    ''' </summary>
    Private _PrvDir As String                                 ' 前回クリックしたディレクトリ
    Private _SchPath(0) As String                             ' ディレクトリ階層
    Private _Flt As String                                    ' 検索パターン
    Private _NoChk As Boolean                                 ' フラグ・チェック無効
    Private _EnbHvr As Boolean                                ' フラグ・マウスオーバーイベント発行制御
    Private _EnbZip As Boolean                                ' フラグ・zipファイル表示
    Private _EnbThumb As Boolean                              ' フラグ・thumbsディレクトリ表示
    ''' <summary>
    ''' AfterSelect sets it to True, and the click handler clears it before changing the selection,
    ''' so it tells the handler whether that selection raised AfterSelect.
    ''' </summary>
    Private _Sel As Boolean                                   ' フラグ・クリック/選択
    ''' <summary>
    ''' Full paths of nodes whose children have already been built. IndexOf compares strings
    ''' exactly, including case.
    ''' </summary>
    Private _ListMake As New List(Of String)                  ' ヘッダーリスト
    ''' <summary>
    ''' History entries sorted by use count, highest first. This order drives both the context menu
    ''' and the order written to Hist.txt.
    ''' </summary>
    Private _SortHist As New List(Of KeyValuePair( _
                                  Of String, Integer))        ' 履歴
    ''' <summary>
    ''' Folder path mapped to use count, holding at most 20 entries.
    ''' </summary>
    Private _DctHist As New Dictionary(Of String, Integer)    ' 履歴
    ''' <summary>
    ''' Upper-case drive letter mapped to the directory last chosen on that drive, which is restored
    ''' when the drive is chosen again.
    ''' </summary>
    Private _DctSel As New Dictionary(Of String, String)      ' 選択ディレクトリ記憶
    ''' <summary>
    ''' Node full path mapped to the real location: a shortcut's target folder, a folder reached
    ''' through a shortcut, or "archive.zip::inner\path" for archive folders.
    ''' </summary>
    Private _DctRedirect As New Dictionary(Of String, String) ' 物理フォルダー
    Private _IcnO1 As Icon                                    ' アイコン(オープン)
    Private _IcnO2 As Icon                                    ' アイコン(オープン)
    Private _IcnO3 As Icon                                    ' アイコン(オープン)
    Private _IcnO4 As Icon                                    ' アイコン(オープン)
    Private _IcnC1 As Icon                                    ' アイコン(クローズ)
    Private _IcnC2 As Icon                                    ' アイコン(クローズ)
    Private _IcnC3 As Icon                                    ' アイコン(クローズ)
    Private _IcnC4 As Icon                                    ' アイコン(クローズ)
    Private _IL As New ImageList
    ''' <summary>
    ''' Windows Script Host shell object; CreateShortcut on an existing .lnk path loads that file so
    ''' its TargetPath can be read.
    ''' </summary>
    Private _Shell As WK.WshShell = New WK.WshShellClass
    ''' <summary>
    ''' The node last found under the pointer's label or icon; the timer tick opens or closes it.
    ''' </summary>
    Private _HovNode As TreeNode
    ''' <summary>
    ''' Replaced by Read for each archive that _MakSubNode lists, and disposed by the Using block
    ''' after its entries are read.
    ''' </summary>
    Private _Zip As New ZP
    ''' <summary>
    ''' Read options whose encoding is set in the constructor, so that entry names stored in
    ''' Shift_JIS are decoded correctly.
    ''' </summary>
    Private _Opt As New OP

    ' Api宣言
    Public Const INVALID_HANDLE_VALUE As Integer = -1
    Public Const MAX_PATH As Short = 256
    Public Const FILE_SHARE_READ As Integer = 1
    Public Const FILE_SHARE_WRITE As Integer = 2

    Public Const FILE_MAP_COPY As Integer = &H1
    Public Const FILE_MAP_WRITE As Integer = &H2
    Public Const FILE_MAP_READ As Integer = &H4
    Public Const FILE_MAP_ALL_ACCESS As Integer = &HF001F

    Public Const FILE_ATTRIBUTE_ARCHIVE As Integer = &H20
    Public Const FILE_ATTRIBUTE_HIDDEN As Integer = &H2
    Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Public Const FILE_ATTRIBUTE_OFFLINE As Integer = &H1000
    Public Const FILE_ATTRIBUTE_READONLY As Integer = &H1
    Public Const FILE_ATTRIBUTE_SYSTEM As Integer = &H4
    Public Const FILE_ATTRIBUTE_TEMPORARY As Integer = &H100

    Public Const FILE_ATTRIBUTE_COMPRESSED As Short = &H800
    Public Const FILE_ATTRIBUTE_DIRECTORY As Short = &H10

    Public Const FILE_FLAG_WRITE_THROUGH As Integer = &H80000000
    Public Const FILE_FLAG_OVERLAPPED As Integer = &H40000000
    Public Const FILE_FLAG_NO_BUFFERING As Integer = &H20000000
    Public Const FILE_FLAG_RANDOM_ACCESS As Integer = &H10000000
    Public Const FILE_FLAG_SEQUENTIAL_SCAN As Integer = &H8000000
    Public Const FILE_FLAG_DELETE_ON As Integer = &H4000000
    Public Const FILE_FLAG_POSIX_SEMANTICS As Integer = &H1000000
    Public Const FILE_FLAG_OPEN_REPARSE_POINT As Integer = &H200000
    Public Const FILE_FLAG_OPEN_NO_CALL As Integer = &H100000

    ''' <summary>
    ''' Fixed-size strings are marshaled inline with ByValTStr (260 and 80 characters), so the
    ''' structure's layout matches the native shell file-info structure.
    ''' </summary>
    Public Structure SHFILEINFO
        Public hIcon As Integer
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    ' Eventを定義する
    Public Event _OzDriveChanged(ByVal sender As Object, ByVal e As OzDriveChangedEventArgs)
    ''' <summary>
    ''' Raised from AfterSelect and from a drop.
    ''' </summary>
    Public Event _OzDirectoryChanged(ByVal sender As Object, ByVal e As OzDirectoryChangedEventArgs)
    ''' <summary>
    ''' Raised from a click on a node only when that click did not change the selection.
    ''' </summary>
    Public Event _OzNodeClicked(ByVal sender As Object, ByVal e As OzDirectoryChangedEventArgs)

    '****** プロパティー処理 ******

    Public Property _OzSelectedDrive() As String
        ' 選択ドライブ
        Get
            Return (_SelDrv)
        End Get
        Set(ByVal Value As String)
            ' Only the upper-cased first character is kept, so "d:\work" and "D" both select drive
            ' D. Empty input, or a call made while _NoChk is set, returns without changing
            ' anything.
            Try
                ' 入力チェック
                If Value Is Nothing OrElse Value = "" Then Exit Property

                ' チェック無効または選択変更なしならExit
                If _NoChk = True OrElse Me Is Nothing OrElse _DctSel Is Nothing Then Exit Property

                ' 選択ドライブの設定
                _SelDrv = Value.Substring(0, 1).ToUpper

                ' 選択ディレクトリがある場合、選択ディレクトリの先頭がドライブレターと異なればクリア
                If _SelDir <> "" Then
                    ' A directory remembered from another drive is dropped. For example, _SelDir
                    ' "c:\tmp" becomes empty when drive D is chosen, so the code below takes the
                    ' path from _DctSel or falls back to the drive root.
                    If _SelDir.Substring(0, 1).ToUpper <> _SelDrv Then
                        _SelDir = ""
                    End If
                End If

                ' ドライブが変わっていればツリーを作り直し
                If _SelDrv <> _PrvDrv Then
                    ' Recording the drive first means a later call for the same drive skips the
                    ' rebuild.
                    _PrvDrv = _SelDrv

                    ' アプリケーションのライフタイム中かの判定
                    If AppDomain.CurrentDomain.FriendlyName <> "DefaultDomain" Then
                        ' The tree is built only when the current AppDomain's friendly name is not
                        ' "DefaultDomain"; otherwise the existing nodes are left as they are.
                        _MakTree()
                    End If

                    ' 記憶ディレクトリの取得とセット・デフォルトパスの設定
                    If _DctSel.ContainsKey(_SelDrv) AndAlso _DctSel(_SelDrv) <> "" Then
                        ' A remembered directory is restored through _SelectDir, which opens each
                        ' level on the way so that deeper nodes exist before they are matched.
                        _SelDir = _DctSel(_SelDrv)

                        ' 選択ディレクトリにセット
                        _SelectDir(_SelDir)
                    Else
                        ' With no remembered directory, the path becomes the drive root, for
                        ' example "D:\", and the root node is selected.
                        _SelDir = _SelDrv & ":\"

                        ' 選択ディレクトリにセット
                        Me.SelectedNode = Me.Nodes(0)
                    End If
                End If

                ' 選択ディレクトリの記憶
                If _DctSel.ContainsKey(_SelDrv) Then
                    ' An existing entry is overwritten with the path as given; a new drive's entry
                    ' is stored lower-cased.
                    _DctSel.Item(_SelDrv) = _SelDir
                Else
                    _DctSel.Add(_SelDrv, _SelDir.ToLower)
                End If

            Catch ex As Exception
                ' Errors are only logged, and whatever fields were already changed keep their new
                ' values.
                _LogOut(ex)
            End Try

        End Set
    End Property

    Public Property _OzSelectedDirectory() As String
        ' 選択ディレクトリ
        Get
            Return (_SelDir)
        End Get
        Set(ByVal Value As String)
            ' The drive comes from the path's first character. The path is remembered for that
            ' drive before any switch, so that the drive setter finds it in _DctSel. For example,
            ' setting "E:\photos" while on C stores E → "e:\photos"; the drive setter then
            ' rebuilds the tree for E and selects it through _SelectDir.
            Try
                ' 入力チェック
                If Value = "" OrElse _NoChk = True OrElse Me Is Nothing OrElse _DctSel Is Nothing Then Exit Property

                ' 選択ディレクトリの設定
                _SelDir = Value

                ' 選択ドライブの設定
                _SelDrv = _SelDir.Substring(0, 1).ToUpper

                ' 選択ディレクトリの記憶
                If _DctSel.ContainsKey(_SelDrv) Then
                    _DctSel.Item(_SelDrv) = _SelDir
                Else
                    _DctSel.Add(_SelDrv, _SelDir.ToLower)
                End If

                ' 選択ドライブの確認
                If _SelDrv <> _PrvDrv Then
                    ' ドライブが変わっていればツリーを作り直し
                    _OzSelectedDrive = _SelDrv
                Else
                    ' 記憶ディレクトリの取得とセット・デフォルトパスの設定
                    _SelectDir(_SelDir)
                End If

            Catch ex As Exception
                _LogOut(ex)
            End Try
        End Set
    End Property

    Public Property _OzEnableHover() As Boolean
        ' ノードマウスオーバー展開の有効無効
        Get
            Return (_EnbHvr)
        End Get
        Set(ByVal Value As Boolean)
            Try
                ' Read by the mouse-move and timer handlers; turning it off stops a pending hover
                ' at the next tick.
                _EnbHvr = Value
            Catch ex As Exception
                _LogOut(ex)
            End Try
        End Set
    End Property

    Public Property _OzEnableZip() As Boolean
        ' zip階層の表示
        Get
            Return (_EnbZip)
        End Get
        Set(ByVal Value As Boolean)
            Try
                ' Checked only when _MakSubNode scans a folder, so nodes built earlier keep or
                ' lack their archive children until they are rebuilt.
                _EnbZip = Value
            Catch ex As Exception
                _LogOut(ex)
            End Try
        End Set
    End Property

    Public Property _OzEnableThumb() As Boolean
        ' thumbsの表示
        Get
            Return (_EnbThumb)
        End Get
        Set(ByVal Value As Boolean)
            Try
                ' Checked by _MakSubNode and _ChkDir when a folder is scanned, so it affects only
                ' nodes built after the change.
                _EnbThumb = Value
            Catch ex As Exception
                _LogOut(ex)
            End Try
        End Set
    End Property

    '****** クラス初期処理******

    Public Sub New()

        MyBase.New()

        'フォーム上にコンポ－ネントを配置します
        InitializeComponent()

        ' Any failure here is only logged, so the control is still created with whatever was
        ' loaded up to that point.
        Try
            ' デフォルトアイコンの読み込み
            _IcnO1 = My.Resources.Open1
            _IcnO2 = My.Resources.Open2
            _IcnO3 = My.Resources.Open3
            _IcnO4 = My.Resources.Open4
            _IcnC1 = My.Resources.Close1
            _IcnC2 = My.Resources.Close2
            _IcnC3 = My.Resources.Close3
            _IcnC4 = My.Resources.Close4


            ' ImageListに追加
            _IL.Images.Add(_IcnC1)
            _IL.Images.Add(_IcnC2)
            _IL.Images.Add(_IcnC3)
            _IL.Images.Add(_IcnC4)
            _IL.Images.Add(_IcnO1)
            _IL.Images.Add(_IcnO2)
            _IL.Images.Add(_IcnO3)
            _IL.Images.Add(_IcnO4)

            ' マウスオーバーイベント関連
            _Tim_Node.Interval = 1200
            ' The pointer must rest on a node for 1200 ms before the tick opens or closes it;
            ' every mouse move restarts this wait.
            _Tim_Node.Stop()

            ' フラグの初期化
            _EnbHvr = False

            ' zipの初期化
            _EnbZip = False

            ' thumbsの初期化
            _EnbThumb = False

            ' 選択ドライブの初期化
            _SelDrv = ""

            ' 変更ディレクトリの初期化
            _PrvDrv = ""

            ' 選択ディレクトリの初期化
            _SelDir = ""

            ' shift_jisに変換するエンコーディングを設定する
            _Opt.Encoding = System.Text.Encoding.GetEncoding("shift_jis")

            ' リストのクリア
            _DctSel.Clear()
            _DctRedirect.Clear()
            ' _DctHist must be empty for _MakHist to read Hist.txt. The empty folder argument then
            ' loads and sorts the history without writing anything.
            _DctHist.Clear()
            _ListMake.Clear()

            ' 履歴メニュー
            _MakHist("")

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    '****** ツリーの作成 ******

    Private Sub _MakTree()

        ' ********** ツリー表示イベント (Private) ***********************
        Try
            ' Selecting the root while _NoChk is set raises no _OzDirectoryChanged, and nested
            ' property sets are ignored during the rebuild.
            _NoChk = True

            ' ノードのクリア
            Nodes.Clear()

            ' リストのクリア
            _DctRedirect.Clear()
            ' Both collections refer to the old drive's nodes, so they are emptied along with
            ' those nodes.
            _ListMake.Clear()

            '前のディレクトリのクリア
            _PrvDir = ""

            ' ドライブの展開
            If _SelDrv <> "A:" AndAlso _SelDrv <> "B:" Then
                ' The root's text and tag are "D:". _MakSubNode appends "\" to tags of three
                ' characters or fewer, giving "D:\", because a bare "D:" would mean that drive's
                ' current directory.
                Nodes.Add(_SelDrv & ":")

                Me.SelectedNode = Me.Nodes(0)
                ' Root icons: closed image 0 and open image 4.
                Me.SelectedNode.ImageIndex = 0
                Me.SelectedNode.SelectedImageIndex = 4
                Me.SelectedNode.Tag = _SelDrv & ":"
                Me.SelectedNode.ToolTipText = _SelDrv & ":"
            End If

            ' アプリケーションのライフタイム中かの判定
            If AppDomain.CurrentDomain.FriendlyName <> "DefaultDomain" Then
                ' 初期ディレクトリの表示
                _MakSubNode(Nodes(0))

                ' ルートノードの展開
                Nodes.Item(0).Expand()
            End If

            _NoChk = False

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills one node's children from disk: sub-folders, .lnk files that point at existing folders,
    ''' and (when enabled) .zip files, sorted together by path. A folder or shortcut child that has
    ''' something to show gets a "_Dummy" child, which gives it an expander without scanning deeper.
    ''' BeforeExpand or a click later calls this method again for that child, and Nodes.Clear
    ''' replaces the placeholder with real entries.
    ''' </summary>
    Private Sub _MakSubNode(ByVal _SelNode As TreeNode)

        ' ********** 引数のノードの下階層を追加 (Private) ***************

        ' 変数
        Dim _WkNode As TreeNode                             ' ワークノード
        Dim _WkDirPar As String                             ' ワークディレクトリ・親(クリックディレクトリ)
        Dim _WkFullPath As String                           ' ワークディレクトリ・子(クリックディレクトリ + ノード名)
        Dim _Fnd As Integer                                 ' ディレクトリ数
        Dim _NdTopl As TreeNode                             ' 新規親ノード
        Dim _ArrayTmp As New List(Of String)                ' 一時リスト
        Dim LnkDir As String                                ' ショートカットのリンク先
        Dim LnkSht As WK.IWshShortcut                       ' ショートカット
        Dim EachDir As String                               ' イテレータ
        Dim EnuDir As ReadOnlyCollection(Of String)         ' ディレクトリリスト
        Dim EachLnk As String                               ' ショートカットイテレータ
        Dim EachZip As String                               ' zipイテレータ
        Dim LnkSrv As String                                ' ディレクトリ
        Dim _WkExt As String                                ' 拡張子
        Dim ReWkDirDwn As String                            ' 置換後のワークディレクトリ(ダウン)
        Dim _WkDirPth As String                             ' ワークストリング
        Dim _ZipCurrent As Ionic.Zip.ZipEntry

        Try
            ' ノードタグ、フルパスの取得
            _WkDirPar = _SelNode.Tag
            ' FullPath is the displayed path built from node texts and is the key for _ListMake
            ' and _DctRedirect; the tag holds the path on disk. The two differ below shortcuts and
            ' archives.
            _WkFullPath = _SelNode.FullPath

            ' 空またはthumbsならExit
            If _WkDirPar = "" OrElse (_EnbThumb = False AndAlso _WkDirPar.ToLower = "\thumbs") Then Exit Sub

            ' ショートカットなら末尾の\を取る
            If Path.GetExtension(_WkDirPar).ToLower = ".lnk" OrElse Path.GetExtension(_WkDirPar).ToLower = ".lnk\" Then
                ' A shortcut tag loses its trailing separator: "C:\x\a.lnk\" becomes "C:\x\a.lnk".
                If _WkDirPar.EndsWith("\") Then
                    _WkDirPar = _WkDirPar.Substring(0, _WkDirPar.Length - 1)
                End If
            Else
                ' Tags of three characters or fewer are drive roots, so "D:" becomes "D:\".
                If _WkDirPar.Length <= 3 Then
                    ' ドライブは末尾に\をつける
                    If _WkDirPar.EndsWith("\") = False Then
                        _WkDirPar &= "\"
                    End If
                Else
                    ' ディレクトリの場合は末尾の\を取る
                    If _WkDirPar.EndsWith("\") Then
                        ' A folder tag loses its trailing separator: "C:\x\" becomes "C:\x".
                        _WkDirPar = _WkDirPar.Substring(0, _WkDirPar.Length - 1)
                    End If
                End If
            End If

            ' ディレクトリが存在しない or ファイルが存在しない
            If _ChkDir(_WkDirPar) = False Then
                ' A path that fails the access check is added to _ListMake (lower-cased tag), and
                ' its children, including any "_Dummy" placeholder, are removed, so it shows no
                ' expander.
                _ListMake.Add(_WkDirPar.ToLower)
                _SelNode.Nodes.Clear()
                Exit Sub
            End If

            ' ディレクトリが存在しない or ショートカットが存在しない
            If Directory.Exists(_WkDirPar) = False AndAlso _
               Path.GetExtension(_WkDirPar).ToLower = ".lnk" AndAlso _
               File.Exists(_WkDirPar) = False Then
                ' A shortcut node whose .lnk file no longer exists is left unchanged.
                Exit Sub
            End If

            ' 既に開いたノードならExit
            If _ListMake.IndexOf(_WkFullPath.ToLower) > -1 Then Exit Sub

            ' リストにワークパスを追加
            _ListMake.Add(_WkFullPath.ToLower)

            ' ノードのクリア
            _SelNode.Nodes.Clear()

            ' ディレクトリのセット
            LnkSrv = _WkDirPar

            ' ショートカットである
            If Path.GetExtension(LnkSrv).ToLower = ".lnk" Then
                ' Only a target that is an existing folder replaces the scan location; for any
                ' other target, LnkSrv stays on the .lnk path.
                LnkSht = _Shell.CreateShortcut(LnkSrv)
                LnkDir = LnkSht.TargetPath
                ' ディレクトへのショートカットならディレクトリを入れ替え
                If Directory.Exists(LnkDir) Then
                    LnkSrv = LnkSht.TargetPath
                End If
            End If

            ' 子ディレクトリ
            For Each EachDir In My.Computer.FileSystem.GetDirectories(LnkSrv)
                ' Thumbs folders are skipped by their "\thumbs" suffix while thumbs display is
                ' off.
                If _EnbThumb = False AndAlso EachDir.ToLower.EndsWith("\thumbs") Then Continue For
                _ArrayTmp.Add(EachDir)
            Next

            ' 子ショートカット
            For Each EachLnk In My.Computer.FileSystem.GetFiles(LnkSrv, FileIO.SearchOption.SearchTopLevelOnly, "*.lnk")
                ' A child shortcut is kept only when its target is an existing folder; shortcuts
                ' to files or to missing targets are not listed.
                LnkSht = _Shell.CreateShortcut(EachLnk)
                LnkDir = LnkSht.TargetPath
                ' ディレクトへのショートカットなら追加
                If Directory.Exists(LnkDir) Then
                    _ArrayTmp.Add(EachLnk)
                End If
            Next

            ' 子zip
            For Each EachZip In My.Computer.FileSystem.GetFiles(LnkSrv, FileIO.SearchOption.SearchTopLevelOnly, "*.zip")
                ' Zip files are collected even when _EnbZip is off; the loop below then matches
                ' none of its branches for them and adds no node.
                _ArrayTmp.Add(EachZip)
            Next

            ' 子ディレクトリがなければExit
            If _ArrayTmp.Count = 0 Then Exit Sub

            ' リストをソート
            _ArrayTmp.Sort()

            ' ソートされたループ
            For Each _WkDirPth In _ArrayTmp
                ' Each entry is read on its own: one that cannot be read, such as a corrupt zip or a
                ' folder without access, is left out and the others are still listed.
                Try
                    _WkExt = Path.GetExtension(_WkDirPth).ToLower

                    ' Branches are tried in order: existing folder, existing .lnk file, then .zip.
                    ' Below a shortcut, the node's FullPath differs from its tag, so each child
                    ' folder is recorded in _DctRedirect with its real path. For example,
                    ' "D:\x\[a.lnk]\y" maps to "E:\target\y". Under ordinary folders the two match
                    ' and no entry is made.
                    If Directory.Exists(_WkDirPth) Then
                        ' ディレクトリの表示

                        ' ディレクトリのセット
                        If _ChkDir(_WkDirPth) = False Then Continue For

                        ' ノードの追加・リストに追加
                        _NdTopl = _AddNode(_SelNode.FullPath & "\" & Path.GetFileName(_WkDirPth), _WkDirPth, 0)

                        ' リダイレクトディレクトリの場合、リストに追加
                        If _SelNode.FullPath <> _SelNode.Tag Then _DctRedirect.Add(_NdTopl.FullPath, _WkDirPth)

                        ' 子ディレクトリのエントリを設定
                        EnuDir = My.Computer.FileSystem.GetDirectories(_WkDirPth)

                        ' 子ディレクトリの存在するディレクトリに[+]を表示 (*..._ListMakeに存在しないノードならすべてのディレクトリをカウントしてしまう)
                        If EnuDir.Count > 0 Then
                            ' Counts sub-folders that will be shown; one is enough for the
                            ' placeholder. A folder holding only "thumbs", while thumbs are
                            ' hidden, gets none.
                            _Fnd = 0
                            For Each EachDir In EnuDir
                                If _EnbThumb = False AndAlso EachDir.EndsWith("thumbs") Then Continue For
                                _Fnd += 1
                            Next
                            If _Fnd > 0 Then
                                ' The placeholder has no tag, so AfterSelect ignores it, and it is
                                ' removed when the node is built.
                                _NdTopl.Nodes.Add("_Dummy")
                            End If
                        Else
                            ' With no sub-folders, the first shortcut to an existing folder is
                            ' enough for a placeholder. A folder holding only zip files gets none.
                            For Each EachLnk In My.Computer.FileSystem.GetFiles(_WkDirPth, FileIO.SearchOption.SearchTopLevelOnly, "*.lnk")
                                ' ショートカットである
                                LnkSht = _Shell.CreateShortcut(EachLnk)
                                LnkDir = LnkSht.TargetPath
                                ' ディレクトへのショートカットなら
                                If Directory.Exists(LnkDir) Then
                                    _NdTopl.Nodes.Add("_Dummy")
                                    Exit For
                                End If
                            Next
                        End If

                    ElseIf _WkExt = ".lnk" AndAlso File.Exists(_WkDirPth) Then
                        ' ショートカットがある
                        _NdTopl = _AddNode(_SelNode.FullPath & "\[" & Path.GetFileName(_WkDirPth) & "]", _WkDirPth, 1)

                        ' ショートカット先ディレクトリの取得
                        LnkSht = _Shell.CreateShortcut(_WkDirPth)
                        ' The shortcut node's own entry maps, for example, "D:\x\[a.lnk]" to
                        ' "E:\target".
                        LnkDir = LnkSht.TargetPath

                        ' リダイレクトディレクトリとしてリストに追加
                        _DctRedirect.Add(_NdTopl.FullPath, LnkDir)

                        ' 子ディレクトリのエントリを設定
                        EnuDir = My.Computer.FileSystem.GetDirectories(LnkDir)

                        ' 子ディレクトリの存在するディレクトリに[+]を表示 (*..._ListMakeに存在しないノードならすべてのディレクトリをカウントしてしまう)
                        If EnuDir.Count > 0 Then
                            ' The same placeholder test as for folders, applied to the shortcut's
                            ' target folder.
                            _Fnd = 0
                            For Each EachDir In EnuDir
                                If _EnbThumb = False AndAlso EachDir.EndsWith("thumbs") Then Continue For
                                _Fnd += 1
                            Next
                            If _Fnd > 0 Then
                                _NdTopl.Nodes.Add("_Dummy")
                            End If
                        Else
                            ' Errors while reading the target's shortcuts are dropped, which only
                            ' leaves the node without an expander.
                            Try
                                For Each EachLnk In My.Computer.FileSystem.GetFiles(LnkDir, FileIO.SearchOption.SearchTopLevelOnly, "*.lnk")
                                    ' ショートカットである
                                    LnkSht = _Shell.CreateShortcut(EachLnk)
                                    LnkDir = LnkSht.TargetPath
                                    ' ディレクトへのショートカットなら
                                    If Directory.Exists(LnkDir) Then
                                        _NdTopl.Nodes.Add("_Dummy")
                                        Exit For
                                    End If
                                Next
                            Catch ex As Exception

                            End Try
                        End If

                    ElseIf _EnbZip = True AndAlso _WkExt = ".zip" Then
                        ' zipファイル
                        _WkNode = _AddNode(_SelNode.FullPath & "\[" & Path.GetFileName(_WkDirPth) & "]", _WkDirPth, 3)

                        ' The zip node and each entry folder go into _ListMake as _AddNode makes them,
                        ' so BeforeExpand never scans them as folders. The archive's whole folder tree
                        ' is built here in one pass. Dictionary.Add throws on a key already present,
                        ' and the rest of this archive is then left out.
                        _DctRedirect.Add(_WkNode.FullPath, _WkDirPth & "::\")

                        ' zip読み込み
                        _Zip = Ionic.Zip.ZipFile.Read(_WkDirPth, _Opt)

                        ' Using disposes the archive once its entries are read, whether or not an
                        ' entry fails.
                        Using _Zip
                            If _Zip Is Nothing = False Then
                                ' 下位ディレクトリを展開
                                For Each _ZipCurrent In _Zip
                                    ' Only entries marked as directories become nodes; file
                                    ' entries are ignored.
                                    If _ZipCurrent IsNot Nothing AndAlso _ZipCurrent.IsDirectory Then
                                        'ディレクトリ名の取得
                                        ReWkDirDwn = _ZipCurrent.FileName.Replace("/", "\").Substring(_ZipCurrent.FileName.IndexOf("\") + 1)
                                        ' Zip entry names normally use "/", so IndexOf("\") on the
                                        ' raw name returns -1 and Substring(0) keeps the whole
                                        ' name: "docs/img/" becomes "docs\img\". An empty result
                                        ' is skipped.
                                        If ReWkDirDwn <> "" Then
                                            ' Directory names end with a separator, which is
                                            ' dropped here, giving "docs\img".
                                            ReWkDirDwn = ReWkDirDwn.Substring(0, ReWkDirDwn.Length - 1)
                                            ' _AddNode also creates any missing parent such as
                                            ' "docs" along the way, with the same archive tag.
                                            ' Only the path passed here gets a _DctRedirect entry.
                                            _NdTopl = _AddNode(_WkNode.FullPath & "\" & ReWkDirDwn, _WkDirPth, 3)
                                            ' For example, "C:\x\[a.zip]\docs\img" maps to
                                            ' "C:\x\a.zip::docs\img"; the event handlers turn "::"
                                            ' into "::\" when they report it.
                                            _DctRedirect.Add(_NdTopl.FullPath, _WkDirPth & "::" & ReWkDirDwn)
                                        End If
                                    End If
                                Next
                            End If
                        End Using
                    End If
                Catch ex As Exception
                    ' A failure for one child is logged, and the loop goes on with the next one.
                    _LogOut(ex)
                End Try
            Next

            ' Lets pending window messages, including painting, run after the children are added.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As UnauthorizedAccessException
        Catch ex As Exception
            ' An UnauthorizedAccessException from the scan is caught above without logging; any
            ' other error is logged. Children added before the error stay in the tree.
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks a display path's parts down from the root node, reusing children whose text matches
    ''' without regard to case and creating the rest with the given tag, tooltip and icon type. It
    ''' returns the deepest node. For "D:\x\[a.zip]\docs", the part "D:" is skipped, "x" and
    ''' "[a.zip]" are found, and "docs" is created. Callers pass 0 for folders, 1 for shortcuts and
    ''' 3 for archive nodes; the selected icon is the type plus 4.
    ''' </summary>
    Private Function _AddNode(ByVal _WkDir As String, ByVal _WkTag As String, ByVal _Type As Integer) As TreeNode

        ' ********** ノードの追加 (Private) *****************************
        ' 引数 _WkDir           ディレクトリ名(フルパス)
        Dim _WkNode As TreeNode = Nothing
        Dim _WkArray() As String
        Dim _WkDirStr As String
        Dim _Fnd As Boolean
        Dim _EachNode As TreeNode

        Try
            ' NULLならExit
            If _WkDir = "" Then Return Nothing

            ' Requires the root node. With an empty tree, Nodes(0) throws, the error is logged,
            ' and Nothing is returned.
            _WkNode = Me.Nodes(0)

            ' フルパスを分解
            _WkArray = _WkDir.Split("\")

            ' 配列のループ
            For Each _WkDirStr In _WkArray
                ' Empty parts, from a doubled or trailing "\", and the drive part ending in ":"
                ' are skipped.
                If _WkDirStr <> "" AndAlso _WkDirStr.EndsWith(":") = False Then
                    _Fnd = False

                    ' ノードに同じ名前があるか
                    For Each _EachNode In _WkNode.Nodes
                        If _EachNode.Text.ToLower = _WkDirStr.ToLower Then
                            _WkNode = _EachNode
                            _Fnd = True
                            Exit For
                        End If
                    Next

                    ' ノードがなければノード追加
                    If _Fnd = False Then
                        _WkNode.Nodes.Add(_WkDirStr)
                        ' The new node is always the last child, so it is fetched by the last
                        ' index.
                        _WkNode = _WkNode.Nodes(_WkNode.Nodes.Count - 1)
                        _WkNode.Tag = _WkTag
                        _WkNode.ToolTipText = _WkTag
                        _WkNode.ImageIndex = _Type
                        _WkNode.SelectedImageIndex = _Type + 4
                        ' Archive nodes, parents with no entry of their own among them, are recorded
                        ' as built, so that expanding one never scans the .zip file.
                        If _Type = 3 Then _ListMake.Add(_WkNode.FullPath)
                    End If
                End If
            Next

        Catch ex As Exception
            _LogOut(ex)
        End Try

        ' If a path part fails midway, the deepest node reached so far is returned.
        Return _WkNode

    End Function

    ''' <summary>
    ''' Returns True when the current Windows user is in a role named by some Allow rule of the
    ''' folder's ACL, explicit or inherited, and the path is neither a hidden thumbs folder nor a
    ''' reparse point on drive C. Deny rules are not examined. Access denied gives False; any other
    ''' error is logged and gives True.
    ''' </summary>
    Private Function _ChkDir(ByVal _Dir As String) As Boolean

        ' ********** ディレクトリの存在・権限を確認 (Private) ***********
        ' 引数 _Dir             ディレクトリ名(フルパス)
        ' 戻り値                True = 確認OK, False = 確認NG

        Dim _WkCur As WindowsIdentity = Nothing
        Dim _WkPrc As WindowsPrincipal
        Dim _WkAcl As DirectorySecurity
        Dim attr As FileAttributes
        Dim _Chk As Boolean = False

        Try
            ' アクセス権限チェック
            _WkCur = WindowsIdentity.GetCurrent()
            _WkPrc = New WindowsPrincipal(_WkCur)
            _WkAcl = Directory.GetAccessControl(_Dir)

            ' ACL確認
            Dim authRules As AuthorizationRuleCollection = _WkAcl.GetAccessRules(True, True, GetType(NTAccount))
            ' The first matching Allow rule is enough; identities are compared by their account
            ' names.
            For Each _EachAcl As FileSystemAccessRule In authRules
                If _EachAcl.AccessControlType = AccessControlType.Allow AndAlso _
                   _WkPrc.IsInRole(_EachAcl.IdentityReference.ToString) Then
                    _Chk = True
                    Exit For
                End If
            Next

            ' 確認
            If _Chk = False Then Return False


            ' ******* thumbs/reparse pointの確認 *******

            _Dir = _Dir.ToLower

            ' 属性取得 (ディレクトリ・素材の区別)
            attr = File.GetAttributes(_Dir)

            ' The path was lower-cased, so "C:" matches "c:" and "\Thumbs" matches "\thumbs".
            ' Reparse points such as junctions are refused only on drive C.
            If (_EnbThumb = False AndAlso _Dir.EndsWith("\thumbs")) OrElse _
               ((attr And FileAttributes.ReparsePoint) = FileAttributes.ReparsePoint AndAlso _
               _Dir.Substring(0, 2) = "c:") Then
                Return False
            End If

        Catch ex As UnauthorizedAccessException
            ' A folder whose ACL cannot be read counts as not accessible.
            Return False
        Catch ex As Exception
            ' After logging, control falls through to Return True, so the path is accepted.
            _LogOut(ex)
        Finally
            ' The identity holds a token handle, released on every way out.
            If _WkCur IsNot Nothing Then _WkCur.Dispose()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Follows a path's parts down from the root, opening each matching node so BeforeExpand builds
    ''' its children before the next part is matched, then selects the deepest match. A part with no
    ''' match is skipped, and the search stays at the last matched node, so "D:\a\missing" selects
    ''' "a".
    ''' </summary>
    Private Sub _SelectDir(ByVal _WkDir As String)
        ' ********** ディレクトリの選択 (Private) ***********************
        ' 引数 _WkDir           選択ディレクトリ(フルパス)

        Dim _Wk() As String                                 ' ワークストリング配列
        Dim _WkDirStr As String                             ' ワークディレクトリ・ノード(逐次)
        Dim _WkNode As TreeNode                             ' ワークノード
        Dim _EachNode As TreeNode                           ' １ノード

        Try
            ' 選択されていなければExit
            If _WkDir = "" Then Exit Sub

            ' ルートノード
            _WkNode = Me.Nodes(0)

            ' フルパスを分解
            _Wk = _WkDir.Split("\")

            ' 配列のループ
            For Each _WkDirStr In _Wk

                ' ディレクトリのとき
                If _WkDirStr <> "" AndAlso _WkDirStr.EndsWith(":") = False AndAlso _WkNode.Nodes.Count > 0 Then
                    For Each _EachNode In _WkNode.Nodes
                        If _EachNode.Text.ToLower = _WkDirStr.ToLower Then
                            _WkNode = _EachNode
                            _EachNode.Expand()
                            Exit For
                        End If
                    Next
                End If
            Next

            ' 選択
            _SelDir = _WkDir
            ' Setting SelectedNode raises AfterSelect, which raises _OzDirectoryChanged unless
            ' _NoChk is set.
            Me.SelectedNode = _WkNode
            Me.SelectedNode.EnsureVisible()

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps folder use counts. When the dictionary is empty, it loads Hist.txt from the
    ''' application folder in code page 932 (Shift_JIS). For a folder longer than three characters,
    ''' it raises that folder's count or adds it, keeps at most 20 entries by dropping the lowest,
    ''' re-sorts, and rewrites the whole file highest count first. "C:\" (three characters) is never
    ''' recorded, but "C:\a" is.
    ''' </summary>
    Private Sub _MakHist(ByVal _Folder As String)

        Dim _WkStr As String
        Dim _WkAry() As String
        Dim _StmInp As StreamReader
        Dim _StmOut As StreamWriter
        Dim _WkKvp As KeyValuePair(Of String, Integer)

        Try
            ' リスト取得
            If _DctHist.Count = 0 AndAlso File.Exists(My.Application.Info.DirectoryPath & "\Hist.txt") Then
                _DctHist.Clear()

                ' ファイルを読み込む
                _StmInp = New StreamReader(My.Application.Info.DirectoryPath & "\Hist.txt", System.Text.Encoding.GetEncoding(932))

                Using _StmInp
                    ' 読み込みながら分割する
                    Do While _StmInp.Peek() > -1
                        _WkStr = _StmInp.ReadLine
                        _WkAry = _WkStr.Split(New Char() {","c}, 2)
                        ' Each line is "count,path", split at the first comma only, so a path may
                        ' hold commas. A line without a comma, a count that is not a number, or a
                        ' repeated path throws, and the rest of the file is not loaded.
                        _DctHist.Add(_WkAry(1), CInt(_WkAry(0)))
                    Loop
                End Using 'ファイルを閉じる

                ' リストのソート
                _SortHist = _SortByValue(Of String, Integer)(_DctHist)

            End If

            ' リスト書き込み
            If _Folder <> "" AndAlso _Folder.Length > 3 Then

                ' ディレクトリを追加
                If _DctHist.ContainsKey(_Folder) Then
                    ' A folder already present has its count raised by one.
                    _DctHist.Item(_Folder) += 1
                Else
                    ' At 20 entries, the last one in descending order (index 19) is removed before
                    ' the new folder enters with count 1. Among equal counts, which one is removed
                    ' depends on the sort.
                    If _DctHist.Count = 20 Then
                        _SortHist = _SortByValue(Of String, Integer)(_DctHist)
                        _DctHist.Remove(_SortHist(19).Key)
                    End If
                    _DctHist.Add(_Folder, 1)
                End If

                ' リストのソート
                _SortHist = _SortByValue(Of String, Integer)(_DctHist)

                ' StreamWriterを指定してファイルを書き込む
                _StmOut = New StreamWriter(My.Application.Info.DirectoryPath & "\Hist.txt", False, System.Text.Encoding.GetEncoding(932))

                ' The file is overwritten (append False), with one "count,path" line per entry,
                ' which is the format the reader above expects.
                Using _StmOut
                    For Each _WkKvp In _SortHist
                        _StmOut.WriteLine(_WkKvp.Value.ToString & "," & _WkKvp.Key)
                    Next
                End Using 'ファイルを閉じる
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the dictionary's pairs into a new list and sorts it by value, highest first, using
    ''' _Hikaku; the dictionary itself is not changed.
    ''' </summary>
    Private Function _SortByValue(Of TKey, TValue As IComparable(Of TValue)) _
                                 (ByVal dict As Dictionary(Of TKey, TValue)) _
                                  As List(Of KeyValuePair(Of TKey, TValue))
        Dim listX As List(Of KeyValuePair(Of TKey, TValue))

        ' DictionaryからListを作成する
        listX = New List(Of KeyValuePair(Of TKey, TValue))(dict)

        '比較関数を渡してソートする
        listX.Sort(AddressOf _Hikaku)
        Return listX

    End Function

    ''' <summary>
    ''' Comparing the second value with the first reverses the order. For counts 5 and 2,
    ''' 2.CompareTo(5) is negative, so 5 comes first.
    ''' </summary>
    Private Function _Hikaku(Of TKey, TValue As IComparable(Of TValue)) _
                            (ByVal kvp1 As KeyValuePair(Of TKey, TValue), _
                             ByVal kvp2 As KeyValuePair(Of TKey, TValue)) As Integer
        ' 比較関数
        Return kvp2.Value.CompareTo(kvp1.Value)
    End Function


    '****** ノードイベント ******

    Private Sub Me_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles Me.NodeMouseClick
        ' マウスクリック

        ' 変数
        Dim _WkOut As OzDirectoryChangedEventArgs           ' イベントパラメータ

        ' The control is disabled while the click is handled, so further input does not reach it
        ' during the scan and expand; it is enabled again at the end. Only clicks inside the
        ' node's label bounds are acted on.
        Try
            ' 余計なイベントが実行されないように一時的に使用不能にする
            Me.Enabled = False

            ' クリック座標がノードの上ならイベント発行
            If e.Node.Bounds.Contains(New Point(e.X, e.Y)) Then

                ' クリックフラグをオフ
                _Sel = False

                ' クリックされたノードを選択ノードとする
                Me.SelectedNode = e.Node
                ' Clearing _Sel before selecting lets AfterSelect report back. A click on a
                ' different node raises AfterSelect, which sets _Sel and raises
                ' _OzDirectoryChanged, so _OzNodeClicked is skipped. A click on the node already
                ' selected raises no AfterSelect, so _OzNodeClicked is raised.
                Me.SelectedNode.EnsureVisible()

                ' マウスオーバーでイベント発行されていれば発行しない
                If _Sel = False Then

                    ' イベントのデータを拡張して作成
                    _WkOut = New OzDirectoryChangedEventArgs
                    _WkOut.SelectedDirectory = e.Node.FullPath
                    If _DctRedirect.ContainsKey(e.Node.FullPath) Then
                        _WkOut.DirectoryLink = True
                        ' "::" becomes "::\", and any resulting "::\\" is collapsed. For example,
                        ' "a.zip::docs" becomes "a.zip::\docs", and the archive root "a.zip::\"
                        ' stays "a.zip::\".
                        _WkOut.LinkDirectory = _DctRedirect.Item(e.Node.FullPath).Replace("::", "::\").Replace("::\\", "::\")
                    Else
                        _WkOut.DirectoryLink = False
                        _WkOut.LinkDirectory = ""
                    End If

                    ' ノードクリックイベント発行
                    RaiseEvent _OzNodeClicked(Me, _WkOut)
                End If

                ' ***** ディレクトリ階層の作成 *****

                ' 未展開フォルダーか
                _NoChk = True

                ' ディレクトリ階層の作成
                If e.Node.Nodes.Count = 0 AndAlso _ListMake.IndexOf(e.Node.FullPath) = -1 Then
                    ' _NoChk stays set during the build and expand so that selections made there
                    ' raise no events. A node with no children, not even a placeholder, that is
                    ' not yet in _ListMake is scanned here because it has nothing to expand.
                    _MakSubNode(e.Node)
                End If

                ' 展開、折り畳み
                If Not e.Node.IsExpanded Then
                    ' A click on an open node collapses it only when it was also the previous
                    ' click; the first click on an already open node just keeps it open.
                    e.Node.Expand()
                ElseIf e.Node.FullPath.ToLower = _PrvDir Then

                    ' ディレクトリの展開と折り畳み
                    e.Node.Collapse()
                End If

                _PrvDir = e.Node.FullPath.ToLower

                _NoChk = False
            End If

            ' 余計なイベントが実行されないようにしていた一時的に使用不能を解除
            Me.Enabled = True

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a node's children just before it opens, unless its full path is already in _ListMake.
    ''' This is where "_Dummy" placeholders are replaced, and where archive nodes, recorded in
    ''' _ListMake when created, are left alone.
    ''' </summary>
    Private Sub Me_BeforeExpand(ByVal sender As System.Object, ByVal e As TreeViewCancelEventArgs) Handles Me.BeforeExpand
        ' ノード展開イベント
        Try
            ' アプリケーションのライフタイム中かの判定
            If AppDomain.CurrentDomain.FriendlyName <> "DefaultDomain" AndAlso _ListMake.IndexOf(e.Node.FullPath) = -1 Then
                _MakSubNode(e.Node)
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises _OzDirectoryChanged for a selection, unless _NoChk is set or the node has no tag, as
    ''' with a "_Dummy" placeholder.
    ''' </summary>
    Private Sub Me_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterSelect
        ' ノード選択

        ' 変数
        Dim _WkOut As OzDirectoryChangedEventArgs           ' イベントパラメータ

        Try
            ' チェック無効またはディレクトリ階層未作成、処理無効ならExit
            If _NoChk = True OrElse e.Node.Tag Is Nothing Then Exit Sub

            ' クリックフラグをオン
            _Sel = True

            ' クリックされたノードを選択ノードとする
            e.Node.EnsureVisible()

            ' イベントのデータを拡張して作成
            _WkOut = New OzDirectoryChangedEventArgs
            _WkOut.SelectedDirectory = e.Node.FullPath
            If _DctRedirect.ContainsKey(e.Node.FullPath) Then
                _WkOut.DirectoryLink = True
                ' The same "::" to "::\" conversion as in the click handler.
                _WkOut.LinkDirectory = _DctRedirect.Item(e.Node.FullPath).Replace("::", "::\").Replace("::\\", "::\")
            Else
                _WkOut.DirectoryLink = False
                _WkOut.LinkDirectory = ""
            End If

            ' ディレクトリ変更イベント発行
            RaiseEvent _OzDirectoryChanged(Me, _WkOut)

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Every move restarts the hover wait. The timer starts again only when the pointer is over a
    ''' node's label or icon, hover is enabled, and the node has children or a placeholder.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        ' マウスムーブイベント
        Dim ht As TreeViewHitTestInfo

        Try
            ' マウスオーバーイベント関連

            'タイマーの起動しているとき停止する
            _Tim_Node.Stop()

            ' マウスのあるノードの取得
            ht = Me.HitTest(New Point(e.X, e.Y))

            ' ラベルかイメージのとき
            If ht.Location = TreeViewHitTestLocations.Label OrElse _
               ht.Location = TreeViewHitTestLocations.Image Then

                ' The node is kept even when the timer is not started; the tick checks again
                ' before acting.
                _HovNode = ht.Node

                ' ノードに子ノードがある
                If _EnbHvr = True AndAlso _HovNode.Nodes.Count > 0 Then

                    'タイマーを起動する
                    _Tim_Node.Start()
                End If
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub Me_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' マウスリーブイベント
        Try
            ' Leaving the control cancels any pending hover toggle.
            _Tim_Node.Stop()
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The tick fires once per rest: it stops itself, then toggles the hovered node. Resting longer
    ''' does not toggle again until the pointer moves.
    ''' </summary>
    Private Sub _Tim_Node_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _Tim_Node.Tick
        ' マウスオーバーイベント
        Try
            'タイマーを停止する
            _Tim_Node.Stop()

            ' 未チェックフォルダーはExit
            If _EnbHvr = False OrElse _HovNode Is Nothing Then Exit Sub

            ' ディレクトリの展開と折り畳み
            If _HovNode.IsExpanded = False Then
                _HovNode.Expand()
            Else
                _HovNode.Collapse()
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    '****** ドラッグイベント ******

    Private Sub Me_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' ドラッグに入った
        Try
            ' ファイル以外の場合不能
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                ' Only file-drop data is accepted, and it is shown as a copy.
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Takes the first dropped path, moves the tree to it through _OzSelectedDirectory, then raises
    ''' _OzDirectoryChanged with that path. For a dropped .lnk, LinkDirectory comes from
    ''' _DctRedirect, which has the key only if the shortcut's parent folder has been built;
    ''' otherwise the lookup throws, the error is logged, and no event is raised.
    ''' </summary>
    Private Sub Me_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' ドロップイベント

        ' 変数
        Dim _WkStr As String()                              ' ワークストリング
        Dim _EventData As OzDirectoryChangedEventArgs       ' イベントデータ

        Try
            ' ファイルを取り出す
            _WkStr = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

            ' 選択ディレクトリの設定
            _SelDir = _WkStr(0)

            ' 選択ドライブの確認
            _OzSelectedDirectory = _SelDir

            ' イベントのデータを拡張して作成
            _EventData = New OzDirectoryChangedEventArgs
            _EventData.SelectedDirectory = _SelDir

            If Path.GetExtension(_SelDir).ToLower = ".lnk" Then
                _EventData.DirectoryLink = True
                ' A shortcut node's key is its path with the file name in brackets, as _MakSubNode
                ' adds it: "C:\x\a.lnk" is found as "C:\x\[a.lnk]".
                _EventData.LinkDirectory = _DctRedirect(_SelDir.Insert(_SelDir.LastIndexOf("\") + 1, "[") & "]")
            Else
                _EventData.DirectoryLink = False
                _EventData.LinkDirectory = ""
            End If

            ' ドロップイベント発行
            RaiseEvent _OzDirectoryChanged(Me, _EventData)

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    '****** メニューイベント ******

    Private Sub _MI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' メニュー選択・履歴にフォルダーの追加

        ' 変数
        Dim _WkTsm As ToolStripMenuItem                     ' ワークトスメニュー
        Dim _WkTag As String

        Try
            ' クリックされたToolStripMenuItem
            _WkTsm = CType(sender, ToolStripMenuItem)

            ' 選択ディレクトリの一時記憶
            If CStr(_WkTsm.Tag) = "*" Then
                ' The item tagged "*" adds the selected node's full path to the history without
                ' changing the selection.
                _WkTag = SelectedNode.FullPath
                ' フォルダーの追加
                _MakHist(_WkTag)
            Else
                ' Any other item's Tag holds a history path; choosing it counts that path again
                ' and selects it in the tree, switching drive if needed.
                _WkTag = _WkTsm.Tag
                ' フォルダーの追加
                _MakHist(_WkTag)
                ' 選択ディレクトリにセット
                _OzSelectedDirectory = _WkTag
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the context menu every time it opens. A fixed first item tagged "*" adds the
    ''' current folder, followed by one item per history entry in descending count.
    ''' </summary>
    Private Sub _CMS_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _CMS.Opening
        ' メニューを開く前に

        ' 変数
        Dim _WkTsm As ToolStripMenuItem                     ' ワークトスメニュー
        Dim _WkKvp As KeyValuePair(Of String, Integer)      ' リスト

        Try
            ' CONMENUの構築
            _CMS.Items.Clear()

            '選択フォルダーを履歴に追加
            _WkTsm = New ToolStripMenuItem
            _WkTsm.Text = "- 選択ディレクトリを履歴に追加 -"
            _WkTsm.Tag = "*"
            AddHandler _WkTsm.Click, AddressOf _MI_Click
            _CMS.Items.Add(_WkTsm)

            ' 履歴のフォルダをリスト
            If _SortHist.Count > 0 Then
                For Each _WkKvp In _SortHist
                    _WkTsm = New ToolStripMenuItem
                    ' Items show only the last path part, so "C:\a\pics" and "D:\pics" both show
                    ' "pics"; the full path stays in Tag.
                    _WkTsm.Text = Path.GetFileName(_WkKvp.Key)
                    _WkTsm.Tag = _WkKvp.Key
                    AddHandler _WkTsm.Click, AddressOf _MI_Click
                    _CMS.Items.Add(_WkTsm)
                Next
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    '****** デバッグログ出力******

    Public Sub _LogOut(ByVal _OutEx As Exception)
        ' Debug.WriteLine is compiled only into builds with DEBUG defined, so in other builds
        ' exceptions passed here leave no trace, and every caller carries on after calling it.
        Debug.WriteLine(_OutEx.ToString)
    End Sub

End Class
