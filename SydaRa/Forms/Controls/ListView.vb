Imports System.Globalization

Namespace SydaRa.Forms.Controls
    ''' <summary>
    ''' A ListView that sorts itself when a column heading is clicked. ColumnTypes(i) says how column i
    ''' compares (Normal when unset), and ColumnSorts(i) holds the order that column was last sorted in.
    ''' Each Sort(i) turns that order round (the first sort of a column is Ascending) and sorts by it.
    ''' Items added later are not sorted in.
    ''' </summary>
    Public Class ListView
        Inherits System.Windows.Forms.ListView

        Public Enum ColumnType
            Normal
            Alphabetic
            Text
            Numeric
            [Date]
            DateTime
        End Enum

        Private _ColumnTypes As New Hashtable
        Private _ColumnSorts As New Hashtable
        Private _CurrentSortColumn As Integer = -1
        Private _CurrentSortOrder As SortOrder = SortOrder.None

        ''' <summary>Column index to ColumnType.</summary>
        <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ColumnTypes() As Hashtable
            Get
                Return _ColumnTypes
            End Get
        End Property

        ''' <summary>Column index to the SortOrder it was last sorted in.</summary>
        <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ColumnSorts() As Hashtable
            Get
                Return _ColumnSorts
            End Get
        End Property

        ''' <summary>The column of the last sort, -1 before any.</summary>
        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property CurrentSortColumn() As Integer
            Get
                Return _CurrentSortColumn
            End Get
        End Property

        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property CurrentSortOrder() As SortOrder
            Get
                Return _CurrentSortOrder
            End Get
        End Property

        Public Overloads Sub Sort(Column As Integer)
            Dim Order As SortOrder = SortOrder.Ascending
            If _ColumnSorts.ContainsKey(Column) AndAlso CType(_ColumnSorts(Column), SortOrder) = SortOrder.Ascending Then Order = SortOrder.Descending
            _ColumnSorts(Column) = Order
            _CurrentSortColumn = Column
            _CurrentSortOrder = Order
            Dim Kind As ColumnType = ColumnType.Normal
            If _ColumnTypes.ContainsKey(Column) Then Kind = CType(_ColumnTypes(Column), ColumnType)
            ' The items are put back in order here rather than through ListViewItemSorter, so that the
            ' sort also works before the window exists and items inserted later keep their place.
            Dim Items(Me.Items.Count - 1) As ListViewItem
            Me.Items.CopyTo(Items, 0)
            Dim Sorted As ListViewItem() = Items.OrderBy(Function(I) I, New ItemComparer(Column, Kind, Order)).ToArray()
            Me.BeginUpdate()
            Me.Items.Clear()
            Me.Items.AddRange(Sorted)
            Me.EndUpdate()
        End Sub

        Protected Overrides Sub OnColumnClick(e As ColumnClickEventArgs)
            Sort(e.Column)
            MyBase.OnColumnClick(e)
        End Sub

        Private Class ItemComparer
            Implements IComparer(Of ListViewItem)

            Private ReadOnly Column As Integer
            Private ReadOnly Kind As ColumnType
            Private ReadOnly Order As SortOrder

            Public Sub New(Column As Integer, Kind As ColumnType, Order As SortOrder)
                Me.Column = Column
                Me.Kind = Kind
                Me.Order = Order
            End Sub

            Private Function CellText(Item As ListViewItem) As String
                If Column < Item.SubItems.Count Then Return Item.SubItems(Column).Text
                Return ""
            End Function

            Public Function Compare(x As ListViewItem, y As ListViewItem) As Integer Implements IComparer(Of ListViewItem).Compare
                Dim Result As Integer
                Dim A As String = CellText(x), B As String = CellText(y)
                Select Case Kind
                    Case ColumnType.Numeric
                        Result = CompareValues(ParseNumber(A), ParseNumber(B))
                    Case ColumnType.Date, ColumnType.DateTime
                        Result = CompareValues(ParseDate(A), ParseDate(B))
                    Case ColumnType.Alphabetic
                        Result = String.Compare(A, B, StringComparison.CurrentCultureIgnoreCase)
                    Case Else
                        Result = String.Compare(A, B, StringComparison.CurrentCulture)
                End Select
                If Order = SortOrder.Descending Then Result = -Result
                Return Result
            End Function

            ''' <summary>A value that does not parse (Nothing) sorts before every value that does.</summary>
            Private Shared Function CompareValues(A As IComparable, B As IComparable) As Integer
                If A Is Nothing Then Return If(B Is Nothing, 0, -1)
                If B Is Nothing Then Return 1
                Return A.CompareTo(B)
            End Function

            Private Shared Function ParseNumber(S As String) As IComparable
                Dim D As Double
                If Double.TryParse(S, NumberStyles.Any, CultureInfo.CurrentCulture, D) Then Return D
                Return Nothing
            End Function

            Private Function ParseDate(S As String) As IComparable
                Dim D As Date
                If Not Date.TryParse(S, D) Then Return Nothing
                If Kind = ColumnType.Date Then Return D.Date
                Return D
            End Function
        End Class

    End Class
End Namespace
