' Supplies the tab names for a panel, using the same rules as PanelHeaderLayout, and loads its
' prototype from Panel.xml.
Option Strict Off
Option Explicit On

Imports System.IO


Public Class PanelLayout
	Inherits BaseLayout
	
	Public Overrides Property TabsList() As System.Collections.ArrayList
		Get
			' Computed once and cached. Example: inside a record panel only, with IsMaster True,
			' the list is FieldValue, FieldLabel, GEN, ASPX; outside any record or table panel and
			' not master, it is Panels, ThirdParty, GEN, ASPX.
			If _tabsList Is Nothing Then
				Dim tabs As New System.Collections.ArrayList
				
				If IsInsideRecordPanel OrElse IsInsideTablePanel = True Then
					tabs.Add("FieldValue")
					tabs.Add("FieldLabel")
				End If
				
				If IsMaster = False Then
					tabs.Add("Panels")
				End If
				If IsInsideTablePanel = True Then
					tabs.Add("Filters")
					tabs.Add("Buttons")
				End If
				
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
	
	Public Sub New(ByVal dataLayout As DataLayout)
		MyBase.New(dataLayout)
	End Sub
	
	Public Overrides Function GetPrototype() As DataLayout
		Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Panel.xml")
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class
