Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
''' The entries of a feed. A BindingSource filters it with "Property like 'text'", which keeps the
''' entries whose property holds the text, case ignored; a quote in the text is doubled, and terms
''' joined by AND must all hold.
''' </summary>
<Serializable()> _
Public Class FeedEntryList
    Inherits BindingList(Of FeedEntry)
    Implements IBindingListView

    Private filterValue As String
    ''' <summary>
    ''' Every entry while a filter hides some of them; Nothing without a filter.
    ''' </summary>
    Private allEntries As List(Of FeedEntry)

    Public Property Filter() As String Implements IBindingListView.Filter
        Get
            Return filterValue
        End Get
        Set(ByVal value As String)
            filterValue = value
            If allEntries Is Nothing Then allEntries = New List(Of FeedEntry)(Items)
            Dim shown As List(Of FeedEntry) = allEntries
            If String.IsNullOrEmpty(value) Then
                allEntries = Nothing
            Else
                For Each term As Match In Regex.Matches(value, "(\w+)\s+like\s+'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
                    Dim descriptor As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(FeedEntry)).Find(term.Groups(1).Value, True)
                    Dim text As String = term.Groups(2).Value.Replace("''", "'")
                    shown = shown.FindAll(Function(entry As FeedEntry) _
                        Convert.ToString(descriptor.GetValue(entry)).IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0)
                Next
            End If
            ' Entries leave and come back one by one, in their order, as ItemDeleted and ItemAdded
            ' changes: Mono's bound grid fails on a Reset that leaves fewer rows than its position.
            For index As Integer = Count - 1 To 0 Step -1
                If Not shown.Contains(Items(index)) Then RemoveAt(index)
            Next
            For index As Integer = 0 To shown.Count - 1
                If index >= Count OrElse Items(index) IsNot shown(index) Then Insert(index, shown(index))
            Next
        End Set
    End Property

    Public Sub RemoveFilter() Implements IBindingListView.RemoveFilter
        Filter = Nothing
    End Sub

    Public ReadOnly Property SupportsFiltering() As Boolean Implements IBindingListView.SupportsFiltering
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsAdvancedSorting() As Boolean Implements IBindingListView.SupportsAdvancedSorting
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SortDescriptions() As ListSortDescriptionCollection Implements IBindingListView.SortDescriptions
        Get
            Return Nothing
        End Get
    End Property

    Public Sub ApplySort(ByVal sorts As ListSortDescriptionCollection) Implements IBindingListView.ApplySort
        Throw New NotSupportedException()
    End Sub

End Class
