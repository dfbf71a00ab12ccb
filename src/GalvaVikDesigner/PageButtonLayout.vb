' Layout for a page-button area: it supplies its ordered tab names, dropping PageButtons and
' ThirdParty when IsMaster is True, and loads its prototype layout from Page Button.xml.
Option Strict Off
Option Explicit On

Imports System.IO


Public Class PageButtonLayout
	Inherits BaseLayout
	
	Public Overrides Property TabsList() As System.Collections.ArrayList
		Get
			' The list is built once and cached in _tabsList, so IsMaster is read only on the
			' first call; a non-master layout gets PageButtons, ThirdParty, Panels, GEN, ASPX.
			If _tabsList Is Nothing Then
				Dim tabs As New System.Collections.ArrayList
				
				If IsMaster = False Then
					tabs.Add("PageButtons")
				End If
				
				If IsMaster = False Then
					tabs.Add("ThirdParty")
				End If
				
				tabs.Add("Panels")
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
		Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Page Button.xml")
		Dim prototypeLayout As DataLayout = DataLayout.GetFromXML(path)
		Return prototypeLayout
	End Function
End Class
