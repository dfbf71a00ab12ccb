' Supplies the tab names for a record grid and loads its prototype from Record Grid.xml.
Option Strict Off
Option Explicit On

Imports System.IO


Public Class RecordGridLayout
	Inherits BaseLayout
	
	Public Overrides Property TabsList() As System.Collections.ArrayList
		Get
			' Cached on the first read: FieldValue, FieldLabel and Panels are always present,
			' ThirdParty appears only when IsMaster is False, and GEN and ASPX follow.
			If _tabsList Is Nothing Then
				Dim tabs As New System.Collections.ArrayList
				
				tabs.Add("FieldValue")
				tabs.Add("FieldLabel")
				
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
		Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Record Grid.xml")
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class
