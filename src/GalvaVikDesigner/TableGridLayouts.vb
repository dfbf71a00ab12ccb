' Defines the shared behavior of table-grid layouts and two concrete variants that differ only in
' their prototype file. TableGridLayout fixes the row sections to header, repeater and totals, and
' supplies the tab names. It hands out default cell and row attribute arrays per section and
' column. It picks a default selected column by finding the first cell that holds a GEN field,
' table, record or panel marker. Sections it doesn't handle fall back to BaseLayout.
Option Strict Off
Option Explicit On

Imports System.IO
Imports BaseClasses.Utils


Public MustInherit Class TableGridLayout
	Inherits BaseLayout
	
	'
	' Things in table grid has a header and repeter
	'
	
	Public Overrides ReadOnly Property RowSections() As RowSectionType()
		Get
			' Returns a new three-element array on each call, in the order Header, Repeater,
			' Totals.
			Dim sections(2) As RowSectionType
			sections(0) = RowSectionType.Header
			sections(1) = RowSectionType.Repeater
               sections(2) = RowSectionType.Totals
               Return sections
		End Get
	End Property
	
	Public Overrides Property TabsList() As System.Collections.ArrayList
		Get
			' Cached on the first read; every tab is fixed except ThirdParty, which is added only
			' when IsMaster is False.
			If _tabsList Is Nothing Then
				Dim tabs As New System.Collections.ArrayList
				
				tabs.Add("FieldValue")
				tabs.Add("FieldLabel")
				tabs.Add("Panels")
				tabs.Add("AboveColumnFilters")
				tabs.Add("RowButtons")
				tabs.Add("Totals")
				
				If IsMaster = False Then
					tabs.Add("ThirdParty")
				End If

                   tabs.Add("GEN")
                   tabs.Add("ASPX")
                   _tabsList = tabs
			End If
			
			Return _tabsList
		End Get
		Set(ByVal Value As System.Collections.ArrayList)
			MyBase.TabsList = Value
		End Set
	End Property
	
	''' <summary>
	''' Builds a new attribute array on each call from the section and the column index; other
	''' sections defer to BaseLayout.
	''' </summary>
	Public Overrides Function GetCellAttribute(ByVal colIndex As Integer, ByVal rowType As RowSectionType) As AttributeType()
		Select Case rowType
			Case RowSectionType.Header
				
				
				Select Case colIndex
					
					' Any index below 4, negatives included, gets class thcnb. For example,
					' colIndex 2 gives one attribute, colIndex 4 gives two, and colIndex 7 gives
					' class thc with scope col.
					Case Is < 4
						'td.thcnb
						Dim ret(0) As AttributeType
						ret(0) = New AttributeType("class", "thcnb")
						Return ret
                       Case 4
                           Dim ret(1) As AttributeType
                           ret(0) = New AttributeType("class", "thcwb")
                           ret(1) = New AttributeType("style", "padding:0px;vertical-align:middle;")
                           Return ret


					Case Else
						
						
						Dim ret(1) As AttributeType
						ret(0) = New AttributeType("class", "thc")
						ret(1) = New AttributeType("scope", "col")
						Return ret
				End Select

			Case RowSectionType.Repeater
				
				Select Case colIndex
					' Indices below 3 get ticnb with scope row, index 3 gets ticwb, and indices 4
					' and above fall through to ttc.
					Case Is < 3
                           Dim ret(1) As AttributeType
                           ret(0) = New AttributeType("class", "ticnb")
                           ret(1) = New AttributeType("scope", "row")
                           Return ret
                       Case 3
                           Dim ret(0) As AttributeType
                           ret(0) = New AttributeType("class", "ticwb")
                           Return ret


					Case Else
						Dim ret(0) As AttributeType
						ret(0) = New AttributeType("class", "ttc")
						Return ret
				End Select
               Case RowSectionType.Totals
                   ' Only the first column gets scope row; every other totals cell is
                   ' right-aligned through an inline style.
                   If colIndex = 0 Then
                       Dim ret(1) As AttributeType

                       ret(0) = New AttributeType("class", "ttc")
                       ret(1) = New AttributeType("scope", "row")
                       Return ret
                   Else
                       Dim ret(1) As AttributeType

                       ret(0) = New AttributeType("class", "ttc")
                       ret(1) = New AttributeType("style", "text-align:right")
                       Return ret

                   End If

			Case Else
				Return MyBase.GetCellAttribute(colIndex, rowType)
		End Select
	End Function

       ''' <summary>
       ''' Scans rows in order and, within each row, sums the CellSpan of the cells up to and
       ''' including the first one whose value, passed through StringUtils.InvariantUCase, contains
       ''' a GEN marker. The result is that sum minus 1, the last column that cell spans. Example:
       ''' spans 1 and 2 with the marker in the second cell give 3 - 1 = 2. The scan stops at the
       ''' first row with a match; with no match, the method returns 0.
       ''' </summary>
       Public Overrides Function GetDefaultSelectedColumnIndex() As Integer
           ' Sentinel meaning that no marker was found; it is turned into 0 at the end.
           Dim selColIndex As Integer = 999999
           If DataLayout IsNot Nothing AndAlso DataLayout.Row IsNot Nothing Then
               Dim foundColumnIndex As Boolean = False

               Dim row As RowControl

               For Each row In DataLayout.Row

                   If row IsNot Nothing AndAlso row.Cell IsNot Nothing Then
                       Dim j As Integer
                       ' Reset for each row, so spans from earlier rows never carry over.
                       Dim currentSelColIndex As Integer = 0


                       For j = 0 To row.Cell.Length - 1
                           currentSelColIndex = currentSelColIndex + row.Cell(j).CellSpan
                           If (row.Cell(j).Value IsNot Nothing AndAlso _
                               (StringUtils.InvariantUCase(row.Cell(j).Value).Contains("GEN:FIELDVALUE") _
                               OrElse StringUtils.InvariantUCase(row.Cell(j).Value).Contains("GEN:FIELDLABEL") _
                               OrElse StringUtils.InvariantUCase(row.Cell(j).Value).Contains("GEN:TABLE") _
                               OrElse StringUtils.InvariantUCase(row.Cell(j).Value).Contains("GEN:RECORD") _
                               OrElse StringUtils.InvariantUCase(row.Cell(j).Value).Contains("GEN:PANEL"))) Then

                               ' Because the scan stops after the first matching row, this
                               ' comparison only ever sees one candidate.
                               If currentSelColIndex - 1 < selColIndex Then
                                   selColIndex = currentSelColIndex - 1
                               End If

                               foundColumnIndex = True
                               Exit For
                           End If

                       Next
                   End If

                   If foundColumnIndex = True Then
                       Exit For
                   End If
               Next
           End If
           If selColIndex = 999999 Then
               Return 0
           Else
               Return selColIndex
           End If
       End Function
	
	''' <summary>
	''' Header rows get class tch; every other section uses the BaseLayout default.
	''' </summary>
	Public Overrides Function GetRowAttribute(ByVal rowType As RowSectionType) As AttributeType()
		Select Case rowType
			Case RowSectionType.Header
				Dim ret(0) As AttributeType
				ret(0) = New AttributeType("class", "tch")
				Return ret
			Case Else
				Return MyBase.GetRowAttribute(rowType)
		End Select
	End Function
	
	Public Sub New(ByVal dataLayout As DataLayout)
		MyBase.New(dataLayout)
	End Sub
End Class

''' <summary>
''' Uses the Table Grid Regular.xml prototype; everything else comes from TableGridLayout.
''' </summary>
Public Class TableGridRegularLayout
	Inherits TableGridLayout
	
	Public Sub New(ByVal dataLayout As DataLayout)
		MyBase.New(dataLayout)
	End Sub
	
	Public Overrides Function GetPrototype() As DataLayout
		Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Table Grid Regular.xml")
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class

''' <summary>
''' Same as the regular variant, except that it loads Table Grid Scrolling.xml.
''' </summary>
Public Class TableGridScrollingLayout
	Inherits TableGridLayout
	
	Public Sub New(ByVal dataLayout As DataLayout)
		MyBase.New(dataLayout)
	End Sub
	
	Public Overrides Function GetPrototype() As DataLayout
		Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Table Grid Scrolling.xml")
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class
