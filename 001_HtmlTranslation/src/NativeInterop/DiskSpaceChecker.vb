Namespace NativeInterop
    ''' <summary>
    ''' Windows functions for the console of a command-line run, the list view header, the file
    ''' icons and the free disk space.
    ''' </summary>
    Public Class DiskSpaceChecker
        Public Declare Function AttachConsole Lib "kernel32" (ByVal processId As Integer) As Boolean
        Public Declare Function GetConsoleHandle Lib "kernel32" Alias "GetConsoleWindow" () As IntPtr
        Public Declare Function AllocateConsole Lib "kernel32" Alias "AllocConsole" () As Boolean
        Public Declare Function FreeConsole Lib "kernel32" () As Boolean
        Public Declare Auto Function SendMessage Lib "user32" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
        Public Declare Auto Function SendMessage Lib "user32" (ByVal hWnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As UtilityClasses.ImageHandler.LVCOLUMN) As IntPtr
        ''' <summary>
        ''' SHGetFileInfo; flags 257 (SHGFI_ICON Or SHGFI_SMALLICON) fill the small icon into
        ''' info.Handle.
        ''' </summary>
        Public Declare Auto Function SHGetFileInfo Lib "shell32" (ByVal path As String, ByVal fileAttributes As Integer, ByRef info As Globals.NativeFileData, ByVal infoSize As Integer, ByVal flags As Integer) As IntPtr
        ''' <summary>
        ''' GetDiskFreeSpaceEx: the bytes free for the user, the size and the bytes free of the
        ''' disk holding the folder.
        ''' </summary>
        Public Declare Auto Function GetAvailableSpace Lib "kernel32" Alias "GetDiskFreeSpaceEx" (ByVal root As String, ByRef freeBytesAvailable As ULong, ByRef totalBytes As ULong, ByRef totalFreeBytes As ULong) As Boolean
    End Class
End Namespace
