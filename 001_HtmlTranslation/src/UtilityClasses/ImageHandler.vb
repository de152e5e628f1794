Imports System.Runtime.InteropServices

Namespace UtilityClasses
''' <summary>
''' Win32 list view and header constants, plus builders for the LVCOLUMN used to show or clear a
''' sort arrow in a column header.
''' </summary>
Public Module ImageHandler
    Public Const TRANSFER_INFO As Integer = 0
    Public Const ERROR_IN_TRANSFER As Integer = 3
    Public Const TRANSFER_FROM_DEST_TO_SOURCE As Integer = 1
    Public Const TRANSFER_FROM_SRC_TO_DEST As Integer = 2

    Public Const LVM_GETHEADER As Integer = &H101F
    Public Const HDM_SETIMAGELIST As Integer = &H1208 'Message to set the imagelist
    Public Const LVM_SETCOLUMN As Integer = &H1000 + 26
    Public Const LVCF_FMT As Integer = &H1         'LVCOLUMN fmt member is valid
    Public Const LVCF_IMAGE As Integer = &H10       'LVCOLUMN iImage member is valid
    Public Const LVCFMT_IMAGE As Integer = &H800 ' 1 << 11 'Column contains an image
    Public Const LVCFMT_BITMAP_ON_RIGHT As Integer = &H1000 ' 1 << 12 ' Bitmap is to be displayed on the right (applicable only if the column does NOT have LVCFT_IMAGE flag set).
    Public Const LVM_LEFT As Integer = &H0 ' Image is to be displayed on the Left side of the label in the Column Header
    Public Const LVM_RIGHT As Integer = &H1 ' Image is to be displayed on the Right side of the label in the Column Header
    Public Const LVM_STRING As Integer = &H4000 ' Specifies that the iImage member points to a string.

    ''' <summary>
    ''' The sort arrows, as indexes of the header images: the first two images of the list's
    ''' image list, which SetColumnIcon gives the header.
    ''' </summary>
    Public Enum ArrowType
        UpArrow = 0
        DownArrow = 1
    End Enum

    ''' <summary>
    ''' The field order must match the native LVCOLUMN, because SendMessage passes the structure's
    ''' address.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8, CharSet:=CharSet.Auto)> _
    Public Structure LVCOLUMN
        Public mask As Integer                              ' Valid members. 
        Public fmt As Integer                               ' Format to which to change header. 
        Public cx As Integer                                ' Column width (optional)
        Public pszText As IntPtr                             ' Buffer or pointer to new text.
        Public cchTextMax As Integer                        ' Size of pszText. 
        Public iSubItem As Integer                          ' The cols subitem. 
        Public iImage As Integer                            'Index of the image
        Public iOrder As Integer                            'Displayed Order of the Column
    End Structure
    ''' <summary>
    ''' The Integer overload is for plain messages. The ByRef overload makes the marshaller pass a
    ''' pointer to an LVCOLUMN.
    ''' </summary>
    <DllImport("User32.dll", CharSet:=CharSet.Auto)> _
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
    End Function
    <DllImport("user32", CharSet:=CharSet.Auto)> _
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As LVCOLUMN) As IntPtr
    End Function

    ''' <summary>
    ''' Builds a column format that shows image ImageIndex from the header image list beside the
    ''' label.
    ''' </summary>
    Public Function AssignSortIcon(ByVal ImageIndex As Integer, Optional ByVal column As Integer = 0) As LVCOLUMN
        Dim col As New LVCOLUMN

        ' Only fmt and iImage are in the mask, so the list view ignores the zeroed width, text and
        ' order fields below.
        col.mask = LVCF_FMT Or LVCF_IMAGE
        ' Any column other than 0 also gets LVM_RIGHT in fmt.
        If Not (column = 0) Then
            col.fmt = LVM_STRING Or LVCFMT_BITMAP_ON_RIGHT Or LVCFMT_IMAGE Or LVM_RIGHT
        Else
            col.fmt = LVM_STRING Or LVCFMT_BITMAP_ON_RIGHT Or LVCFMT_IMAGE
        End If
        col.cchTextMax = 0
        col.cx = 0
        col.iOrder = 0
        col.iSubItem = 0
        col.pszText = IntPtr.Zero
        col.iImage = ImageIndex

        Return col

    End Function

    ''' <summary>
    ''' iImage -1 with no image flags in fmt clears the arrow. Both branches set the same fmt, so
    ''' column has no effect on the result.
    ''' </summary>
    Public Function RemoveSortIcon(Optional ByVal column As Integer = 0) As LVCOLUMN
        Dim col As New LVCOLUMN

        col.mask = LVCF_FMT Or LVCF_IMAGE
        If Not (column = 1) Then
            col.fmt = LVM_STRING
        Else
            col.fmt = LVM_STRING
        End If
        col.cchTextMax = 0
        col.cx = 0
        col.iOrder = 0
        col.iSubItem = 0
        col.pszText = IntPtr.Zero
        col.iImage = -1

        Return col

    End Function
End Module
End Namespace
