''' <summary>
''' Event-argument holders that carry a selected drive, or a selected directory with a link flag and
''' link path, to handlers; every property simply stores and returns its backing field with no
''' checks, so unset strings stay Nothing and unset flags False.
''' </summary>
Public Class OzDriveChangedEventArgs
    Inherits System.EventArgs
    Private vDrv As String
Public Property SelectedDrive() As String
    Get
        Return vDrv
    End Get
    Set(ByVal value As String)
        vDrv = value
    End Set
End Property
End Class

Public Class OzDirectoryChangedEventArgs
    Inherits System.EventArgs
    Private vDir As String
    Private vLnkFlg As Boolean
    Private vLnk As String
Public Property SelectedDirectory() As String
    Get
        Return vDir
    End Get
    Set(ByVal value As String)
        vDir = value
    End Set
End Property
''' <summary>
''' This flag is stored independently of LinkDirectory, and nothing here keeps the two consistent.
''' </summary>
Public Property DirectoryLink() As Boolean
    Get
        Return vLnkFlg
    End Get
    Set(ByVal value As Boolean)
        vLnkFlg = value
    End Set
End Property
Public Property LinkDirectory() As String
    Get
        Return vLnk
    End Get
    Set(ByVal value As String)
        vLnk = value
    End Set
End Property
End Class
