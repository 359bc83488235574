Partial Public Class OzDirTreeView
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer
    Friend WithEvents _FLP As System.Windows.Forms.FlowLayoutPanel       'フローレイアウトパネル
    Friend WithEvents _B_A As System.Windows.Forms.CheckBox
    Friend WithEvents _B_B As System.Windows.Forms.CheckBox
    Friend WithEvents _B_C As System.Windows.Forms.CheckBox
    Friend WithEvents _B_D As System.Windows.Forms.CheckBox
    Friend WithEvents _B_E As System.Windows.Forms.CheckBox
    Friend WithEvents _B_F As System.Windows.Forms.CheckBox
    Friend WithEvents _B_G As System.Windows.Forms.CheckBox
    Friend WithEvents _B_H As System.Windows.Forms.CheckBox
    Friend WithEvents _B_I As System.Windows.Forms.CheckBox
    Friend WithEvents _B_J As System.Windows.Forms.CheckBox
    Friend WithEvents _B_K As System.Windows.Forms.CheckBox
    Friend WithEvents _B_L As System.Windows.Forms.CheckBox
    Friend WithEvents _B_M As System.Windows.Forms.CheckBox
    Friend WithEvents _B_N As System.Windows.Forms.CheckBox
    Friend WithEvents _B_O As System.Windows.Forms.CheckBox
    Friend WithEvents _B_P As System.Windows.Forms.CheckBox
    Friend WithEvents _B_Q As System.Windows.Forms.CheckBox
    Friend WithEvents _B_R As System.Windows.Forms.CheckBox
    Friend WithEvents _B_S As System.Windows.Forms.CheckBox
    Friend WithEvents _B_T As System.Windows.Forms.CheckBox
    Friend WithEvents _B_U As System.Windows.Forms.CheckBox
    Friend WithEvents _B_V As System.Windows.Forms.CheckBox
    Friend WithEvents _B_W As System.Windows.Forms.CheckBox
    Friend WithEvents _B_X As System.Windows.Forms.CheckBox
    Friend WithEvents _B_Y As System.Windows.Forms.CheckBox
    Friend WithEvents _B_Z As System.Windows.Forms.CheckBox
    Friend WithEvents _TV As OzDirTreeViewBase        'ディレクトリ木
    Friend WithEvents _Tim_Hov As System.Windows.Forms.Timer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me._Tim_Hov = New System.Windows.Forms.Timer(Me.components)
        Me._FLP = New System.Windows.Forms.FlowLayoutPanel
        Me._B_A = New System.Windows.Forms.CheckBox
        Me._B_B = New System.Windows.Forms.CheckBox
        Me._B_C = New System.Windows.Forms.CheckBox
        Me._B_D = New System.Windows.Forms.CheckBox
        Me._B_E = New System.Windows.Forms.CheckBox
        Me._B_F = New System.Windows.Forms.CheckBox
        Me._B_G = New System.Windows.Forms.CheckBox
        Me._B_H = New System.Windows.Forms.CheckBox
        Me._B_I = New System.Windows.Forms.CheckBox
        Me._B_J = New System.Windows.Forms.CheckBox
        Me._B_K = New System.Windows.Forms.CheckBox
        Me._B_L = New System.Windows.Forms.CheckBox
        Me._B_M = New System.Windows.Forms.CheckBox
        Me._B_N = New System.Windows.Forms.CheckBox
        Me._B_O = New System.Windows.Forms.CheckBox
        Me._B_P = New System.Windows.Forms.CheckBox
        Me._B_Q = New System.Windows.Forms.CheckBox
        Me._B_R = New System.Windows.Forms.CheckBox
        Me._B_S = New System.Windows.Forms.CheckBox
        Me._B_T = New System.Windows.Forms.CheckBox
        Me._B_U = New System.Windows.Forms.CheckBox
        Me._B_V = New System.Windows.Forms.CheckBox
        Me._B_W = New System.Windows.Forms.CheckBox
        Me._B_X = New System.Windows.Forms.CheckBox
        Me._B_Y = New System.Windows.Forms.CheckBox
        Me._B_Z = New System.Windows.Forms.CheckBox
        Me._TV = New OzDirTV.OzDirTreeViewBase
        Me._FLP.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Tim_Hov
        '
        Me._Tim_Hov.Interval = 1000
        '
        '_FLP
        '
        Me._FLP.AutoScroll = True
        Me._FLP.BackColor = System.Drawing.Color.White
        Me._FLP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._FLP.Controls.Add(Me._B_A)
        Me._FLP.Controls.Add(Me._B_B)
        Me._FLP.Controls.Add(Me._B_C)
        Me._FLP.Controls.Add(Me._B_D)
        Me._FLP.Controls.Add(Me._B_E)
        Me._FLP.Controls.Add(Me._B_F)
        Me._FLP.Controls.Add(Me._B_G)
        Me._FLP.Controls.Add(Me._B_H)
        Me._FLP.Controls.Add(Me._B_I)
        Me._FLP.Controls.Add(Me._B_J)
        Me._FLP.Controls.Add(Me._B_K)
        Me._FLP.Controls.Add(Me._B_L)
        Me._FLP.Controls.Add(Me._B_M)
        Me._FLP.Controls.Add(Me._B_N)
        Me._FLP.Controls.Add(Me._B_O)
        Me._FLP.Controls.Add(Me._B_P)
        Me._FLP.Controls.Add(Me._B_Q)
        Me._FLP.Controls.Add(Me._B_R)
        Me._FLP.Controls.Add(Me._B_S)
        Me._FLP.Controls.Add(Me._B_T)
        Me._FLP.Controls.Add(Me._B_U)
        Me._FLP.Controls.Add(Me._B_V)
        Me._FLP.Controls.Add(Me._B_W)
        Me._FLP.Controls.Add(Me._B_X)
        Me._FLP.Controls.Add(Me._B_Y)
        Me._FLP.Controls.Add(Me._B_Z)
        Me._FLP.Dock = System.Windows.Forms.DockStyle.Top
        Me._FLP.Location = New System.Drawing.Point(0, 0)
        Me._FLP.Margin = New System.Windows.Forms.Padding(0)
        Me._FLP.Name = "_FLP"
        Me._FLP.Size = New System.Drawing.Size(534, 38)
        Me._FLP.TabIndex = 3
        Me._FLP.WrapContents = False
        '
        '_B_A
        '
        Me._B_A.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_A.BackColor = System.Drawing.SystemColors.Control
        Me._B_A.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_A.ForeColor = System.Drawing.Color.Blue
        Me._B_A.Location = New System.Drawing.Point(0, 0)
        Me._B_A.Margin = New System.Windows.Forms.Padding(0)
        Me._B_A.Name = "_B_A"
        Me._B_A.Size = New System.Drawing.Size(20, 20)
        Me._B_A.TabIndex = 0
        Me._B_A.Text = "A"
        Me._B_A.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_A.UseVisualStyleBackColor = False
        Me._B_A.Visible = False
        '
        '_B_B
        '
        Me._B_B.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_B.BackColor = System.Drawing.SystemColors.Control
        Me._B_B.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_B.ForeColor = System.Drawing.Color.Blue
        Me._B_B.Location = New System.Drawing.Point(20, 0)
        Me._B_B.Margin = New System.Windows.Forms.Padding(0)
        Me._B_B.Name = "_B_B"
        Me._B_B.Size = New System.Drawing.Size(20, 20)
        Me._B_B.TabIndex = 1
        Me._B_B.Text = "B"
        Me._B_B.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_B.UseVisualStyleBackColor = False
        Me._B_B.Visible = False
        '
        '_B_C
        '
        Me._B_C.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_C.BackColor = System.Drawing.SystemColors.Control
        Me._B_C.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_C.ForeColor = System.Drawing.Color.Blue
        Me._B_C.Location = New System.Drawing.Point(40, 0)
        Me._B_C.Margin = New System.Windows.Forms.Padding(0)
        Me._B_C.Name = "_B_C"
        Me._B_C.Size = New System.Drawing.Size(20, 20)
        Me._B_C.TabIndex = 2
        Me._B_C.Text = "C"
        Me._B_C.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_C.UseVisualStyleBackColor = False
        Me._B_C.Visible = False
        '
        '_B_D
        '
        Me._B_D.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_D.BackColor = System.Drawing.SystemColors.Control
        Me._B_D.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_D.ForeColor = System.Drawing.Color.Blue
        Me._B_D.Location = New System.Drawing.Point(60, 0)
        Me._B_D.Margin = New System.Windows.Forms.Padding(0)
        Me._B_D.Name = "_B_D"
        Me._B_D.Size = New System.Drawing.Size(20, 20)
        Me._B_D.TabIndex = 3
        Me._B_D.Text = "D"
        Me._B_D.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_D.UseVisualStyleBackColor = False
        Me._B_D.Visible = False
        '
        '_B_E
        '
        Me._B_E.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_E.BackColor = System.Drawing.SystemColors.Control
        Me._B_E.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_E.ForeColor = System.Drawing.Color.Blue
        Me._B_E.Location = New System.Drawing.Point(80, 0)
        Me._B_E.Margin = New System.Windows.Forms.Padding(0)
        Me._B_E.Name = "_B_E"
        Me._B_E.Size = New System.Drawing.Size(20, 20)
        Me._B_E.TabIndex = 4
        Me._B_E.Text = "E"
        Me._B_E.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_E.UseVisualStyleBackColor = False
        Me._B_E.Visible = False
        '
        '_B_F
        '
        Me._B_F.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_F.BackColor = System.Drawing.SystemColors.Control
        Me._B_F.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_F.ForeColor = System.Drawing.Color.Blue
        Me._B_F.Location = New System.Drawing.Point(100, 0)
        Me._B_F.Margin = New System.Windows.Forms.Padding(0)
        Me._B_F.Name = "_B_F"
        Me._B_F.Size = New System.Drawing.Size(20, 20)
        Me._B_F.TabIndex = 5
        Me._B_F.Text = "F"
        Me._B_F.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_F.UseVisualStyleBackColor = False
        Me._B_F.Visible = False
        '
        '_B_G
        '
        Me._B_G.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_G.BackColor = System.Drawing.SystemColors.Control
        Me._B_G.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_G.ForeColor = System.Drawing.Color.Blue
        Me._B_G.Location = New System.Drawing.Point(120, 0)
        Me._B_G.Margin = New System.Windows.Forms.Padding(0)
        Me._B_G.Name = "_B_G"
        Me._B_G.Size = New System.Drawing.Size(20, 20)
        Me._B_G.TabIndex = 6
        Me._B_G.Text = "G"
        Me._B_G.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_G.UseVisualStyleBackColor = False
        Me._B_G.Visible = False
        '
        '_B_H
        '
        Me._B_H.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_H.BackColor = System.Drawing.SystemColors.Control
        Me._B_H.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_H.ForeColor = System.Drawing.Color.Blue
        Me._B_H.Location = New System.Drawing.Point(140, 0)
        Me._B_H.Margin = New System.Windows.Forms.Padding(0)
        Me._B_H.Name = "_B_H"
        Me._B_H.Size = New System.Drawing.Size(20, 20)
        Me._B_H.TabIndex = 7
        Me._B_H.Text = "H"
        Me._B_H.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_H.UseVisualStyleBackColor = False
        Me._B_H.Visible = False
        '
        '_B_I
        '
        Me._B_I.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_I.BackColor = System.Drawing.SystemColors.Control
        Me._B_I.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_I.ForeColor = System.Drawing.Color.Blue
        Me._B_I.Location = New System.Drawing.Point(160, 0)
        Me._B_I.Margin = New System.Windows.Forms.Padding(0)
        Me._B_I.Name = "_B_I"
        Me._B_I.Size = New System.Drawing.Size(20, 20)
        Me._B_I.TabIndex = 8
        Me._B_I.Text = "I"
        Me._B_I.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_I.UseVisualStyleBackColor = False
        Me._B_I.Visible = False
        '
        '_B_J
        '
        Me._B_J.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_J.BackColor = System.Drawing.SystemColors.Control
        Me._B_J.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_J.ForeColor = System.Drawing.Color.Blue
        Me._B_J.Location = New System.Drawing.Point(180, 0)
        Me._B_J.Margin = New System.Windows.Forms.Padding(0)
        Me._B_J.Name = "_B_J"
        Me._B_J.Size = New System.Drawing.Size(20, 20)
        Me._B_J.TabIndex = 9
        Me._B_J.Text = "J"
        Me._B_J.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_J.UseVisualStyleBackColor = False
        Me._B_J.Visible = False
        '
        '_B_K
        '
        Me._B_K.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_K.BackColor = System.Drawing.SystemColors.Control
        Me._B_K.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_K.ForeColor = System.Drawing.Color.Blue
        Me._B_K.Location = New System.Drawing.Point(200, 0)
        Me._B_K.Margin = New System.Windows.Forms.Padding(0)
        Me._B_K.Name = "_B_K"
        Me._B_K.Size = New System.Drawing.Size(20, 20)
        Me._B_K.TabIndex = 10
        Me._B_K.Text = "K"
        Me._B_K.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_K.UseVisualStyleBackColor = False
        Me._B_K.Visible = False
        '
        '_B_L
        '
        Me._B_L.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_L.BackColor = System.Drawing.SystemColors.Control
        Me._B_L.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_L.ForeColor = System.Drawing.Color.Blue
        Me._B_L.Location = New System.Drawing.Point(220, 0)
        Me._B_L.Margin = New System.Windows.Forms.Padding(0)
        Me._B_L.Name = "_B_L"
        Me._B_L.Size = New System.Drawing.Size(20, 20)
        Me._B_L.TabIndex = 11
        Me._B_L.Text = "L"
        Me._B_L.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_L.UseVisualStyleBackColor = False
        Me._B_L.Visible = False
        '
        '_B_M
        '
        Me._B_M.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_M.BackColor = System.Drawing.SystemColors.Control
        Me._B_M.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_M.ForeColor = System.Drawing.Color.Blue
        Me._B_M.Location = New System.Drawing.Point(240, 0)
        Me._B_M.Margin = New System.Windows.Forms.Padding(0)
        Me._B_M.Name = "_B_M"
        Me._B_M.Size = New System.Drawing.Size(20, 20)
        Me._B_M.TabIndex = 12
        Me._B_M.Text = "M"
        Me._B_M.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_M.UseVisualStyleBackColor = False
        Me._B_M.Visible = False
        '
        '_B_N
        '
        Me._B_N.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_N.BackColor = System.Drawing.SystemColors.Control
        Me._B_N.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_N.ForeColor = System.Drawing.Color.Blue
        Me._B_N.Location = New System.Drawing.Point(260, 0)
        Me._B_N.Margin = New System.Windows.Forms.Padding(0)
        Me._B_N.Name = "_B_N"
        Me._B_N.Size = New System.Drawing.Size(20, 20)
        Me._B_N.TabIndex = 13
        Me._B_N.Text = "N"
        Me._B_N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_N.UseVisualStyleBackColor = False
        Me._B_N.Visible = False
        '
        '_B_O
        '
        Me._B_O.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_O.BackColor = System.Drawing.SystemColors.Control
        Me._B_O.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_O.ForeColor = System.Drawing.Color.Blue
        Me._B_O.Location = New System.Drawing.Point(280, 0)
        Me._B_O.Margin = New System.Windows.Forms.Padding(0)
        Me._B_O.Name = "_B_O"
        Me._B_O.Size = New System.Drawing.Size(20, 20)
        Me._B_O.TabIndex = 14
        Me._B_O.Text = "O"
        Me._B_O.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_O.UseVisualStyleBackColor = False
        Me._B_O.Visible = False
        '
        '_B_P
        '
        Me._B_P.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_P.BackColor = System.Drawing.SystemColors.Control
        Me._B_P.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_P.ForeColor = System.Drawing.Color.Blue
        Me._B_P.Location = New System.Drawing.Point(300, 0)
        Me._B_P.Margin = New System.Windows.Forms.Padding(0)
        Me._B_P.Name = "_B_P"
        Me._B_P.Size = New System.Drawing.Size(20, 20)
        Me._B_P.TabIndex = 15
        Me._B_P.Text = "P"
        Me._B_P.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_P.UseVisualStyleBackColor = False
        Me._B_P.Visible = False
        '
        '_B_Q
        '
        Me._B_Q.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_Q.BackColor = System.Drawing.SystemColors.Control
        Me._B_Q.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_Q.ForeColor = System.Drawing.Color.Blue
        Me._B_Q.Location = New System.Drawing.Point(320, 0)
        Me._B_Q.Margin = New System.Windows.Forms.Padding(0)
        Me._B_Q.Name = "_B_Q"
        Me._B_Q.Size = New System.Drawing.Size(20, 20)
        Me._B_Q.TabIndex = 16
        Me._B_Q.Text = "Q"
        Me._B_Q.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_Q.UseVisualStyleBackColor = False
        Me._B_Q.Visible = False
        '
        '_B_R
        '
        Me._B_R.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_R.BackColor = System.Drawing.SystemColors.Control
        Me._B_R.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_R.ForeColor = System.Drawing.Color.Blue
        Me._B_R.Location = New System.Drawing.Point(340, 0)
        Me._B_R.Margin = New System.Windows.Forms.Padding(0)
        Me._B_R.Name = "_B_R"
        Me._B_R.Size = New System.Drawing.Size(20, 20)
        Me._B_R.TabIndex = 17
        Me._B_R.Text = "R"
        Me._B_R.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_R.UseVisualStyleBackColor = False
        Me._B_R.Visible = False
        '
        '_B_S
        '
        Me._B_S.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_S.BackColor = System.Drawing.SystemColors.Control
        Me._B_S.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_S.ForeColor = System.Drawing.Color.Blue
        Me._B_S.Location = New System.Drawing.Point(360, 0)
        Me._B_S.Margin = New System.Windows.Forms.Padding(0)
        Me._B_S.Name = "_B_S"
        Me._B_S.Size = New System.Drawing.Size(20, 20)
        Me._B_S.TabIndex = 18
        Me._B_S.Text = "S"
        Me._B_S.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_S.UseVisualStyleBackColor = False
        Me._B_S.Visible = False
        '
        '_B_T
        '
        Me._B_T.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_T.BackColor = System.Drawing.SystemColors.Control
        Me._B_T.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_T.ForeColor = System.Drawing.Color.Blue
        Me._B_T.Location = New System.Drawing.Point(380, 0)
        Me._B_T.Margin = New System.Windows.Forms.Padding(0)
        Me._B_T.Name = "_B_T"
        Me._B_T.Size = New System.Drawing.Size(20, 20)
        Me._B_T.TabIndex = 19
        Me._B_T.Text = "T"
        Me._B_T.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_T.UseVisualStyleBackColor = False
        Me._B_T.Visible = False
        '
        '_B_U
        '
        Me._B_U.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_U.BackColor = System.Drawing.SystemColors.Control
        Me._B_U.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_U.ForeColor = System.Drawing.Color.Blue
        Me._B_U.Location = New System.Drawing.Point(400, 0)
        Me._B_U.Margin = New System.Windows.Forms.Padding(0)
        Me._B_U.Name = "_B_U"
        Me._B_U.Size = New System.Drawing.Size(20, 20)
        Me._B_U.TabIndex = 20
        Me._B_U.Text = "U"
        Me._B_U.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_U.UseVisualStyleBackColor = False
        Me._B_U.Visible = False
        '
        '_B_V
        '
        Me._B_V.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_V.BackColor = System.Drawing.SystemColors.Control
        Me._B_V.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_V.ForeColor = System.Drawing.Color.Blue
        Me._B_V.Location = New System.Drawing.Point(420, 0)
        Me._B_V.Margin = New System.Windows.Forms.Padding(0)
        Me._B_V.Name = "_B_V"
        Me._B_V.Size = New System.Drawing.Size(20, 20)
        Me._B_V.TabIndex = 21
        Me._B_V.Text = "V"
        Me._B_V.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_V.UseVisualStyleBackColor = False
        Me._B_V.Visible = False
        '
        '_B_W
        '
        Me._B_W.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_W.BackColor = System.Drawing.SystemColors.Control
        Me._B_W.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_W.ForeColor = System.Drawing.Color.Blue
        Me._B_W.Location = New System.Drawing.Point(440, 0)
        Me._B_W.Margin = New System.Windows.Forms.Padding(0)
        Me._B_W.Name = "_B_W"
        Me._B_W.Size = New System.Drawing.Size(20, 20)
        Me._B_W.TabIndex = 22
        Me._B_W.Text = "W"
        Me._B_W.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_W.UseVisualStyleBackColor = False
        Me._B_W.Visible = False
        '
        '_B_X
        '
        Me._B_X.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_X.BackColor = System.Drawing.SystemColors.Control
        Me._B_X.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_X.ForeColor = System.Drawing.Color.Blue
        Me._B_X.Location = New System.Drawing.Point(460, 0)
        Me._B_X.Margin = New System.Windows.Forms.Padding(0)
        Me._B_X.Name = "_B_X"
        Me._B_X.Size = New System.Drawing.Size(20, 20)
        Me._B_X.TabIndex = 23
        Me._B_X.Text = "X"
        Me._B_X.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_X.UseVisualStyleBackColor = False
        Me._B_X.Visible = False
        '
        '_B_Y
        '
        Me._B_Y.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_Y.BackColor = System.Drawing.SystemColors.Control
        Me._B_Y.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_Y.ForeColor = System.Drawing.Color.Blue
        Me._B_Y.Location = New System.Drawing.Point(480, 0)
        Me._B_Y.Margin = New System.Windows.Forms.Padding(0)
        Me._B_Y.Name = "_B_Y"
        Me._B_Y.Size = New System.Drawing.Size(20, 20)
        Me._B_Y.TabIndex = 24
        Me._B_Y.Text = "Y"
        Me._B_Y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_Y.UseVisualStyleBackColor = False
        Me._B_Y.Visible = False
        '
        '_B_Z
        '
        Me._B_Z.Appearance = System.Windows.Forms.Appearance.Button
        Me._B_Z.BackColor = System.Drawing.SystemColors.Control
        Me._B_Z.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_Z.ForeColor = System.Drawing.Color.Blue
        Me._B_Z.Location = New System.Drawing.Point(500, 0)
        Me._B_Z.Margin = New System.Windows.Forms.Padding(0)
        Me._B_Z.Name = "_B_Z"
        Me._B_Z.Size = New System.Drawing.Size(20, 20)
        Me._B_Z.TabIndex = 25
        Me._B_Z.Text = "Z"
        Me._B_Z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._B_Z.UseVisualStyleBackColor = False
        Me._B_Z.Visible = False
        '
        '_TV
        '
        Me._TV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._TV._OzEnableHover = False
        Me._TV._OzEnableThumb = False
        Me._TV._OzEnableZip = False
        Me._TV._OzSelectedDirectory = ""
        Me._TV._OzSelectedDrive = ""
        Me._TV.AllowDrop = True
        Me._TV.BackColor = System.Drawing.Color.White
        Me._TV.Dock = System.Windows.Forms.DockStyle.Fill
        Me._TV.HideSelection = False
        Me._TV.ImageIndex = 0
        Me._TV.Location = New System.Drawing.Point(0, 38)
        Me._TV.Name = "_TV"
        Me._TV.SelectedImageIndex = 0
        Me._TV.ShowNodeToolTips = True
        Me._TV.Size = New System.Drawing.Size(534, 366)
        Me._TV.TabIndex = 4
        '
        'OzDirTreeView
        '
        Me.Controls.Add(Me._TV)
        Me.Controls.Add(Me._FLP)
        Me.Name = "OzDirTreeView"
        Me.Size = New System.Drawing.Size(534, 404)
        Me._FLP.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
