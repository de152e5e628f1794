Imports System.IO
Imports UtilityClasses

''' <summary>
''' The list sorters' rules: empty cells, numbers, dates, direction, files before folders.
''' </summary>
Public Class SortersTests

    Private Shared Function Row(ByVal ParamArray cells() As String) As ListViewItem
        Return New ListViewItem(cells)
    End Function

    <Fact>
    Public Sub TextSortPutsEmptyAndMissingCellsFirstAndFlipsWhenDescending()
        Dim ascending As New ListViewTextSort(1, True)
        Assert.True(ascending.Compare(Row("a"), Row("a", "b")) < 0)
        Assert.True(New ListViewTextSort(1, False).Compare(Row("a"), Row("a", "b")) > 0)
        Assert.Equal(0, ascending.Compare("not an item", Row("a")))
    End Sub

    <Fact>
    Public Sub TypedSortsFallBackToTextWhenAValueDoesNotParse()
        Dim numbers As New ListViewInt32Sort(0, True)
        Assert.True(numbers.Compare(Row("7"), Row("1,200")) < 0)
        Assert.True(numbers.Compare(Row("7"), Row("x")) < 0)
        Dim dates As New ListViewDateSort(0, True)
        Assert.True(dates.Compare(Row("2020-05-01"), Row("2019-12-31")) > 0)
        Assert.True(New ListViewTextCaseInsensitiveSort(0, True).Compare(Row("abc"), Row("ABC")) = 0)
    End Sub

    <Fact>
    Public Sub FilesComeBeforeDirectories()
        Dim folder As New DirectoryInfo(Path.GetTempPath())
        Dim file As New FileInfo(Path.GetTempFileName())
        Try
            Dim sorter As New SortFilesAndDirectories()
            Assert.Equal(1, sorter.Compare(folder, file))
            Assert.Equal(-1, sorter.Compare(file, folder))
            Assert.Equal(0, sorter.Compare(file, file))
        Finally
            file.Delete()
        End Try
    End Sub
End Class
