Partial Class OzDirTreeViewBase

    Private components As System.ComponentModel.IContainer    ' 必要なデザイナ変数です。
    Private WithEvents _Tim_Node As New Timer                 ' ノードタイマー
    Private WithEvents _CMS As New ContextMenuStrip           ' コンテキストメニュー

    Private Sub InitializeComponent()
        ' ******** 表示イベント初期処理 **********************************
        Try
            'コンポーネントコンテナの生成
            components = New System.ComponentModel.Container()

            ' メニュー生成
            _CMS = New System.Windows.Forms.ContextMenuStrip(components)

            ' コントロールの設定
            Me.ShowNodeToolTips = True
            Me.ImageList = _IL
            Me.HideSelection = False
            Me.AllowDrop = True
            Me.ContextMenuStrip = _CMS

            ' 透過表示
            Me.SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, True)
            Me.BackColor = System.Drawing.Color.Transparent

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

End Class
