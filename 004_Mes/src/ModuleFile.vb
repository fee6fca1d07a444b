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
End Module
