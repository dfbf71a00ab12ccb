' Supplies the tab names for a panel header, which vary with whether it sits inside a record or
' table panel and whether IsMaster is set, and loads its prototype from Panel Header.xml; the list
' is cached after its first build.
Option Strict Off
Option Explicit On

Imports System.IO


Public Class PanelHeaderLayout
	Inherits BaseLayout
	
	Public Overrides Property TabsList() As System.Collections.ArrayList
		Get
			If _tabsList Is Nothing Then
				Dim tabs As New System.Collections.ArrayList
				
				' = binds tighter than OrElse, so this reads as IsInsideRecordPanel OrElse
				' (IsInsideTablePanel = True). Example: inside a table panel and not master, the
				' list is FieldValue, FieldLabel, Panels, Filters, Buttons, ThirdParty, GEN, ASPX.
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
		Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Panel Header.xml")
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class
