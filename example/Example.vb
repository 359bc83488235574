' The library's one short example: a form filled by one OzDirTreeView, which goes to the folder
' given as the first argument and writes each of its events to standard output.
Module Example

    <STAThread()> _
    Sub Main(ByVal args As String())
        Dim _Frm As New Form
        Dim _DTV As New OzDirTV.OzDirTreeView

        _DTV.Dock = DockStyle.Fill
        _DTV.OzEnableZip = True
        _DTV.OzEnableHover = True
        AddHandler _DTV.OzDriveChanged, Sub(s, e) Console.WriteLine("OzDriveChanged " & e.SelectedDrive)
        AddHandler _DTV.OzDirectoryChanged, Sub(s, e) _Write("OzDirectoryChanged", e)
        AddHandler _DTV.OzNodeClicked, Sub(s, e) _Write("OzNodeClicked", e)
        _Frm.Controls.Add(_DTV)
        If args.Length > 0 Then _DTV.OzSelectedDirectory = args(0)
        Application.Run(_Frm)
    End Sub

    Private Sub _Write(ByVal _Name As String, ByVal e As OzDirTV.OzDirectoryChangedEventArgs)
        Console.WriteLine(_Name & " " & e.SelectedDirectory & " " & e.DirectoryLink & " " & e.LinkDirectory)
    End Sub

End Module
