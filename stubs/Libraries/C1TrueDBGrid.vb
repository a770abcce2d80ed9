' Stand-in for ComponentOne's grid C1.Win.C1TrueDBGrid.C1TrueDBGrid, which no package registry
' serves: a DataGridView with only the members that the forms of this program use.
Imports System.Drawing.Printing

Namespace C1.Win.C1TrueDBGrid

    Public Class C1TrueDBGrid
        Inherits DataGridView

        Public Sub New()
            ' The grid neither adds nor deletes rows unless the form allows it.
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
        End Sub

        Public Property AllowAddNew As Boolean
            Get
                Return AllowUserToAddRows
            End Get
            Set(ByVal value As Boolean)
                AllowUserToAddRows = value
            End Set
        End Property

        Public Property AllowDelete As Boolean
            Get
                Return AllowUserToDeleteRows
            End Get
            Set(ByVal value As Boolean)
                AllowUserToDeleteRows = value
            End Set
        End Property

        ''' <summary>
        ''' Whether a click on a column header sorts; applies to the columns that binding adds.
        ''' </summary>
        Public Property AllowSort As Boolean = True

        Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
            e.Column.SortMode = If(AllowSort, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
            MyBase.OnColumnAdded(e)
        End Sub

        ''' <summary>
        ''' Like DataGridView's, but a DataTable's own name names the table itself.
        ''' </summary>
        Public Shadows Property DataMember As String
            Get
                Return MyBase.DataMember
            End Get
            Set(ByVal value As String)
                Dim table As DataTable = TryCast(DataSource, DataTable)
                MyBase.DataMember = If(table IsNot Nothing AndAlso table.TableName = value, "", value)
            End Set
        End Property

        Public Property AlternatingRows As Boolean
        Public Property FetchRowStyles As Boolean
        Public Property FilterBar As Boolean
        Public Property GroupByCaption As String
        Public ReadOnly Property Images As New List(Of Image)
        Public ReadOnly Property PreviewInfo As New PreviewInfo
        Public ReadOnly Property PrintInfo As New PrintInfo
        Public Property ScrollTips As Boolean
        Public Property PropBag As String
    End Class

    Public Class PreviewInfo
        Public Property Location As Point
        Public Property Size As Size
        Public Property ZoomFactor As Double
    End Class

    Public Class PrintInfo
        Public Property PageSettings As PageSettings
    End Class

End Namespace
