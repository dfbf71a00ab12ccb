Imports System
Imports System.IO
Imports System.Collections
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports <xmlns:ns="LayoutDefinition.xsd">

Partial Public Class DataLayout

    ''' <returns>All of the cell dispite of section.</returns>
    Public Function GetAllCell() As ArrayList
        Dim arr As ArrayList = New ArrayList
        If Not Me.Row Is Nothing Then
            For Each row As RowControl In Me.Row
                Dim c As ColumnControl() = row.Cell
                If Not c Is Nothing Then
                    arr.AddRange(c)
                End If
            Next
        End If
        Return arr
    End Function

    ''' <summary>Returns all of the rows of a particular row section type.</summary>
    ''' <param name="rowType">Row type you are interested in</param>
    Public Function GetRowsByType(ByVal rowType As RowSectionType) As RowControl()
        Dim arr As ArrayList = New ArrayList
        ' Row must not be Nothing. No match gives a zero-length array.
        For Each rowControl As RowControl In Me.Row
            If rowControl.Type = rowType Then
                arr.Add(rowControl)
            End If
        Next

        Return CType(arr.ToArray(GetType(RowControl)), RowControl())
    End Function

    ''' <summary>Returns the subset of data layout of this object based on
    ''' the RowSectionType</summary>
    ''' <param name="rowType">The type of rows you want</param>
    Public Function GetSubDataLayoutByRowType(ByVal rowType As RowSectionType) As DataLayout
        ' The result has only Row set. Name is Nothing, and Type is the default Panel from the
        ' constructor.
        Dim rows() As RowControl = GetRowsByType(rowType)
        Dim newDataLayout As DataLayout = New DataLayout
        newDataLayout.Row = rows
        Return newDataLayout
    End Function


    '' <summary> Checks if two is equal. </summary>
    Public Shared Function IsEquals(ByVal obj1() As DataLayout, ByVal obj2() As DataLayout) As Boolean
        ' Arrays are equal only when both are non-Nothing, have the same length, and each pair
        ' serializes to identical XML in the same order. Two Nothing arrays count as unequal.
        If obj1 IsNot Nothing AndAlso obj2 IsNot Nothing AndAlso obj1.Length = obj2.Length Then
            For x As Integer = 0 To obj1.Length - 1 Step 1
                If obj1(x).GetXMLString() = obj2(x).GetXMLString() Then
                    Continue For
                Else
                    Return False
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function GetFromXML(ByVal path As String) As DataLayout
        'path is the circle path: refer by the user's path.
        Dim ser As XmlSerializer = New XmlSerializer(GetType(DataLayout))
        ' Exceptions from opening or deserializing the file reach the caller.
        Using sr As StreamReader = New StreamReader(path)

            Dim s As DataLayout = CType(ser.Deserialize(sr), DataLayout)
            sr.Close()

            Return s
        End Using
    End Function

    Public Function GetXMLString() As String
        Dim ser As XmlSerializer = New XmlSerializer(GetType(DataLayout))
        Dim sr As StringWriter = New StringWriter()
        ser.Serialize(sr, Me)  'Save to Writer

        GetXMLString = sr.ToString
        sr.Close()
    End Function


    Public Function HasNoEmptyCell() As Boolean
        ' True means every cell's Value is blank after trimming, and a layout with no rows
        ' also gives True. Each row must have a Cell array.
        If Me.Row Is Nothing OrElse Me.Row.Length = 0 Then
            Return True
        End If

        Dim r As RowControl
        Dim c As ColumnControl
        For Each r In Me.Row
            For Each c In r.Cell
                If c.Value.Trim <> "" Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    Public Function HasRowAndCell() As Boolean

        ' Only the first row is checked. Any other case falls through and returns False.
        If Not Me.Row Is Nothing AndAlso Me.Row.Length > 0 Then
            If Me.Row(0).Cell IsNot Nothing AndAlso Me.Row(0).Cell.Length > 0 Then
                Return True
            End If
        End If

    End Function

    Public Sub AddAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        Dim att As AttributeType = New AttributeType
        att.Name = attributeName
        att.AttributeValue = attributeValue

        Dim arr As New ArrayList
        If Not Me.TableAttributes Is Nothing Then
            arr.AddRange(Me.TableAttributes)
        End If
        ' Always appends, even when an attribute with this name already exists. The array is
        ' replaced rather than changed in place.
        arr.Add(att)
        Me.TableAttributes = CType(arr.ToArray(GetType(AttributeType)), AttributeType())
    End Sub

    ''' <summary>Remove an attribute from DataLayout.TableAttributes. </summary>
    ''' <param name="attributeName">The name of the attribute. Should be 'class', not
    ''' 'name'. Names and values match ignoring case.</param>
    ''' <param name="attributeValue">The value of the attribute.</param>
    ''' <remarks>If the attribute value and name is found, it remove the attribute.</remarks>
    Public Sub RemoveAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        If Not Me.TableAttributes Is Nothing Then
            If Me.TableAttributes.Length = 0 Then
                Exit Sub
            End If

            Dim found As Boolean = False
            ' Only the first attribute whose name matches, ignoring case, is examined. A
            ' Nothing or empty attributeValue accepts any value; otherwise the values must
            ' match, ignoring case.
            For Each att As AttributeType In Me.TableAttributes
                If att.Name.ToLowerInvariant = attributeName.ToLowerInvariant Then
                    If String.IsNullOrEmpty(attributeValue) Then
                        found = True
                        Exit For
                    Else
                        If att.AttributeValue.ToLowerInvariant = attributeValue.ToLowerInvariant Then
                            found = True
                            Exit For
                        Else
                            found = False
                            Exit For
                        End If
                    End If
                End If
            Next

            If found Then
                Dim arr As ArrayList = New ArrayList
                arr.AddRange(Me.TableAttributes)
                Dim matched As Boolean = False
                Dim matchedAttribute As AttributeType = Nothing

                For Each att As AttributeType In arr
                    If att.Name.ToLowerInvariant = attributeName.ToLowerInvariant Then
                        matched = True
                        matchedAttribute = att
                        Exit For
                    End If
                Next

                If matched Then
                    arr.Remove(matchedAttribute)
                    Me.TableAttributes = CType(arr.ToArray(GetType(AttributeType)), AttributeType())
                End If
            End If
        End If
    End Sub


    'Adds row(s) to a DataLayout row structure.
    Public Sub AddRows(ByVal rows() As RowControl)
        Dim curRowList As New ArrayList()
        If Not Me.Row Is Nothing Then curRowList.AddRange(Me.Row)
        ' rows must not be Nothing. They are appended after any existing rows.
        curRowList.AddRange(rows)
        Me.Row = CType(curRowList.ToArray(GetType(RowControl)), RowControl())
    End Sub

    'Returns the number of block within the first row of Me.Row. It first goes thrugh 
    'Me.Row(0).Cell to get the number of block in a logical section, it calls
    'GetNumberOfBlock() to get the total block number then divides the numbers to
    'get the exact number of lines.
    'Inputs: none.
    'Outputs: the number.
    Public Function GetNumOfBlockInRow() As Integer
        If Row Is Nothing OrElse Row.Length = 0 Then Return 0
        If Row(0).Cell Is Nothing OrElse Row.Length = 0 Then Return 0
        Dim total As Integer
        Dim numBlockInSection As Integer = 0
        Dim c As ColumnControl
        ' The first row's colspans give the width in blocks, and the division below treats
        ' every row as that wide.
        For Each c In Row(0).Cell 'Need to use a sample cell
            numBlockInSection += AttributeType.GetAttributeIntValue(c.CellAttributes, "colspan", 1)
        Next
        total = GetNumberOfBlock() 'From Me.Row
        ' The Double quotient is rounded to even: 10 blocks over a width of 4 gives 2.5,
        ' returned as 2. A first row with zero cells makes the divisor 0, and the conversion
        ' throws OverflowException.
        Return CType(total / numBlockInSection, Integer)

    End Function

    'Returns the number of block Me.Row. It goes through every cell adding 
    'the number of block each cell has into the total.
    Public Function GetNumberOfBlock() As Integer
        Dim total As Integer = 0
        Dim c As ColumnControl
        Dim r As RowControl
        Dim numColBlock As Integer
        Dim numRowBlock As Integer

        ' Row must not be Nothing. Each cell counts colspan times rowspan blocks; colspan 2
        ' with rowspan 3 counts as 6.
        For Each r In Me.Row
            For Each c In r.Cell
                numColBlock = 1
                numRowBlock = 1
                If c.HasAttribute("colspan") Then
                    numColBlock = AttributeType.GetAttributeIntValue(c.CellAttributes, "colspan", 1)
                End If
                If c.HasAttribute("rowspan") Then
                    numRowBlock = AttributeType.GetAttributeIntValue(c.CellAttributes, "rowspan", 1)
                End If
                total += numColBlock * numRowBlock
            Next
        Next
        Return total
    End Function

    ''' <summary>Returns the number of block within a section. It searches
    ''' the Me.Row for the desired RowSectionType and returns the count of
    ''' block within that section.</summary>
    ''' <param name="rowSection">Which section you want the count for.</param>
    Public Function GetNumOfBlockInRowForSection(ByVal rowSection As RowSectionType) As Integer
        If Row Is Nothing OrElse Row.Length = 0 Then Return 0
        If Row(0).Cell Is Nothing OrElse Row.Length = 0 Then Return 0
        Dim total As Integer
        Dim numBlockInSection As Integer = 0
        Dim c As ColumnControl
        ' The width comes from the first row of the whole layout, not from the first row of
        ' rowSection.
        For Each c In Row(0).Cell 'Need to use a sample cell
            numBlockInSection += AttributeType.GetAttributeIntValue(c.CellAttributes, "colspan", 1)
        Next
        total = GetNumOfBlockInSection(rowSection) 'From Me.Row
        ' Same rounding and zero-width rule as GetNumOfBlockInRow: 6 blocks over a width of 4
        ' gives 1.5, returned as 2.
        Return CType(total / numBlockInSection, Integer)
    End Function

    ''' <summary>Currently not being used. It will be handy in the near future.</summary>
    ''' <returns>The column count in the current layout.</returns>
    Public Function GetNumOfBlockInCol() As Integer
        Dim c As ColumnControl
        Dim numBlockInSection As Integer = 0
        ' Row must hold at least one row with a Cell array. Colspans 2, 1 and 1 give 4.
        For Each c In Row(0).Cell 'Need to use a sample cell
            numBlockInSection += AttributeType.GetAttributeIntValue(c.CellAttributes, "colspan", 1)
        Next
        Return numBlockInSection
    End Function

    ''' <summary>Used to find the number of blocks in a table control.
    ''' It searches for Me.Row for the RowSectionType of (rowSection) and
    ''' returns the block count for that section.</summary>
    ''' <param name="rowSection">The rowtype you want the number from.</param>
    Public Function GetNumOfBlockInSection(ByVal rowSection As RowSectionType) As Integer
        Dim total As Integer = 0
        Dim c As ColumnControl
        Dim r As RowControl
        Dim numColBlock As Integer
        Dim numRowBlock As Integer
        For Each r In Me.Row
            ' Only rows of this type are counted, using the same colspan times rowspan rule as
            ' GetNumberOfBlock.
            If r.Type = rowSection Then
                For Each c In r.Cell
                    numColBlock = 1
                    numRowBlock = 1
                    If c.HasAttribute("colspan") Then
                        numColBlock = AttributeType.GetAttributeIntValue(c.CellAttributes, "colspan", 1)
                    End If
                    If c.HasAttribute("rowspan") Then
                        numRowBlock = AttributeType.GetAttributeIntValue(c.CellAttributes, "rowspan", 1)
                    End If
                    total += numColBlock * numRowBlock
                Next
            End If
        Next
        Return total
    End Function


    ''' <summary>Get the Layout Manager instance associated with its
    ''' XMLDefinitionType.</summary>
    Public Function LayoutManager(ByVal isMasterPage As Boolean, ByVal isInsideRecordPanel As Boolean, ByVal isInsideTablePanel As Boolean) As BaseLayout
        ' The manager is created once, from the Type at the first call. Changing Type later
        ' does not replace it.
        If _layoutMgr Is Nothing Then
            Select Case Me.Type
                Case LayoutType.BlankPanel
                    _layoutMgr = New BlankPanelLayout(Me)
                Case LayoutType.PageButton
                    _layoutMgr = New PageButtonLayout(Me)
                Case LayoutType.Panel
                    _layoutMgr = New PanelLayout(Me)
                Case LayoutType.PanelButton
                    _layoutMgr = New PanelButtonLayout(Me)
                Case LayoutType.PanelHeader
                    _layoutMgr = New PanelHeaderLayout(Me)
                Case LayoutType.RecordGrid
                    _layoutMgr = New RecordGridLayout(Me)
                Case LayoutType.RecordPanel
                    _layoutMgr = New RecordPanelLayout(Me)
                Case LayoutType.RootLayout
                    _layoutMgr = New RootLayout(Me)
                Case LayoutType.SearchAndFilter
                    _layoutMgr = New SearchAndFilterLayout(Me)
                Case LayoutType.TableGridRegular
                    _layoutMgr = New TableGridRegularLayout(Me)
                Case LayoutType.TableGridScrolling
                    _layoutMgr = New TableGridScrollingLayout(Me)
                Case LayoutType.TablePanel
                    _layoutMgr = New TablePanelLayout(Me)
                Case Else
                    ' Any LayoutType member without a case here throws, so a new member must
                    ' get a case before LayoutManager is called for it.
                    Throw New Exception("Enum value is not recognized.")
            End Select
        End If
        ' The flags are written on every call, so the shared manager keeps the values of the
        ' most recent caller.
        _layoutMgr.IsMaster = isMasterPage
        _layoutMgr.IsInsideRecordPanel = isInsideRecordPanel
        _layoutMgr.IsInsideTablePanel = isInsideTablePanel

        Return _layoutMgr
    End Function

    Public Shared Function GetFromString(ByVal str As String) As DataLayout
        'path is the circle path: refer by the user's path.
        Dim ser As XmlSerializer = New XmlSerializer(GetType(DataLayout))
        ' Malformed XML throws to the caller. Unlike LayoutDefinition.GetLayoutFromString,
        ' nothing is caught.
        Dim sr As StringReader = New StringReader(str)

        Dim s As DataLayout = CType(ser.Deserialize(sr), DataLayout)
        sr.Close()

        Return s
    End Function

    Public Function Clone() As DataLayout
        Dim newLayout As DataLayout = New DataLayout()
        newLayout.Row = RowControl.Clone(Me.Row)
        newLayout.TableAttributes = AttributeType.Clone(Me.TableAttributes)
        newLayout.PanelControlName = Me.PanelControlName
        newLayout.Name = Me.Name


        ' The clone always gets non-Nothing Prolog and Epilog, even when this layout has none.
        ' Only Value is copied into them.
        newLayout.Prolog = New DataType
        If Me.Prolog IsNot Nothing Then
            newLayout.Prolog.Value = Me.Prolog.Value
        End If

        newLayout.Epilog = New DataType
        If Me.Epilog IsNot Nothing Then
            newLayout.Epilog.Value = Me.Epilog.Value
        End If

        newLayout.Type = Me.Type
        Return newLayout

    End Function

End Class
