' Stand-in for the Windows Script Host object model (the COM library IWshRuntimeLibrary), which
' has no COM to run on here. It holds only what OzDirTreeViewBase calls: WshShellClass.CreateShortcut
' reads the .lnk file in the Shell Link binary format, and IWshShortcut.TargetPath gives its
' target (LinkInfo's LocalBasePath followed by CommonPathSuffix), or "" when it names none. The
' target's backslashes become this system's separator, so that "C:\work" is found as C:/work
' (System.IO's Exists checks do not map backslashes under Mono, even with MONO_IOMAP=all).
Imports System.IO
Imports System.Text

Namespace Global.IWshRuntimeLibrary

    Public Interface WshShell
        Function CreateShortcut(ByVal PathLink As String) As Object
    End Interface

    Public Interface IWshShortcut
        ReadOnly Property TargetPath() As String
    End Interface

    Public Class WshShellClass
        Implements WshShell

        Public Function CreateShortcut(ByVal PathLink As String) As Object Implements WshShell.CreateShortcut
            Return New WshShortcut(PathLink)
        End Function
    End Class

    Friend Class WshShortcut
        Implements IWshShortcut

        Private _Target As String = ""

        Public Sub New(ByVal PathLink As String)
            If File.Exists(PathLink) Then
                _Target = _ReadTarget(File.ReadAllBytes(PathLink)).Replace("\"c, Path.DirectorySeparatorChar)
            End If
        End Sub

        Public ReadOnly Property TargetPath() As String Implements IWshShortcut.TargetPath
            Get
                Return _Target
            End Get
        End Property

        Private Shared Function _ReadTarget(ByVal _Lnk As Byte()) As String
            ' ShellLinkHeader: HeaderSize 0x4C, LinkFlags at offset 20
            If _Lnk.Length < &H4C OrElse BitConverter.ToInt32(_Lnk, 0) <> &H4C Then Return ""
            Dim _Flags As Integer = BitConverter.ToInt32(_Lnk, 20)
            Dim _Pos As Integer = &H4C

            ' HasLinkTargetIDList: skip IDListSize and the list
            If (_Flags And &H1) <> 0 Then _Pos += 2 + BitConverter.ToUInt16(_Lnk, _Pos)

            ' HasLinkInfo, with VolumeIDAndLocalBasePath set in LinkInfoFlags
            If (_Flags And &H2) = 0 OrElse (BitConverter.ToInt32(_Lnk, _Pos + 8) And &H1) = 0 Then Return ""
            Dim _HdrSize As Integer = BitConverter.ToInt32(_Lnk, _Pos + 4)

            ' The Unicode offsets follow in a header of 0x24 bytes or more.
            If _HdrSize >= &H24 Then
                Return _ReadString(_Lnk, _Pos + BitConverter.ToInt32(_Lnk, _Pos + 28), Encoding.Unicode) & _
                       _ReadString(_Lnk, _Pos + BitConverter.ToInt32(_Lnk, _Pos + 32), Encoding.Unicode)
            End If
            Return _ReadString(_Lnk, _Pos + BitConverter.ToInt32(_Lnk, _Pos + 16), Encoding.Default) & _
                   _ReadString(_Lnk, _Pos + BitConverter.ToInt32(_Lnk, _Pos + 24), Encoding.Default)
        End Function

        Private Shared Function _ReadString(ByVal _Lnk As Byte(), ByVal _Start As Integer, ByVal _Enc As Encoding) As String
            ' A NULL-terminated string of one- or two-byte characters
            Dim _Width As Integer = If(_Enc Is Encoding.Unicode, 2, 1)
            Dim _End As Integer = _Start
            Do While _Lnk(_End) <> 0 OrElse (_Width = 2 AndAlso _Lnk(_End + 1) <> 0)
                _End += _Width
            Loop
            Return _Enc.GetString(_Lnk, _Start, _End - _Start)
        End Function
    End Class

End Namespace
