Imports System.ComponentModel

''' <summary>
''' The entries of a feed. A BindingSource filters it with "Property like 'text'", which keeps the
''' entries whose property holds the text, case ignored.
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
            If allEntries IsNot Nothing Then
                Items.Clear()
                For Each entry As FeedEntry In allEntries
                    Items.Add(entry)
                Next
                allEntries = Nothing
            End If
            filterValue = value
            If Not String.IsNullOrEmpty(value) Then
                Dim likeAt As Integer = value.IndexOf(" like ", StringComparison.OrdinalIgnoreCase)
                Dim propertyName As String = value.Substring(0, likeAt).Trim()
                Dim text As String = value.Substring(likeAt + 6).Trim().Trim("'"c)
                Dim descriptor As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(FeedEntry)).Find(propertyName, True)
                allEntries = New List(Of FeedEntry)(Items)
                Items.Clear()
                For Each entry As FeedEntry In allEntries
                    Dim entryText As String = Convert.ToString(descriptor.GetValue(entry))
                    If entryText.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0 Then Items.Add(entry)
                Next
            End If
            ResetBindings()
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
