' Supplies the tab names for a panel-button layout and loads its prototype from the Panel
' Button.xml file.
Option Strict Off
Option Explicit On

Imports System.IO


Public Class PanelButtonLayout
	Inherits BaseLayout
	
	Public Overrides Property TabsList() As System.Collections.ArrayList
		Get
			' Cached after the first build: Buttons always comes first, ThirdParty is added only
			' when IsMaster is False, and GEN and ASPX close the list.
			If _tabsList Is Nothing Then
				Dim tabs As New System.Collections.ArrayList
				
				tabs.Add("Buttons")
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
		Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Panel Button.xml")
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class
