''' <summary>
''' Checks that ListViewItemComparer orders items by one column's text under each compare mode and
''' direction, and that SortOrder.None compares any two items as equal.
''' </summary>
Public Class ListViewItemComparerTests

    ''' <summary>
    ''' Each text goes into subitem 1 behind a fixed "x", so the comparer, built for column 1, sees
    ''' only the given texts.
    ''' </summary>
    Private Shared Function Sorted(ByVal mode As ListViewItemComparer.CompareMode, ByVal order As SortOrder, ParamArray texts() As String) As String()
        Dim items = texts.Select(Function(t) New ListViewItem({"x", t})).ToArray()
        Array.Sort(items, New ListViewItemComparer(1, order, mode))
        Return items.Select(Function(i) i.SubItems(1).Text).ToArray()
    End Function

    <Fact>
    Public Sub EachModeSortsByItsOwnRule()
        Ui.Run(Sub()
                   ' A string sort would put "10" before "2"; Integer mode gives 2, 10, "12px".
                   Assert.Equal({"2", "10", "12px"}, Sorted(ListViewItemComparer.CompareMode.Integer, SortOrder.Ascending, "12px", "2", "10"))
                   Assert.Equal({"10.0.0.2", "10.0.0.10", "192.168.0.1"}, Sorted(ListViewItemComparer.CompareMode.IPAddress, SortOrder.Ascending, "192.168.0.1", "10.0.0.10", "10.0.0.2"))
                   Assert.Equal({"Full", "1/4", "1/16"}, Sorted(ListViewItemComparer.CompareMode.Mode, SortOrder.Ascending, "1/16", "Full", "1/4"))
                   Assert.Equal({"SD 625", "SD 525", "HD 720"}, Sorted(ListViewItemComparer.CompareMode.Format, SortOrder.Descending, "SD 525", "HD 720", "SD 625"))
               End Sub)
    End Sub

    <Fact>
    Public Sub NoOrderComparesEverythingEqual()
        Dim comparer As New ListViewItemComparer(0, SortOrder.None, ListViewItemComparer.CompareMode.String)
        Assert.Equal(0, comparer.Compare(New ListViewItem("a"), New ListViewItem("b")))
    End Sub
End Class
