' Supplies the tab names for a search-and-filter area and loads its prototype from Search and
' Filter.xml.
Option Strict Off
Option Explicit On

Imports System.IO


Public Class SearchAndFilterLayout
	Inherits BaseLayout
	
	Public Overrides Property TabsList() As System.Collections.ArrayList
		Get
			' Cached on the first read. FilterButtons comes last, after GEN and ASPX, and
			' ThirdParty appears only when IsMaster is False.
			If _tabsList Is Nothing Then
				Dim tabs As New System.Collections.ArrayList
				
				tabs.Add("Filters")
				If IsMaster = False Then
					tabs.Add("ThirdParty")
				End If
				
				tabs.Add("GEN")
				tabs.Add("ASPX")
				tabs.Add("FilterButtons")
				_tabsList = tabs
			End If
			
			Return _tabsList
		End Get
		Set(ByVal Value As System.Collections.ArrayList)
			MyBase.TabsList = Value
		End Set
	End Property
	
	Public Sub New(ByVal dataLayout As DataLayout)
		MyBase.New(dataLayout)
	End Sub
	
	Public Overrides Function GetPrototype() As DataLayout
		Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Search and Filter.xml")
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class
