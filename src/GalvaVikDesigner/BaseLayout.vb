''' <summary>
''' Serves a very specific purpose: it handles all of the issues specific to a layout type.
''' </summary>
''' <remarks>
''' sometimes, the layouts differ in issues like: 
''' 1. Column Span (number of block each cell contains).
''' 2. Row span, and a few other attributes.
''' 3. What kind of information is included.
''' 4. Affects the runtime and design time.
''' </remarks>
Public MustInherit Class BaseLayout

    ''' <summary>
    ''' Set once by the constructor and exposed read-only. DataLayout.LayoutManager passes the
    ''' owning layout, so each manager serves exactly one DataLayout.
    ''' </summary>
    Private _dataLayout As DataLayout
    Private _parentDataLayout As DataLayout
    Private _defaultRowAttributes As Hashtable = New Hashtable
    Private _defaultCellAttributes As Hashtable = New Hashtable
    Private _isMaster As Boolean = False
    Private _IsInsideRecordPanel As Boolean = False 'this line is for Record Panel only
    Private _IsInsideTablePanel As Boolean = False 'this line is for Table Panel only

    ''' <summary>The tabs list as in the view editors.</summary>
    Public _tabsList As ArrayList = Nothing

    ''' <summary>Return the prototype layout.</summary>
    Public MustOverride Function GetPrototype() As DataLayout

    ''' <summary>Returns the reference of the current data layout.</summary>
    Public ReadOnly Property DataLayout() As DataLayout
        Get
            Return _dataLayout
        End Get
    End Property

    ''' <summary>Ability to find the panel layout that contains this
    ''' record grid or record panel.</summary>
    ''' <remarks>May be used in the future.</remarks>
    Public Property ParentDataLayout() As DataLayout
        Get
            Return _parentDataLayout
        End Get
        Set(ByVal Value As DataLayout)
            _parentDataLayout = Value
        End Set
    End Property

    ''' <summary>The section types that is allowed to be created. Meant
    ''' for the toolbox.</summary>
    ''' <remarks>
    ''' Each layout type currently has a different set of row section types, 
    ''' which are necessary to be designed during the layout creation and
    ''' modification.
    ''' </remarks>
    Public Overridable ReadOnly Property RowSections() As RowSectionType()
        Get
            ' This is the default for layouts without specific sections. It returns a
            ' one-element array holding only Others, never an empty array.
            Dim result(0) As RowSectionType
            result(0) = RowSectionType.Others
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The base accessor stores and returns whatever is set, including Nothing.
    ''' BlankPanelLayout fills _tabsList lazily and caches it, so setting Nothing there forces a
    ''' rebuild on the next get.
    ''' </summary>
    Public Overridable Property TabsList() As ArrayList
        Get
            Return _tabsList
        End Get
        Set(ByVal Value As ArrayList)
            _tabsList = Value
        End Set
    End Property

    ''' <summary>True if it is for a master.</summary>
    ''' <remarks>When you want a view to appear on the view
    ''' editor that flags this as true, set the _isMaster flag to false.</remarks>
    Public Property IsMaster() As Boolean
        Get
            Return _isMaster
        End Get
        Set(ByVal Value As Boolean)
            _isMaster = Value
        End Set
    End Property

    ''' <summary>
    ''' Like IsMaster, this flag and IsInsideTablePanel are reassigned by
    ''' DataLayout.LayoutManager on every call. They hold the most recent caller's values, not a
    ''' fixed setting.
    ''' </summary>
    Public Property IsInsideRecordPanel() As Boolean
        Get
            Return _IsInsideRecordPanel
        End Get
        Set(ByVal Value As Boolean)
            _IsInsideRecordPanel = Value
        End Set
    End Property

    Public Property IsInsideTablePanel() As Boolean
        Get
            Return _IsInsideTablePanel
        End Get
        Set(ByVal Value As Boolean)
            _IsInsideTablePanel = Value
        End Set
    End Property

    ''' <param name="dataLayout">The actual layout this BaseLayout is
    ''' manipulating</param>
    Public Sub New(ByVal dataLayout As DataLayout)
        _dataLayout = dataLayout
    End Sub

    ''' <summary>Sets information for each row in this layout.</summary>
    Public Overridable Function GetRowAttribute(ByVal rowType As RowSectionType) As AttributeType()
        ' Returns a zero-length array rather than Nothing, so callers can loop over the result
        ' without a null check.
        Return CType(New ArrayList().ToArray(GetType(AttributeType)), AttributeType())
    End Function

    ''' <summary>Get the cell attribute for each cell.</summary>
    ''' <param name="colIndex">The column index</param>
    ''' <param name="rowType">The type of row this cell belong to</param>
    Public Overridable Function GetCellAttribute(ByVal colIndex As Integer, ByVal rowType As RowSectionType) As AttributeType()
        Return CType(New ArrayList().ToArray(GetType(AttributeType)), AttributeType())
    End Function

    ''' <summary>
    ''' These are fixed captions for the three table sections. Any other row type gets an empty
    ''' string, not Nothing.
    ''' </summary>
    Public Function GetSectionHeaderText(ByVal rowType As RowSectionType) As String
        Select Case rowType
            Case RowSectionType.Header
                Return "Column Headings"
            Case RowSectionType.Repeater
                Return "Table row"
            Case RowSectionType.Totals
                Return "Totals"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>When rendering in the grid, which column will be 
    ''' hightlighted by default.</summary>
    ''' <returns>The index value: starts counting at 1</returns>
    ''' <remarks>Redefine for more specific layouts, such as TableGridLayout</remarks>
    Public Overridable Function GetDefaultSelectedColumnIndex() As Integer
        ' 0 lies below the 1-based range described above. Overrides return the column to
        ' highlight.
        Return 0 'so we don't get index is 0 even count starts from 1
    End Function
End Class
