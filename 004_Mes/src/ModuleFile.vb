Option Explicit On
Option Strict On

Module ModuleFile
    Friend Const gcAppVersion = "V3.2.09.26"        '版本号
    ''' <summary>
    ''' Index into gFileTypeName, so only 0 or 1 is valid.
    ''' </summary>
    Friend gFileTypeNo As Integer
    Friend gFileTypeName() As String = {"镜像", "文件"}
    Friend gFileExtName As String = ".img"

    ''' <summary>
    ''' Sizes in bytes of the drive that holds disk: its total, the part in use and what is free.
    ''' </summary>
    Friend Sub GetDiskFreeSpace(ByVal disk As String, ByRef total As Long, ByRef used As Long, ByRef free As Long)
        Dim drive As New IO.DriveInfo(IO.Path.GetPathRoot(IO.Path.GetFullPath(disk)))
        total = drive.TotalSize
        free = drive.AvailableFreeSpace
        used = total - drive.TotalFreeSpace
    End Sub
End Module
