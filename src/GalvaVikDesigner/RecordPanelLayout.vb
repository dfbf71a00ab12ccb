' Supplies the tab names for a record panel and loads its prototype from Record Panel.xml.
Option Strict Off
Option Explicit On

Imports System.IO


Public Class RecordPanelLayout
	Inherits BaseLayout
	
	Public Overrides Property TabsList() As System.Collections.ArrayList
		Get
			If _tabsList Is Nothing Then
				Dim tabs As New System.Collections.ArrayList
				
				tabs.Add("FieldValue")
				tabs.Add("FieldLabel")
				' Inside a table panel, Filters and Buttons come right after the field tabs and
				' before Panels. For example, inside a table panel and not master, the list is
				' FieldValue, FieldLabel, Filters, Buttons, Panels, ThirdParty, GEN, ASPX.
				If IsInsideTablePanel = True Then
					tabs.Add("Filters")
					tabs.Add("Buttons")
				End If
				
				tabs.Add("Panels")
				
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
		Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Record Panel.xml")
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class
