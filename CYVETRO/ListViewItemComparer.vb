' Sorts ListView rows by the text of one subitem column. Compare reads that text from both items,
' turns it into a sign by the chosen mode, then applies the sort order. The integer and mode
' comparisons produce a sign with Math.Sign, and the IP comparison also returns one through
' IpCompare. Column, SortOrder and Mode can be changed between sorts without building a new
' comparer.
Imports System.Windows.Forms
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' List View Item Comparer
''' </summary>
Public NotInheritable Class ListViewItemComparer
    Implements IComparer

    Private _mode As CompareMode
    ''' <summary>Comparing mode</summary>
    Public Enum CompareMode
        ''' <summary>比較モード：文字列比較</summary>
        [String]
        ''' <summary>比較モード：数値(参照用、今後、ソート対象が増えた場合の追加を考慮)</summary>
        [Integer]
        ''' <summary>比較モード：ＩＰアドレス</summary>
        IPAddress
        ''' <summary>比較モード：モード比較</summary>
        Mode
        ''' <summary>比較モード：フォーマットコードの先頭４文字列を比較</summary>
        Format
    End Enum
    Private _col As Integer
    Private _order As Windows.Forms.SortOrder

    ''' <summary>
    ''' The defaults are column 0, string mode and SortOrder.None. With None, every pair compares
    ''' equal until SortOrder is set.
    ''' </summary>
    Public Sub New()
        Me.New(0, SortOrder.None, CompareMode.String)
    End Sub
    Public Sub New(ByVal column As Integer)
        Me.New(column, SortOrder.None, CompareMode.String)
    End Sub
    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        Me.New(column, order, CompareMode.String)
    End Sub
    Public Sub New(ByVal column As Integer, _
                   ByVal order As SortOrder, _
                   ByVal mode As CompareMode)
        Me.Column = column
        Me.SortOrder = order
        Me.Mode = mode
    End Sub

    Public Property Mode() As CompareMode
        Get
            Return _mode
        End Get
        Set(ByVal value As CompareMode)
            _mode = value
        End Set
    End Property
    Public Property Column() As Integer
        Get
            Return _col
        End Get
        Set(ByVal value As Integer)
            _col = value
        End Set
    End Property

    Public Property SortOrder() As SortOrder
        Get
            Return _order
        End Get
        Set(ByVal value As SortOrder)
            _order = value
        End Set
    End Property

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim ret As Integer = 0
        ' Column must be a valid index into every item's SubItems.
        Dim xText As String = CType(x, ListViewItem).SubItems(_col).Text
        Dim yText As String = CType(y, ListViewItem).SubItems(_col).Text

        Select Case _mode
            Case CompareMode.Integer
                ' Val reads only a leading number, so "12abc" counts as 12 and text with no number
                ' counts as 0.
                ret = Math.Sign(Val(xText) - Val(yText))
            Case CompareMode.IPAddress
                ret = IpCompare(Net.IPAddress.Parse(xText), Net.IPAddress.Parse(yText))
            Case CompareMode.Mode
                ' Items rank by their position in Common.ModeStrings. Text not in that list gets
                ' -1 and sorts before every listed mode.
                ret = Math.Sign(Array.IndexOf(Common.ModeStrings, xText) - Array.IndexOf(Common.ModeStrings, yText))
            ' Format mode has no case of its own, so it compares whole strings here, the same as
            ' String mode.
            Case Else
                ret = [String].Compare(xText, yText)
        End Select

        Select Case _order
            Case SortOrder.Ascending
                '何もしない（そのまま）
            Case SortOrder.Descending
                '正負を逆（逆順）にする。
                ret = -ret
            Case SortOrder.None
                ret = 0
        End Select
        Return ret

    End Function
    ''' <summary>
    ''' IPAddress Compare 
    ''' </summary>
    ''' <param name="x">IPAddress</param>
    ''' <param name="y">IPAddress</param>
    Private Function IpCompare(ByVal x As IPAddress, ByVal y As IPAddress) As Integer
        Dim xbytes() As Byte = x.GetAddressBytes
        Dim ybytes() As Byte = y.GetAddressBytes
        Dim xnum As Long
        If xbytes.Length = 4 Then
            xnum = CLng(BitConverter.ToInt32(xbytes, 0)) << 32
        Else
            xnum = BitConverter.ToInt64(xbytes, 0)
        End If
        Dim ynum As Long
        If ybytes.Length = 4 Then
            ynum = CLng(BitConverter.ToInt32(ybytes, 0)) << 32
        Else
            ynum = BitConverter.ToInt64(ybytes, 0)
        End If

        Return Math.Sign(IPAddress.HostToNetworkOrder(xnum) - IPAddress.HostToNetworkOrder(ynum))
    End Function
End Class
